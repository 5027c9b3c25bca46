' Edits the design-time settings of a database table variable. Init casts the variable's settings
' and initialises ucDB as an OLEDBConnection editor and ucGenFor as a DBSelection editor, both on
' the same variable. It then loads the show-table-name checkbox from the settings. Changes from
' either child control, and real changes of the checkbox, are all reported as this control's
' DataChanged event.
Option Strict On
Option Explicit On
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucTableDesignControl
    Inherits UserControl
    Implements IDesignProperty

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Private moVar As VarDefinition
    Private moDesign As DBTableDesignTimeSettings

    Public Sub Init(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init
        moVar = voVarDef
        moDesign = CType(moVar.DesignTimeSettings(), DBTableDesignTimeSettings)

        ucDB.DataType = "OLEDBConnection"
        ucDB.Init(moVar)

        ucGenFor.DataType = "DBSelection"
        ucGenFor.Init(moVar)

        ' Setting Checked here can raise CheckedChanged. The comparison in that handler stops it
        ' from saving or raising DataChanged when the value already matches the settings.
        chkShowName.Checked = moDesign.ShowTableName
    End Sub

    Private Sub ucDB_evDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDB.DataChanged
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub chkShowName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowName.CheckedChanged
        Try
            If moDesign.ShowTableName <> chkShowName.Checked Then
                moDesign.ShowTableName = chkShowName.Checked
                ' The setting is saved before DataChanged is raised. If Save throws, the error is
                ' shown and no event is raised.
                moDesign.Save()
                RaiseEvent DataChanged(Me, New System.EventArgs())
            End If
        Catch exp As Exception
            ShowError(exp, "")
        End Try
    End Sub

    Private Sub ucGenFor_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucGenFor.DataChanged
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub ucTableDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub
End Class
