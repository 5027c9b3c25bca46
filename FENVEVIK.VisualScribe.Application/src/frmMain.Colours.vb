#Region "Imports"

Imports System
Imports System.Drawing.Printing

Imports std = System.String

Imports FENVEVIK.VisualScribe.Utility

Imports Microsoft.Win32

#End Region

Partial Friend Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    ''' <summary>
    ''' Opens the help file that pPopulateHelpMenus stored under the clicked item's text.
    ''' </summary>
    Private Sub mnuCHMHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            System.Diagnostics.Process.Start(CStr(mcolHelpMenu.Item(CType(sender, MenuItem).Text)))
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The status bar panels take the gradient of the toolstrips of the current theme.
    ''' </summary>
    Private Sub pSetStatusBarColor()
        lblStatus.Color1 = ProfessionalColors.ToolStripGradientBegin
        lblStatus.Color2 = ProfessionalColors.ToolStripGradientEnd
        pnlStatusLeft.Color1 = lblStatus.Color1
        pnlStatusLeft.Color2 = lblStatus.Color2
    End Sub

    ''' <summary>
    ''' The panel behind the toolstrip takes the window list's shading, so the two read as one bar.
    ''' </summary>
    Private Sub pSynchroniseToolstripColor()
        spToolstrip.Color1 = ucWindowList.Color1
        spToolstrip.Color2 = ucWindowList.Color2
    End Sub

    Private Sub ucWindowList_ColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucWindowList.ColorsChanged
        pSynchroniseToolstripColor()
    End Sub

End Class
