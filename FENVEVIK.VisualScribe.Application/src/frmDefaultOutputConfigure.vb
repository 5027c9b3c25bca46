' Edits two output flags in a modal dialog: values load from the settings into checkboxes and are
' written back as "1" or "0" only on OK.
Imports FENVEVIK.VisualScribe.Engine
Class frmDefaultOutputConfigure
    Inherits System.Windows.Forms.Form

    Public Function ShowConfig(ByVal vfrmParent As Form, ByVal voSettings As CustomProperty) As Boolean
        'Load settings
        Me.chkAutoSave.Checked = Val(voSettings.SubItem("AUTOSAVE").Value("Value"))
        Me.chkSaveOnWarning.Checked = Val(voSettings.SubItem("SAVEONWARNING").Value("Value"))

        'Show dialog
        If ShowDialog(vfrmParent) = DialogResult.OK Then 'Save settings
            voSettings.SubItem("AUTOSAVE").Value("Value") = IIf(Me.chkAutoSave.Checked, "1", "0")
            voSettings.SubItem("SAVEONWARNING").Value("Value") = IIf(Me.chkSaveOnWarning.Checked, "1", "0")
            Return True 'Notify that changes are made
        Else
            Return False 'Notify that no changes are made
        End If
    End Function

    Private Sub chkAutoSave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoSave.CheckedChanged
        Try
            ' The frame is usable only while auto-save is on.
            fraAutoSave.Enabled = chkAutoSave.Checked
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub
End Class
