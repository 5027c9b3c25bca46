' Edits the design-time settings of a single-select dynamic list variable: a list-source
' sub-control plus an auto-select checkbox. Init must run before any handler, because it passes
' the variable definition to the list source and caches the settings object the checkbox handler
' writes to. Edits inside the list source are passed on through this control's DataChanged event.
Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucDynamicListDesignControl : Implements IDesignProperty

#Region "Declarataions"

    Private moSettings As DynamicListDesignTimeSettings

#End Region

#Region "Public"

    Public Sub Init(ByVal voVarDef As VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init


        '' Initialise the list source.
        Me.ucListSource.DataType = "List"
        ucListSource.Init(voVarDef)

        '' Initialise other settings.
        moSettings = DirectCast(voVarDef.DesignTimeSettings, DynamicListDesignTimeSettings)

        ' Setting Checked fires chkAutoSelect_CheckedChanged. The value already matches the stored
        ' setting there, so nothing is saved and no event is raised.
        chkAutoSelect.Checked = moSettings.AutoCheck

    End Sub

#End Region

#Region "Events"

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.DataChanged

#Region "Helper Functions"

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Events"

    Private Sub ucListSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucListSource.DataChanged
        OnDataChanged()
    End Sub

    Private Sub ucDynamicListDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

    Private Sub chkAutoSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSelect.CheckedChanged
        Try
            '' Save the new state.
            If moSettings.AutoCheck <> chkAutoSelect.Checked Then
                ' The settings are saved immediately on each real change. DataChanged is raised
                ' after the save.
                moSettings.AutoCheck = chkAutoSelect.Checked
                moSettings.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

#End Region

#End Region

End Class
