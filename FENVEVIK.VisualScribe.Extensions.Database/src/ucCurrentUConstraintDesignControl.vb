' A design-time property editor that hands its work to the embedded ucTablesSource control. Init
' restricts that control to sources supporting the single-table DBTable type and then initializes
' it with the variable definition. On load, the help provider is pointed at the file that
' DalnoRexHelpFile returns.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Linq.Enumerable
Imports FENVEVIK.VisualScribe.Extensions.Elk
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Languages.ElmeLia
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.VisualScribeException

Public Class ucCurrentUConstraintDesignControl
    Inherits UserControl
    Implements IDesignProperty

    Public Event DataChanged(sender As Object, e As EventArgs) Implements IDesignProperty.DataChanged

    Public Sub Init(voVarDef As VarDefinition) Implements IDesignProperty.Init
        ucTablesSource.SupportsInterface = GetType(DBTable)
        ucTablesSource.Init(voVarDef)
    End Sub

    Private Sub ucTablesSource_DataChanged(sender As Object, e As EventArgs) Handles ucTablesSource.DataChanged
        ' The event is raised again with this control as sender, so listeners see the outer editor
        ' and not the inner control.
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub ucCurrentUConstraintDesignControl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub
End Class
