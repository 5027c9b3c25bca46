' Edits the design-time settings of a multi-select dynamic list variable through a list-source
' sub-control and a "select all by default" checkbox. Init must be called before the checkbox
' handler runs. Init passes the variable definition to the list source and caches the settings
' object. Checkbox changes are written to that object and saved at once. Changes made inside the
' list source are passed on through this control's DataChanged event.
Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucDynamicListMultiDesignControl : Implements IDesignProperty

#Region "Events"

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

#End Region

#Region "Declarations"

    Private moSettings As DynamicListMultiDesignTimeSettings

#End Region

#Region "Initialisation"

    <System.ComponentModel.Description("Initialises the User Control with appropriate data.")> _
    Public Sub Init( _
        <System.ComponentModel.Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition _
    ) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init

        '' Initialise the list source.
        Me.ucListSource.DataType = "List"
        ucListSource.Init(voVarDef)

        '' Get other settings.
        moSettings = DirectCast(voVarDef.DesignTimeSettings, DynamicListMultiDesignTimeSettings)

        '' Default all selected.
        chkSelAll.Checked = Not moSettings.DefaultUnSelected
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        Try
            '' Save the new state.
            If moSettings.DefaultUnSelected <> (Not chkSelAll.Checked) Then
                ' If the user unticks the box, DefaultUnSelected becomes True, is saved, and
                ' DataChanged is raised.
                moSettings.DefaultUnSelected = (Not chkSelAll.Checked)
                moSettings.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucListSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucListSource.DataChanged
        OnDataChanged()
    End Sub

    Private Sub ucDynamicListMultiDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

#End Region

#Region "Helper Functions"

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
