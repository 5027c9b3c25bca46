' Lists the document and its libraries that have unsaved changes in a checked list so the user can
' choose which to save. colSaveItems resets the form's state, fills the list through
' pPopulateFileList and pAddObject, and shows the dialog only if something changed; otherwise it
' returns an empty collection straight away. Yes returns the checked objects, and No returns an
' empty collection. Closing the dialog any other way, or an error under Yes, returns Nothing, so
' callers can tell cancel apart from saving nothing.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Friend Class frmSaveAll
    Inherits System.Windows.Forms.Form

    Private mcolReturn As Collection
    Private mbItems As Boolean

    Public Function colSaveItems(ByVal voDoc As Document, ByVal frmParent As System.Windows.Forms.Form) As Collection

        ' Reset so a reused form never returns the previous call's result; Nothing stays unless
        ' Yes or No sets it.
        mbItems = False
        mcolReturn = Nothing
        lstSave.Items.Clear()

        pPopulateFileList(voDoc)

        If mbItems Then
            Me.ShowDialog(frmParent)
        Else
            mcolReturn = New Collection
        End If

        Return mcolReturn

    End Function

    Private Sub pPopulateFileList(ByVal voDoc As Document)

        Dim lc As Integer

        'Add the document 
        pAddObject(voDoc)

        'Enumerate the library objects
        For lc = 1 To voDoc.Libraries.Count
            ' Library items are indexed from 1 to Count.
            pAddObject(voDoc.Libraries.Item(lc))
        Next lc

    End Sub

    Private Sub pAddObject(ByVal voFile As FileObject)

        Dim vsFile As String
        Dim oItem As GenericListItem

        'If it's been changed, then it needs saved...
        vsFile = voFile.FileName

        If voFile.Changed Then
            If vsFile = "" Then
                vsFile = "(Untitled)"
            Else
                vsFile = System.IO.Path.GetFileName(vsFile)
            End If

            If TypeOf voFile Is Document Then
                oItem = New GenericListItem(vsFile, voFile)
            Else
                ' Libraries are indented two spaces so they read as children of the document
                ' listed first.
                oItem = New GenericListItem("  " & vsFile, voFile)
            End If

            ' Every changed file starts checked.
            lstSave.Items.Add(oItem, True)
            mbItems = True
        End If

    End Sub


    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click

        Dim lc As Integer
        Dim oItem As GenericListItem

        Try
            mcolReturn = New Collection
            With lstSave
                'For each of the checked items,
                For lc = 0 To .CheckedIndices.Count - 1
                    'Add the item to the return collection
                    oItem = CType(.Items(.CheckedIndices(lc)), GenericListItem)
                    mcolReturn.Add(oItem.Value)

                Next lc
            End With
            Me.Close()

        Catch exError As System.Exception

            ShowError(exError, "")
            ' On error the caller gets Nothing, the same as a cancel.
            mcolReturn = Nothing

        End Try

    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click

        mcolReturn = New Collection
        Me.Close()

    End Sub

End Class
