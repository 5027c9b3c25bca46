' Design-time panel for a WHERE clause property. Init loads the property's
' WhereClauseDesignTimeSettings into two checkboxes and initialises the embedded table list and
' generate-for controls. Each checkbox change writes its flag back to the settings, saves them and
' raises DataChanged. Changes in either child control are forwarded as this control's DataChanged,
' so a host hears of every edit through one event.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucWhereClauseDesignControl
    Implements IDesignProperty

    Private moDesign As WhereClauseDesignTimeSettings

    Private Sub chkAllowOr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowOr.CheckedChanged
        ' Resume Next covers the assignment only; a failing Save propagates and DataChanged is not raised.
        On Error Resume Next

        If Not moDesign Is Nothing Then
            moDesign.AllowOr = chkAllowOr.Checked()

            On Error GoTo 0
            moDesign.Save()

            RaiseEvent DataChanged(Me, e)

        End If

    End Sub

    Public Event DataChanged As IDesignProperty.DataChangedEventHandler Implements IDesignProperty.DataChanged

    Public Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init

        moDesign = voVarDef.DesignTimeSettings()

        ' moDesign is set first, so if this assignment changes the box's state, the CheckedChanged
        ' handler runs during Init, writes the same value back, saves and raises DataChanged.
        chkAllowOr.Checked = moDesign.AllowOr

        chkFreeForm.Checked = moDesign.AllowFreeFormFields

        UcTableList.Init(voVarDef)

        ' DataType is set before Init so that the child control is initialised for DBSelection
        ' items.
        ucGenFor.DataType = "DBSelection"
        ucGenFor.Init(voVarDef)

    End Sub

    Private Sub UcTableList_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcTableList.DataChanged, ucGenFor.DataChanged
        RaiseEvent DataChanged(Me, e)

    End Sub

    Private Sub ucWhereClauseDesignControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Me.Width / 2 yields a Double that is converted to Integer with banker's rounding: a
        ' width of 301 gives 150.5, stored as 150, while 303 gives 151.5, stored as 152.
        pnlRight.Width = Me.Width / 2

    End Sub

    Private Sub ucWhereClauseDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()

    End Sub

    Private Sub chkFreeForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFreeForm.CheckedChanged
        On Error Resume Next

        ' The settings are Nothing until Init has run, so changes made before then are neither
        ' stored nor reported.
        If Not moDesign Is Nothing Then
            moDesign.AllowFreeFormFields = chkFreeForm.Checked()

            On Error GoTo 0
            moDesign.Save()

            RaiseEvent DataChanged(Me, e)

        End If

    End Sub

End Class

Friend Class ucWhereTableList
    Inherits ucTableListCheckBoxes

    ''' <summary>
    ''' Limits the inherited checkbox list to DBTable items.
    ''' </summary>
    Protected Overrides Function DataTypeToShow() As String
        Return "DBTable"

    End Function

    Protected Overrides Function DisplayCaption() As String
        Return "The items that can be included in the WHERE clause?"

    End Function

End Class
