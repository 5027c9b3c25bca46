' Shows the document's libraries in a tree so the user can check or uncheck them, reorder them and
' apply the result. ShowLibraries stores the document, opens an undo snapshot, fills the tree and
' shows the form modally. Unapplied check changes are tracked by pbDirty, which is stored in the
' OK button's Enabled state. Reordering changes the document at once. Check changes wait for OK or
' Apply, where pApplyChanges adds or removes each library and then raises LibrariesChanged. Each
' change validates the current snapshot and opens a new one, so every change is its own undo step.
Option Strict On
Option Explicit On
Friend Class frmReferences

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()


	End Sub

#Region "Class Members"
    '  error collection for library classes
    Private moDoc As Engine.Document
    Private mcolErrors As Collection
    ''' <summary>
    ''' Open undo snapshot; pValidDateSnapshot replaces it after each change.
    ''' </summary>
    Private moSnapshot As Engine.ProjectSnapShot

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised once per pApplyChanges, after all adds and removes.
    ''' </summary>
    Public Event LibrariesChanged(ByVal sender As Object)
#End Region

#Region "Routines"

    Public Sub ShowLibraries(ByVal voDoc As Engine.Document, ByVal vfrmParent As System.Windows.Forms.Form, ByVal voImageList As System.Windows.Forms.ImageList, ByVal voUndo As Engine.ProjectUndo)

        moDoc = voDoc
        ' Taken before any change, because pValidDateSnapshot validates this snapshot.
        moSnapshot = voUndo.GetSnapShot(voDoc)
        Call SetFormIcon(Me, voImageList, 4)
        trvRefs.ImageList = voImageList

        ' populate
        Call pShowLoadedLibraries("")

        ' Modal, so this call returns only after the dialog closes.
        Me.ShowDialog(vfrmParent)

    End Sub

    Private Sub pShowLoadedLibraries(Optional ByVal vsSelectedName As String = "")

        Dim lLibrary As Engine.Library
        Dim lnodAdd As System.Windows.Forms.TreeNode
        Dim liCount As Integer

        ' Rebuilds from the document, so check changes not yet applied are discarded.
        trvRefs.Nodes.Clear()

        For liCount = 1 To moDoc.Libraries.Count
            lLibrary = moDoc.Libraries.Item(liCount)
            lnodAdd = AddLibToList(trvRefs, lLibrary.FileName, lLibrary.Name)
            trvRefs.Nodes.Add(lnodAdd)
            ' Setting Checked fires AfterCheck, which sets pbDirty; the reset at the end of this
            ' routine undoes that.
            lnodAdd.Checked = True
            If lnodAdd.Text = vsSelectedName Then
                trvRefs.SelectedNode = lnodAdd
                lnodAdd.EnsureVisible()
            End If
        Next liCount

        Call PopulateLibList(moDoc, mcolErrors, trvRefs, vsSelectedName, False, False)

        ' Clears the dirty state that the AfterCheck events fired while filling the tree have set.
        pbDirty = False

    End Sub

    ''' <summary>
    ''' Unchecking a library the project still references is undone. The dirty state is saved and
    ''' restored around the re-check, because the re-check fires this handler again and would set
    ''' pbDirty. The raised error skips the pbDirty assignment, so the flag stays as it was.
    ''' </summary>
    Private Sub trvRefs_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvRefs.AfterCheck

        Dim lbDirtyState As Boolean
        Dim lLibrary As Engine.Library
        Dim lnodCheck As System.Windows.Forms.TreeNode = e.Node

        Try
            If Not (lnodCheck Is Nothing) Then
                lLibrary = moDoc.Libraries.Item(lnodCheck.Text)
                If Not (lLibrary Is Nothing) Then
                    If Not lnodCheck.Checked Then
                        If lLibrary.IsReferenced Then
                            lbDirtyState = pbDirty
                            lnodCheck.Checked = True
                            pbDirty = lbDirtyState
                            Err.Raise(vbObjectError, , "This library is currently in use by the project")
                        End If
                    End If
                End If
            End If

            pbDirty = True

        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Up and down are hidden while check changes are pending, because a reorder rebuilds the tree
    ''' and would lose them. Up needs a checked selection with a node above it. Down also needs the
    ''' node below to be checked.
    ''' </summary>
    Private Sub pUpDownEnable()
		Dim lnodSelect As System.Windows.Forms.TreeNode

		If pbDirty Then
            cmdUp.Visible = False
            cmdDown.Visible = False
        Else
            cmdUp.Visible = True
            cmdDown.Visible = True
            lnodSelect = trvRefs.SelectedNode
            If lnodSelect Is Nothing Then
                cmdUp.Enabled = False
                cmdDown.Enabled = False
            Else
                cmdUp.Enabled = (lnodSelect.PrevNode IsNot Nothing) AndAlso lnodSelect.Checked
                cmdDown.Enabled = (lnodSelect.NextNode IsNot Nothing) AndAlso lnodSelect.Checked AndAlso lnodSelect.NextNode.Checked
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dirty state lives in cmdOK.Enabled. The setter keeps Apply in step, shows "Close" when
    ''' nothing is pending and refreshes the up/down buttons.
    ''' </summary>
    Private Property pbDirty() As Boolean

        Get
            Return cmdOK.Enabled

        End Get

        Set(ByVal value As Boolean)
            cmdOK.Enabled = value
            cmdApply.Enabled = value
            If value Then
                cmdCancel.Text = "&Cancel"
            Else
                cmdCancel.Text = "&Close"
            End If
            Call pUpDownEnable()
        End Set
    End Property

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click

        Dim lLibrary As Engine.Library
        Dim lnodSelect As System.Windows.Forms.TreeNode = trvRefs.SelectedNode

        Try
            If Not (lnodSelect Is Nothing) Then
                lLibrary = moDoc.Libraries.Item(lnodSelect.Text)
                ' Applied to the document right away, recorded as an undo step, then the tree is
                ' rebuilt with the moved library still selected.
                lLibrary.Document.Libraries.RaisePriority(lLibrary.Name)
                Call pValidDateSnapshot("Raising the priority of Library '" & lLibrary.Name & "'")
                Call pShowLoadedLibraries(lLibrary.Name)
            End If

        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click

        Dim lLibrary As Engine.Library
        Dim lnodSelect As System.Windows.Forms.TreeNode = trvRefs.SelectedNode

        Try
            If Not (lnodSelect Is Nothing) Then
                lLibrary = moDoc.Libraries.Item(lnodSelect.Text)
                lLibrary.Document.Libraries.LowerPriority(lLibrary.Name)
                Call pValidDateSnapshot("Lowering the priority of Library '" & lLibrary.Name & "'")
                Call pShowLoadedLibraries(lLibrary.Name)
            End If

        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub

	Private Sub pApplyChanges()

		Dim lLibrary As Engine.Library
		Dim lnodCheck As System.Windows.Forms.TreeNode

		' Walks the top-level nodes through NextNode, starting from the first.
		lnodCheck = trvRefs.Nodes(0)
		Do While Not lnodCheck Is Nothing
			lLibrary = moDoc.Libraries.Item(lnodCheck.Text)

			' Checked but not loaded means add; unchecked but loaded means remove; any other node
			' is left alone.
			Select Case lnodCheck.Checked
				Case True
					If lLibrary Is Nothing Then
                        lLibrary = moDoc.Libraries.Add(lnodCheck.Text, False)
                        Call pValidDateSnapshot("Adding Library '" & lLibrary.Name & "' to Project")
                    End If
				Case False
					If Not lLibrary Is Nothing Then
                        moDoc.Libraries.Remove(lnodCheck.Text)
                        Call pValidDateSnapshot("Removing Library '" & lnodCheck.Text & "' from Project")
                    End If
			End Select

			lnodCheck = lnodCheck.NextNode
		Loop

		RaiseEvent LibrariesChanged(Me)

	End Sub

    Private Sub pValidDateSnapshot(ByVal vsValText As String)
        Dim loUndo As Engine.ProjectUndo
        ' ProjectUndo is read before Validate so that the next snapshot comes from the same undo
        ' object.
        loUndo = moSnapshot.ProjectUndo
        Call moSnapshot.Validate(vsValText, False)
        ' A new snapshot is opened so that later changes form separate undo entries.
        moSnapshot = loUndo.GetSnapShot(moDoc)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            Call pApplyChanges()
            pbDirty = False
            Me.Close()

        Catch ex As Exception
            ' On failure, the tree is rebuilt to show what actually reached the document. Errors
            ' from the rebuild are swallowed so that only the first error is reported.
            Call ShowError(ex, "")
            Try
                Call pShowLoadedLibraries("")
            Catch
            End Try
        End Try

    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        Try
            Call pApplyChanges()
            pbDirty = False
            ' Apply keeps the dialog open, so the tree is refreshed from the document.
            Call pShowLoadedLibraries("")

        Catch ex As Exception
            Call ShowError(ex, "")
            Try
                Call pShowLoadedLibraries("")
            Catch
            End Try
        End Try

    End Sub

    Private Sub trvRefs_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvRefs.AfterSelect

        Try
            ' Up and down availability depends on the new selection.
            Call pUpDownEnable()

        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub
#End Region

    Private Sub frmReferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = VsGUIHelpFile()
    End Sub
End Class
