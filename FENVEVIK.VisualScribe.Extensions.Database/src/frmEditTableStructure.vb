''' <summary>
''' Dialog that edits the structure of one table in a ucTableDesign.
''' </summary>
Friend Class frmEditTableStructure
    Inherits Form

    Private ucDesign As New ucTableDesign
    Private cmdOK As New Button
    Private cmdCancel As New Button

    Public Sub New()
        Dim loButtons As New Panel
        loButtons.Dock = DockStyle.Bottom
        loButtons.Size = New Size(612, 36)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdOK.SetBounds(450, 6, 75, 23)
        cmdCancel.SetBounds(531, 6, 75, 23)
        cmdOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cmdCancel.Anchor = cmdOK.Anchor
        loButtons.Controls.AddRange(New Control() {cmdOK, cmdCancel})
        ucDesign.Dock = DockStyle.Fill
        Controls.AddRange(New Control() {ucDesign, loButtons})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        ClientSize = New Size(612, 420)
        StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Shows the table for editing. On OK, rvTable is set to the edited table and True is
    ''' returned; on Cancel, rvTable is left as it was.
    ''' </summary>
    Public Function EditTable(ByVal voDB As DBConnectionInfo, ByVal vbShowTableName As Boolean, _
                              ByVal vbAllowImport As Boolean, ByRef rvTable As DataTable, _
                              ByVal voParent As IWin32Window, ByVal vsCaption As String) As Boolean
        Text = vsCaption
        ucDesign.TableNameVisible = vbShowTableName
        ucDesign.ImportTableVisible = vbAllowImport
        ucDesign.Init(voDB, rvTable)
        If ShowDialog(voParent) = DialogResult.OK Then
            rvTable = ucDesign.Table()
            Return True
        End If
        Return False
    End Function

End Class
