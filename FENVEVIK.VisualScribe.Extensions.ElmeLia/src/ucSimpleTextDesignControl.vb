' Design-time editor for a simple text variable's default text, allow-spaces flag and
' hide-from-user flag. Init copies the settings into the controls while mbInitialising suppresses
' their change handlers. After that, each control change that differs from the stored value is
' written, saved at once, and announced through DataChanged.
Imports FENVEVIK.VisualScribe.Engine, FENVEVIK.VisualScribe.Extensions.ElmeLia

Public Class ucSimpleTextDesignControl
    Inherits System.Windows.Forms.UserControl
    Implements Utility.IDesignProperty

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' Set before InitializeComponent so that change events raised while the controls are built
        ' are ignored; moSettings is still Nothing then.
        mbInitialising = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    Private mbInitialising As Boolean
    Private moSettings As SimpleTextDesignTimeSettings

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Utility.IDesignProperty.DataChanged

    Public Sub Init(ByVal voVarDef As Engine.VarDefinition) Implements Utility.IDesignProperty.Init
        mbInitialising = True

        ' The variable's DesignTimeSettings must be a SimpleTextDesignTimeSettings, or CType
        ' throws.
        moSettings = CType(voVarDef.DesignTimeSettings, SimpleTextDesignTimeSettings)
        With moSettings
            txtDefault.Text = .DefaultText
            chkSpace.Checked = .AllowSpaces
            chkHide.Checked = .HideFromUser
        End With

        mbInitialising = False
    End Sub

    Private Sub txtDefault_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDefault.TextChanged
        Try
            If Not mbInitialising Then
                ' The comparison skips saving and DataChanged when the value is the same, for
                ' example when the text is set to what is already stored.
                If moSettings.DefaultText <> txtDefault.Text Then
                    moSettings.DefaultText = txtDefault.Text
                    moSettings.Save()
                    Call OnDataChanged()
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New EventArgs)
    End Sub

    Private Sub chkSpace_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSpace.CheckedChanged
        Try
            If Not mbInitialising Then
                If moSettings.AllowSpaces <> chkSpace.Checked Then
                    moSettings.AllowSpaces = chkSpace.Checked
                    moSettings.Save()
                    OnDataChanged()
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub txtDefault_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtDefault.KeyPress
        Try
            ' Only a typed space is discarded; existing text keeps its spaces when the box is
            ' unchecked.
            If Not chkSpace.Checked Then
                If e.KeyChar = " "c Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub ucSimpleTextDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

    Private Sub chkHide_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkHide.CheckedChanged
        Try
            If Not mbInitialising Then
                ' Same write, save and notify pattern as the other handlers, so listeners hear of
                ' each real change exactly once.
                If moSettings.HideFromUser <> chkHide.Checked Then
                    moSettings.HideFromUser = chkHide.Checked
                    moSettings.Save()
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

End Class
