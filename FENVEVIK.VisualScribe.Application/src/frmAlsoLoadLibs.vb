Imports FENVEVIK.VisualScribe.RegLib

''' <summary>
''' Lets the user pick one registered library to load with a project that misses an item.
''' </summary>
Friend Class frmAlsoLoadLibs
    Inherits System.Windows.Forms.Form

    Private WithEvents trvLibs As New TreeView
    Private WithEvents cmdOK As New Button
    Private cmdCancel As New Button

    Public Sub New()
        MyBase.New()

        Dim loLabel As New Label
        Dim loButtons As New Panel

        loLabel.Text = "Choose the Library that contains the missing item:"
        loLabel.Dock = DockStyle.Top
        trvLibs.Dock = DockStyle.Fill
        trvLibs.HideSelection = False
        cmdOK.Text = "OK"
        cmdOK.Enabled = False
        cmdOK.DialogResult = Windows.Forms.DialogResult.OK
        cmdOK.SetBounds(190, 6, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        cmdCancel.SetBounds(271, 6, 75, 23)
        loButtons.Height = 35
        loButtons.Dock = DockStyle.Bottom
        loButtons.Controls.AddRange(New Control() {cmdOK, cmdCancel})
        Me.Controls.AddRange(New Control() {trvLibs, loLabel, loButtons})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.ClientSize = New Size(352, 260)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Select Library"
    End Sub

    ''' <summary>
    ''' Returns the registered name of the chosen library, or "" when the dialog is cancelled.
    ''' </summary>
    Public Function GetLibrary(ByVal vfrmParent As Form, ByVal vimlIcons As ImageList) As String
        Dim loLib As LibRegItem

        trvLibs.ImageList = vimlIcons
        For Each loLib In New Register().GetLibraries()
            trvLibs.Nodes.Add(AddLibToList(trvLibs, loLib.Path, loLib.LibraryName))
        Next

        If Me.ShowDialog(vfrmParent) = Windows.Forms.DialogResult.OK Then
            Return trvLibs.SelectedNode.Text
        End If
        Return ""
    End Function

    Private Sub trvLibs_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trvLibs.AfterSelect
        cmdOK.Enabled = True
    End Sub

    Private Sub trvLibs_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles trvLibs.DoubleClick
        If cmdOK.Enabled Then cmdOK.PerformClick()
    End Sub

End Class
