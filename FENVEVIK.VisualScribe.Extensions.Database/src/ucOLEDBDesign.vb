' Design-time page, built only when FOSP is False, that edits the auto-connect flag of a variable
' definition's connection settings. Init must run first to load those settings and set the
' checkbox. After that, each change the user makes is saved and reported through DataChanged.
#If FOSP = False Then
Imports System.Data.OleDb
Public Class ucOLEDBDesign
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IDesignProperty

#Region "Variables and properties"
    Protected moVar As FENVEVIK.VisualScribe.Engine.VarDefinition
    Private moDesign As DBConnectionDesignTimeSettings
    Public Event DataChanged(ByVal obj As Object, ByVal ev As System.EventArgs) Implements Utility.IDesignProperty.DataChanged

#End Region

#Region "FENVEVIK Component code"

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub 'New

#End Region

    Public Overridable Sub Init(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Implements Utility.IDesignProperty.Init
        moVar = voVarDef
        moDesign = moVar.DesignTimeSettings()
        chkAutoConnect.Checked = moDesign.AutoConnect
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs)
    End Sub

    Private Sub chkAutoConnect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoConnect.CheckedChanged
        Try
            ' Xor is true only when the checkbox differs from the stored value, so a change made
            ' by Init itself causes no save and no DataChanged. Before Init, moDesign is Nothing
            ' and the error goes to ShowError.
            If chkAutoConnect.Checked Xor moDesign.AutoConnect Then
                moDesign.AutoConnect = chkAutoConnect.Checked
                moDesign.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucFieldSelectDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Points the help provider at the help file returned by DalnoRexHelpFile.
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

End Class
#End If
