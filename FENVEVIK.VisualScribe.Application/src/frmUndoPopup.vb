Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Lists the validated snapshots newest first. Hovering selects the run from the top down to the
''' pointer, and a click undoes back to the clicked snapshot.
''' </summary>
Friend Class frmUndoPopup
    Inherits System.Windows.Forms.Form

    Private moUndo As ProjectUndo

    Private mbLoaded As Boolean

    ''' <summary>
    ''' True only between the form's Load and Closed events.
    ''' </summary>
    Public ReadOnly Property Loaded() As Boolean
        Get
            Return mbLoaded
        End Get
    End Property

    ''' <summary>
    ''' The popup can grow wider to fit the longest entry, but it never gets narrower than its
    ''' current width.
    ''' </summary>
    Public Sub Init(ByVal voUndo As ProjectUndo)

        Dim oGraphics As System.Drawing.Graphics
        Dim lMaxWidth As Integer
        Dim lIndex As Integer
        Dim lWidth As Integer
        Dim oSnap As ProjectSnapShot

        lMaxWidth = Me.Width
        oGraphics = Me.CreateGraphics()

        moUndo = voUndo
        lstUndo.Items.Clear()
        'Add in the undo operations to the store.
        'Into the list-we need to store them in reverse order to how they are placed in the list
        For lIndex = moUndo.Count To 1 Step -1
            oSnap = moUndo.Item(lIndex)
            If oSnap.Validated Then
                lstUndo.Items.Add(oSnap)
                ' For example, 120 px of text plus a 17 px scrollbar plus 2 gives a width of 139.
                lWidth = oGraphics.MeasureString(oSnap.ToString, lstUndo.Font).Width + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 2
                'Make this popup wider if the string happens to be too large:
                If lWidth > lMaxWidth Then
                    lMaxWidth = lWidth
                End If
            End If
        Next

        Me.Width = lMaxWidth
        oGraphics.Dispose()
    End Sub

    Private Sub frmUndoPopup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mbLoaded = True
    End Sub

    Private Sub frmUndoPopup_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        mbLoaded = False
    End Sub

    Private Sub frmUndoPopup_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Closing on deactivate makes a click outside the popup dismiss it.
        Me.Close()
    End Sub


    Private Function pnGetListIndex(ByVal vnX As Integer, ByVal vnY As Integer) As Integer
        Dim lIndex As Integer

        ' Integer division, so with TopIndex 3, Y 40 and ItemHeight 13 the index is 3 + 3 = 6.
        ' Points below the last item give an index of Count or more.
        lIndex = lstUndo.TopIndex + vnY \ lstUndo.ItemHeight
        Return lIndex

    End Function

    Private Sub lstUndo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstUndo.MouseMove
        Dim lIndex As Integer
        Dim lIndex2 As Integer

        Try

            lIndex = pnGetListIndex(e.X, e.Y)

            'If we are in range
            If lIndex < lstUndo.Items.Count Then
                'Select the item and all items above it:
                For lIndex2 = lIndex To 0 Step -1
                    'Try to select all items above the current item, until we run into
                    'an item that is already selected
                    If lstUndo.GetSelected(lIndex2) Then
                        Exit For
                    Else
                        lstUndo.SetSelected(lIndex2, True)
                    End If
                Next
                'Unselect (and deselect all items below the current item)
                For lIndex2 = lIndex + 1 To lstUndo.Items.Count - 1
                    'Try to deselect all items below the current item, until we
                    'run into an item that is not selected
                    If Not lstUndo.GetSelected(lIndex2) Then
                        Exit For
                    Else
                        lstUndo.SetSelected(lIndex2, False)
                    End If
                Next

                'Now, show how many actions will be undone:
                Try
                    lstUndo.SetSelected(lIndex, True)
                    ' Index 0 shows "Undo 1 action" and index 2 shows "Undo 3 actions".
                    sbUndo.Text = "Undo " & lIndex + 1 & " action" & IIf(lIndex = 0, "", "s")
                Catch ex As Exception
                End Try
            End If

        Catch oEx As Exception

            Me.Close()
            ShowError(oEx, "")

        End Try

    End Sub

    Private Sub lstUndo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstUndo.MouseUp
        Dim lIndex As Integer
        Dim oSnap As ProjectSnapShot

        Try

            lIndex = pnGetListIndex(e.X, e.Y)
            oSnap = Nothing
            Try
                ' An out-of-range index leaves oSnap as Nothing, so a click below the list closes
                ' the popup without undoing.
                oSnap = lstUndo.Items(lIndex)
            Catch
            End Try
            ' The popup closes before the undo runs.
            Me.Close()
            'Undo operations for all items in the list:
            If Not oSnap Is Nothing Then
                moUndo.Undo(oSnap)
            End If

        Catch oEx As Exception
            Me.Close()
            ShowError(oEx, "")
        End Try

    End Sub
End Class
