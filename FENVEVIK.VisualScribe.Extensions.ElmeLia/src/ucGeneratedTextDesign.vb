' A design-time control that shows a generated-text variable's script in the seTest script editor
' and lets the user change it through the frmGenScript dialog. Init must run first. It casts the
' variable's design-time settings to GeneratedTextDesignTimeSettings, keeps both objects, and
' loads the script together with the built-in function list. cmdEdit passes those same objects to
' the dialog.
Option Strict On
Option Explicit On 
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Public Class ucGeneratedTextDesign
    Inherits System.Windows.Forms.UserControl
    Implements IDesignProperty

    Private moGenInfo As GeneratedTextDesignTimeSettings
    Private moVarDef As VarDefinition

    Public Event DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Public Sub Init(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init
        moGenInfo = CType(voVarDef.DesignTimeSettings(), GeneratedTextDesignTimeSettings)
        moVarDef = voVarDef

        Dim oColl As IxreVio.ScriptEditor.BuiltInFunctions
        oColl = Utility.Intellisense.colBuiltIns(Nothing)
        seTest.BuiltIns = oColl

        seTest.oText = moGenInfo.Script
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try

            Dim oScriptEdit As New frmGenScript

            If oScriptEdit.bEditGenScript(ParentForm, moVarDef, moGenInfo) Then
                ' The editor is refreshed and DataChanged raised only when bEditGenScript returns
                ' True. A False result leaves the editor and any listeners as they were.
                seTest.oText = Nothing
                seTest.oText = moGenInfo.Script

                RaiseEvent DataChanged(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            ' Any failure, including an invalid cast in the dialog, is shown to the user and goes
            ' no further than this click handler.
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucGeneratedTextDesign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub
End Class
