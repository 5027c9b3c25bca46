' Provides the design-time panel for a single-table selector property, pairing a nested source
' picker with an auto-select checkbox. Init must run before the user touches the checkbox, because
' it loads the settings object that the checkbox handler writes to. Changes from the nested picker
' and from the checkbox both surface as this control's DataChanged event, so a host listening
' through IDesignProperty hears about either.
Option Strict Off
Option Explicit On 
Imports FENVEVIK.VisualScribe.Utility
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Public Class ucDBTableSelectorDesign
    Inherits System.Windows.Forms.UserControl
    Implements IDesignProperty

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged
    Private moSettings As DBTableSelectorDesignTimeSettings

    <Description("Initialises the User Control with appropriate data.")> _
      Public Sub Init(<Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        Me.ucTablesSource.SupportsInterface = GetType(DBTables)
        Me.ucTablesSource.Init(voVarDef)
        ' This is assigned before the checkbox is set on the next line, because setting Checked
        ' can fire the handler, which reads moSettings.
        Me.moSettings = voVarDef.DesignTimeSettings
        ' If this changes the box, CheckedChanged fires, but the values already match, so nothing
        ' is saved.
        Me.chkAutoSelect.Checked = Me.moSettings.AutoCheck
    End Sub

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub ucTablesSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTablesSource.DataChanged
        ' The event is raised again with Me as sender, so the host sees this control as the source
        ' rather than the nested picker.
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub ucCurrentFKCDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

    Private Sub chkAutoSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSelect.CheckedChanged
        Try
            ' Saving happens only on a real difference, which filters out the event fired while
            ' Init loads the box.
            If Me.moSettings.AutoCheck <> Me.chkAutoSelect.Checked Then
                Me.moSettings.AutoCheck = Me.chkAutoSelect.Checked
                Me.moSettings.Save()
                Me.OnDataChanged()
            End If
        Catch ex As Exception
            ' Failures from Save are reported here and not passed to the caller.
            ShowError(ex, "")
        End Try
    End Sub
End Class
