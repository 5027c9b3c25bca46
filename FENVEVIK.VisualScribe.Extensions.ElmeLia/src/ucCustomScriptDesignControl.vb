' Edits the design-time settings of a custom script property: inline or popup mode, toolbar
' visibility, and editor line count. Init copies the settings into the controls. Each change
' handler writes a value back only when it differs from the stored one, then saves and raises
' DataChanged. Because Init loads matching values, the handlers it triggers change nothing. Before
' Init, moDesign is Nothing, so the handlers skip writing altogether.
Imports FENVEVIK.VisualScribe.Utility

Public Class ucCustomScriptDesignControl
    Implements IDesignProperty

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Private moDesign As CustomScriptDesignTimeSettings

    Public Sub Init(ByVal voVarDef As Engine.VarDefinition) Implements Utility.IDesignProperty.Init
        moDesign = voVarDef.DesignTimeSettings
        optInline.Checked = moDesign.Inline
        chkShowButtons.Checked = moDesign.ShowToolbar
        txtLines.Text = moDesign.Lines
    End Sub

    ''' <summary>
    ''' Handles both option buttons, so a single mode switch can fire this twice; the second call
    ''' finds the value unchanged.
    ''' </summary>
    Private Sub optOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPopup.CheckedChanged, optInline.CheckedChanged
        Try
            If moDesign Is Nothing = False Then
                If optInline.Checked <> moDesign.Inline Then
                    moDesign.Inline = optInline.Checked
                    moDesign.Save()
                    RaiseEvent DataChanged(Me, New EventArgs)
                End If
            End If
            ' The inline options frame follows the radio button even before any settings are
            ' loaded.
            fraInLine.Visible = optInline.Checked
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub chkShowButtons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowButtons.CheckedChanged
        Try
            If moDesign Is Nothing = False Then
                If moDesign.ShowToolbar <> chkShowButtons.Checked Then
                    moDesign.ShowToolbar = chkShowButtons.Checked
                    moDesign.Save()
                    RaiseEvent DataChanged(Me, New EventArgs)
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub txtLines_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLines.TextChanged
        Try
            ' Val reads the leading number, so "12x" gives 12, while empty or non-numeric text
            ' gives 0 and is stored as 1, matching the minimum that ucCustomScript enforces.
            Dim sLines As String = Val(txtLines.Text)
            If Val(sLines) = 0 Then sLines = "1"
            If moDesign Is Nothing = False Then
                If moDesign.Lines <> Val(sLines) Then
                    moDesign.Lines = Val(sLines)
                    moDesign.Save()
                    RaiseEvent DataChanged(Me, New EventArgs)
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub ucCustomScriptDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = modBasic.ElmeLiaHelpFile
    End Sub
End Class
