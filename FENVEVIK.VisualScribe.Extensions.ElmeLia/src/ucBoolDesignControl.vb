' Edits the design-time settings of a boolean variable: the style (check box or Yes/No radio
' buttons) and the default value. Init must run first; it loads the settings object and copies its
' values into the controls. After that, each control change is written back, saved at once and
' announced through DataChanged.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucBoolDesignControl
    Implements IDesignProperty

    Private moInfo As StdBooleanDesignTimeSettings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        pLoadCombo()

    End Sub

    Private Sub pLoadCombo()

        Me.cmbStyle.Items.Add("Check Box")
        Me.cmbStyle.Items.Add("Yes/No radio buttons")

    End Sub
    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Public Sub Init(ByVal voVarDef As Engine.VarDefinition) Implements IDesignProperty.Init

        moInfo = voVarDef.DesignTimeSettings()

        ' The index follows the order in pLoadCombo: 0 is the check box and 1 is the radio
        ' buttons.
        Me.cmbStyle.SelectedIndex = IIf(moInfo.StyleIsCheckBox, 0, 1)

        optYes.Checked = moInfo.DefaultValue

        optNo.Checked = Not optYes.Checked

    End Sub

    Private Sub cmbStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStyle.SelectedIndexChanged
        Try


            ' Saving only when the value differs keeps Init, whose control assignments fire these
            ' handlers, from saving or raising DataChanged for values just loaded.
            If moInfo.StyleIsCheckBox <> (cmbStyle.SelectedIndex = 0) Then

                moInfo.StyleIsCheckBox = (cmbStyle.SelectedIndex = 0)

                moInfo.Save()
                OnDataChanged()

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Protected Sub OnDataChanged()

        RaiseEvent DataChanged(Me, New EventArgs)

    End Sub
    ''' <summary>
    ''' Both buttons share this handler, which reads only optYes, so the stored default is whether
    ''' Yes is checked.
    ''' </summary>
    Private Sub optYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optYes.CheckedChanged, optNo.CheckedChanged
        Try


            If moInfo.DefaultValue <> optYes.Checked Then

                moInfo.DefaultValue = optYes.Checked

                moInfo.Save()
                OnDataChanged()

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucBoolDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This must be set after load so that all file references will be complete
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

End Class
