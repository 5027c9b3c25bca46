' Edits the design-time table definition kept in a variable's design-time settings. Init stores
' the variable and its settings, initialises ucGenFor as a DBSelection editor on the same
' variable, and shows the table's schema through ucTDisplay. The schema button opens the
' table-structure editor. Only when the editor reports success does it store the table, save the
' settings, redraw and raise DataChanged. Changes reported by ucGenFor are passed on as this
' control's DataChanged. Init must run before the button is used, because the click handler reads
' the settings that Init stores.
Option Strict On
Option Explicit On
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Imports System.Data.DataTable


Public Class ucTableDTDesignControl
    Inherits UserControl
    Implements IDesignProperty

#Region " Class Level variables "

    Public Event DataChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDesignProperty.DataChanged

    Dim moVar As VarDefinition
    Dim moInfo As DBTableDesignTimeDesignTimeSettings

#End Region

    <System.ComponentModel.Description("Initialises the User Control with appropriate data.")> _
    Public Sub Init(<System.ComponentModel.Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        'Set design time values within UI
        moInfo = CType(voVarDef.DesignTimeSettings, DBTableDesignTimeDesignTimeSettings)
        moVar = voVarDef
        ucGenFor.DataType = "DBSelection"
        ucGenFor.Init(voVarDef)
        pShowTable()
    End Sub

    Private Sub pShowTable()
        ucTDisplay.DisplayTable(moInfo.Table())
    End Sub

    Private Sub cmdSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSchema.Click
        Try
            Dim ofrm As New frmEditTableStructure, oTbl As DataTable
            oTbl = moInfo.Table
            ' With no stored table yet, the editor is given an empty one named DesignTimeTable,
            ' and that table is kept only if EditTable returns True.
            If oTbl Is Nothing Then oTbl = New DataTable("DesignTimeTable")
            If ofrm.EditTable(Nothing, True, False, oTbl, Me.ParentForm, "The Design-Time table") Then
                moInfo.Table() = oTbl
                moInfo.Save()
                pShowTable()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch exp As Exception
            ' Any failure, including one in Save, is shown to the user, and no DataChanged is
            ' raised for it.
            ShowError(exp, "")
        End Try
    End Sub

    Private Sub ucGenFor_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucGenFor.DataChanged
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub ucTableDTDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub
End Class
