' Shows a modal about dialog that lists three assembly versions: this form's own assembly, the one
' holding Engine.Document, and one the caller passes in. Each version string is the assembly
' name's four-part version, followed by its informational version when one is declared.
#Region " Imports "
Imports System.Reflection
#End Region

Public Class frmAbout

#Region " Public Methods "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub


    Public Sub ShowAbout(ByVal vfrmParent As Form, ByVal voApplicationAssembly As Assembly)
        ' If reading a version fails, execution moves on so the dialog still opens, and that label
        ' keeps its designer text.
        On Error Resume Next
        'Set version information labels
        Me.lblAppVer.Text = Me.GetAssemblyVersion(Me.GetType.Assembly)
        Me.lblEngineVer.Text = Me.GetAssemblyVersion(GetType(Engine.Document).Assembly)
        Me.lblGUIVersion.Text = Me.GetAssemblyVersion(voApplicationAssembly)

        Me.ShowDialog(vfrmParent)
    End Sub
#End Region

#Region " Private Methods "
    Private Function GetAssemblyVersion(ByVal voAss As Assembly) As String
        Dim loRevAttr As System.Reflection.AssemblyInformationalVersionAttribute
        Dim lsVersion As String
        Dim loVer As Version = voAss.GetName.Version

        lsVersion = loVer.Major & "." & _
               loVer.Minor & "." & _
                          loVer.Build & "." & _
                         loVer.Revision

        loVer = Nothing

        Try
            'Revision
            loRevAttr = CType(voAss.GetCustomAttributes(GetType(System.Reflection.AssemblyInformationalVersionAttribute), True)(0), System.Reflection.AssemblyInformationalVersionAttribute)
        Catch
            'ignore
        End Try

        If Not loRevAttr Is Nothing Then
            lsVersion = lsVersion & " " & loRevAttr.InformationalVersion
        End If

        Return lsVersion
    End Function
#End Region

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
