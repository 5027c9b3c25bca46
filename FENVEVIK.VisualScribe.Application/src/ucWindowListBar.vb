''' <summary>
''' Shows one toggle button for each MDI child of a parent form and keeps the buttons in step with
''' that parent's child list. Init stores the parent and starts a poll timer; each timer tick and
''' each child activation calls pSynchronise, which reuses, creates or disposes buttons and then has
''' pReposition lay them out and refresh their captions. mcolControls is the shared list of
''' ChildItem records, replaced wholesale on each sync. Checking a button bolds it, unchecks the
''' others and activates its form, and the context menu closes the checked form or every form with
''' the same Name. Background colour changes go to sp3D and are re-announced through ColorsChanged.
''' </summary>
Friend Class ucWindowListBar

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Event ColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Class ChildItem
        ''' <summary>
        ''' ChildForm is the record's identity: pSynchronise and the button handlers find items by
        ''' reference comparison on this form or on ChildButton.
        ''' </summary>
        Public ChildForm As System.Windows.Forms.Form
        Public ChildButton As System.Windows.Forms.CheckBox
        Public ImageList As System.Windows.Forms.ImageList

        ''' <summary>
        ''' ChildForm must be set before this call because its Icon is read here; each item gets a
        ''' private one-image ImageList, which pSynchronise disposes together with the button.
        ''' </summary>
        Public Sub NewButton()
            ChildButton = New System.Windows.Forms.CheckBox
            With ChildButton
                ' The anchor flags are distinct bits, so adding them gives the same value as
                ' combining them with Or.
                .Anchor = CType(AnchorStyles.Bottom + AnchorStyles.Top + AnchorStyles.Left, AnchorStyles)
                .Appearance = Appearance.Button
                .ImageAlign = ContentAlignment.MiddleLeft
                .Size = New System.Drawing.Size(124, 25)
                .TabIndex = 0
                ' Unqualified inside the With block, this assigns the ChildItem field, not the
                ' button's property; the next lines then hand that list to the button.
                ImageList = New ImageList
                ImageList.Images.Add(ChildForm.Icon)
                ChildButton.ImageList = ImageList
                ChildButton.ImageIndex = 0
            End With
        End Sub
        Public Sub SynchroniseButton()
            With ChildButton
                ' The caption is rebuilt from the form title on every pReposition, so a renamed
                ' child shows its new title after the next sync.
                .Text = "      " + ChildForm.Text 'Für Icon Padding
            End With
        End Sub
    End Class

    ''' <summary>
    ''' One-based VB Collection of ChildItem, ordered as MdiChildren was at the last sync; this
    ''' order is the left-to-right order of the buttons.
    ''' </summary>
    Dim mcolControls As New Collection

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private WithEvents moMDIParent As System.Windows.Forms.Form

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        pSetColor()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Init(ByVal voMDIParent As System.Windows.Forms.Form)
        moMDIParent = voMDIParent
        ' From here on the timer repeats the sync, so the bar also follows changes that happen
        ' between activations, such as new titles.
        tmrPoll.Enabled = True
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub moMDIParent_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles moMDIParent.MdiChildActivate
        pSynchronise()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub pSynchronise()
        Dim lolNewControls As New Collection
        Dim liCount As Integer
        Dim loChildForm As System.Windows.Forms.Form
        Dim loChildItem As ChildItem = Nothing
        Dim lbFound As Boolean

        ' Each matched item moves from mcolControls into the new list, so once this loop ends,
        ' mcolControls holds only items whose forms are no longer children.
        For Each loChildForm In moMDIParent.MdiChildren
            lbFound = False

            For liCount = 1 To mcolControls.Count
                loChildItem = CType(mcolControls(liCount), ChildItem)
                If loChildItem.ChildForm Is loChildForm Then
                    lbFound = True
                    lolNewControls.Add(loChildItem)
                    ' Exit For is required after Remove: the loop bound was fixed at the start,
                    ' and the shifted indices would otherwise run past the end of the shrunken
                    ' collection.
                    mcolControls.Remove(liCount)
                    Exit For
                End If
            Next

            If lbFound = False Then
                loChildItem = New ChildItem
                loChildItem.ChildForm = loChildForm

                loChildItem.NewButton()
                sp3D.Controls.Add(loChildItem.ChildButton)
                loChildItem.ChildButton.Top = 1
                ' Top of 1 and height two pixels less than the bar leave a one-pixel margin above
                ' and below each button.
                loChildItem.ChildButton.Height = Me.Height - 2

                AddHandler loChildItem.ChildButton.CheckedChanged, AddressOf Button_CheckedChanged
                AddHandler loChildItem.ChildButton.MouseDown, AddressOf Button_MouseDown
                loChildItem.ChildButton.ContextMenuStrip = Me.cmnItem

                lolNewControls.Add(loChildItem)
            End If

            ' Every button, new or reused, gets an explicit state here; Button_CheckedChanged
            ' cannot do the unchecking during a sync because it walks mcolControls, which at this
            ' point holds only unmatched items.
            loChildItem.ChildButton.Checked = (loChildItem.ChildForm Is moMDIParent.ActiveMdiChild)
        Next

        ' Leftover items are taken out of sp3D, detached from the shared context menu, and both of
        ' their owned disposables are released.
        Do Until mcolControls.Count = 0
            loChildItem = CType(mcolControls(1), ChildItem)
            sp3D.Controls.Remove(loChildItem.ChildButton)
            loChildItem.ChildButton.ContextMenuStrip = Nothing
            loChildItem.ChildButton.Dispose()
            loChildItem.ImageList.Dispose()
            mcolControls.Remove(1)
        Loop

        mcolControls = lolNewControls
        pReposition()

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub pReposition()
        If (mcolControls.Count > 0) Then
            ' Example: a bar 500 wide with 4 buttons gives 500 / 4 - 2 = 123, so Left values are
            ' 2, 127, 252 and 377. Two buttons in a bar 600 wide give 298, which the cap below
            ' cuts to 160.
            Dim lsngWidth As Single = (Me.Width / mcolControls.Count) - 2
            Dim lsngStart As Single = 2

            If lsngWidth > 160 Then lsngWidth = 160

            Dim loChildItem As ChildItem
            For Each loChildItem In mcolControls
                loChildItem.ChildButton.Left = lsngStart
                loChildItem.ChildButton.Width = lsngWidth
                lsngStart = lsngStart + lsngWidth + 2
                loChildItem.SynchroniseButton()
                ' The tooltip carries the full title, which the fixed-width button may clip.
                ttButtons.SetToolTip(loChildItem.ChildButton, loChildItem.ChildForm.Text)
            Next
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ucWindowListBar_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pSetColor()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub pSetColor()
        ' Any error from sp3D or from a ColorsChanged handler is skipped here instead of reaching
        ' BackColorChanged or the constructor.
        On Error Resume Next
        ' Guards against sp3D not existing yet when this runs.
        If Not sp3D Is Nothing Then
            sp3D.ColorCurveToBackground(0.01!)
            ' Raised after sp3D is updated, so handlers that read Color1 and Color2, both taken
            ' from sp3D, see the new values.
            RaiseEvent ColorsChanged(Me, EventArgs.Empty)

        End If

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property Color1() As System.Drawing.Color
        Get
            Return sp3D.Color1
        End Get
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property Color2() As System.Drawing.Color
        Get
            Return sp3D.Color2
        End Get
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ucWindowListBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        pReposition()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPoll.Tick
        ' Errors are swallowed so a failing sync does not surface from the timer on every tick.
        On Error Resume Next
        pSynchronise()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Button_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim loButton As System.Windows.Forms.CheckBox = CType(sender, Windows.Forms.CheckBox)
        ' The previous font is kept so it can be passed to pDisposeOldFont once the button holds
        ' its replacement.
        Dim loOldFont As Font = loButton.Font
        If loButton.Checked Then
            loButton.Font = New Font(loOldFont, FontStyle.Bold)
            pDisposeOldFont(loButton, loOldFont)
            Dim loChildItem As ChildItem
            ' Unchecking the other buttons makes the set behave like radio buttons; each of those
            ' unchecks re-enters this handler through the Else branch and returns that button to
            ' the regular style.
            For Each loChildItem In mcolControls
                If loChildItem.ChildButton Is loButton Then
                    ' Activate is called only when the form is not already active. This avoids a
                    ' second activation and another sync. (Under Mono Focus does not activate a child.)
                    If Not moMDIParent.ActiveMdiChild Is loChildItem.ChildForm Then
                        loChildItem.ChildForm.Activate()
                    End If
                Else
                    loChildItem.ChildButton.Checked = False
                End If
            Next
        Else
            loButton.Font = New Font(loOldFont, FontStyle.Regular)
            pDisposeOldFont(loButton, loOldFont)
        End If
    End Sub

    ' A font that was only inherited from the parent belongs to the parent and is kept.
    Private Sub pDisposeOldFont(ByVal voButton As System.Windows.Forms.CheckBox, ByVal voOldFont As Font)
        ' A button without a parent keeps its old font undisposed.
        If Not voButton.Parent Is Nothing AndAlso Not voOldFont Is voButton.Parent.Font Then
            voOldFont.Dispose()
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim loButton As System.Windows.Forms.CheckBox = CType(sender, Windows.Forms.CheckBox)
        ' A right click checks the button first, so the context menu commands, which act on the
        ' checked button, target the button under the mouse; checking it also activates its form
        ' through Button_CheckedChanged.
        If e.Button = MouseButtons.Right Then
            Dim loChildItem As ChildItem
            For Each loChildItem In mcolControls
                If loChildItem.ChildButton Is loButton Then
                    loButton.Checked = True
                End If
            Next
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Try
            Dim loCollection As New Collection

            Dim loChildItem As ChildItem
            ' Targets are copied out first because closing a form can trigger a sync, which
            ' removes items from mcolControls and would change the collection while it is being
            ' enumerated.
            For Each loChildItem In mcolControls
                If loChildItem.ChildButton.Checked Then
                    loCollection.Add(loChildItem)
                End If
            Next

            Do While loCollection.Count > 0
                loChildItem = CType(loCollection(1), ChildItem)
                Try
                    ' Each close has its own Try, so a form that fails to close does not stop the
                    ' remaining ones.
                    loChildItem.ChildForm.Close()
                Catch ex As Exception
                End Try
                loCollection.Remove(1)
                loChildItem = Nothing
            Loop

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CloseAllSimilarWindowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllSimilarWindowsToolStripMenuItem.Click
        Try
            Dim loCollection As New Collection
            Dim lcTitle As String = ""

            Dim loChildItem As ChildItem
            For Each loChildItem In mcolControls
                If loChildItem.ChildButton.Checked Then
                    ' If more than one button were checked, the last one in order decides the
                    ' Name.
                    lcTitle = loChildItem.ChildForm.Name
                End If
            Next

            For Each loChildItem In mcolControls
                ' Forms are matched by their Name property, not by their title, so this closes the
                ' checked form and every other child with that Name.
                If lcTitle = loChildItem.ChildForm.Name Then
                    loCollection.Add(loChildItem)
                End If
            Next

            Do While loCollection.Count > 0
                loChildItem = CType(loCollection(1), ChildItem)
                Try
                    loChildItem.ChildForm.Close()
                Catch ex As Exception
                End Try
                loCollection.Remove(1)
                loChildItem = Nothing
            Loop

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class
