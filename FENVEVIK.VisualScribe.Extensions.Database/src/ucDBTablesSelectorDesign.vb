' Provides the design-time panel for a multi-table selector property, with a nested source picker
' and two checkboxes stored in the property's design-time settings. One checkbox maps directly to
' RetainAllForeignKeys. The other is stored inverted as DefaultUnSelected. Init loads both boxes
' after it takes the settings object. Each handler writes, saves and raises DataChanged only when
' the box and the stored value differ, so loading the boxes in Init does not trigger a save.
Option Strict Off
Option Explicit On 
Imports FENVEVIK.VisualScribe.Utility
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Public Class ucDBTablesSelectorDesign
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
    Private moDesign As DBTablesSelectorDesignTimeSettings

    Protected Sub OnDataChanged(ByVal e As EventArgs)
        RaiseEvent DataChanged(Me, e)
    End Sub

    <Description("Initialises the User Control with appropriate data.")> _
      Public Sub Init(<Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        Me.ucTablesSource.SupportsInterface = GetType(DBTables)
        Me.ucTablesSource.Init(voVarDef)
        ' This must come before the two Checked assignments below, since they can fire handlers
        ' that read moDesign.
        Me.moDesign = voVarDef.DesignTimeSettings
        Me.chkAllFks.Checked = Me.moDesign.RetainAllForeignKeys
        ' Stored inverted: DefaultUnSelected = True shows the box unchecked, and False shows it
        ' checked.
        Me.chkSelAll.Checked = Not Me.moDesign.DefaultUnSelected
    End Sub

    Private Sub ucTablesSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTablesSource.DataChanged
        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

    Private Sub chkAllFks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllFks.CheckedChanged
        Try
            ' Xor is True only when the box and the stored flag differ. For example, Checked True
            ' and stored False gives True, so the value is saved.
            If Me.chkAllFks.Checked Xor Me.moDesign.RetainAllForeignKeys Then
                Me.moDesign.RetainAllForeignKeys = Me.chkAllFks.Checked
                Me.moDesign.Save()
                Me.OnDataChanged(EventArgs.Empty)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        Try
            ' This compares against the inverted box. Stored True with the box unchecked gives
            ' True <> True, which is False, so nothing is saved.
            If Me.moDesign.DefaultUnSelected <> (Not Me.chkSelAll.Checked) Then
                Me.moDesign.DefaultUnSelected = Not Me.chkSelAll.Checked
                Me.moDesign.Save()
                ' This forwards the handler's own EventArgs, while the foreign-key handler passes
                ' EventArgs.Empty.
                Me.OnDataChanged(e)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class
