''' <summary>
''' Modal about dialog listing three versions: this form's assembly, the assembly holding
''' Engine.Document, and the caller's assembly. ShowAbout fills the labels through
''' GetAssemblyVersion, then opens over the parent.
''' </summary>
Public Class frmAbout
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		SetStyle(ControlStyles.SupportsTransparentBackColor, True)
	End Sub

#End Region

	Public Sub ShowAbout(ByVal vfrmParent As System.Windows.Forms.Form, ByVal voApplicationAssembly As System.Reflection.Assembly)
		On Error Resume Next
		' Under On Error Resume Next, a failing lookup leaves its label unchanged and the dialog
		' still opens.
		lblAppVer.Text = GetAssemblyVersion(Me.GetType.Assembly)
		lblEngineVer.Text = GetAssemblyVersion(GetType(Engine.Document).Assembly)
		lblGUIVersion.Text = GetAssemblyVersion(voApplicationAssembly)

		Me.ShowDialog(vfrmParent)
	End Sub
	Private Function GetAssemblyVersion(ByVal voAss As System.Reflection.Assembly) As String
		Dim loVer As String
		Dim loOtherInfo As System.Reflection.AssemblyInformationalVersionAttribute
		With voAss.GetName.Version
			loVer = .Major & "." & .Minor & "." & .Build & "." & .Revision
		End With
		Try
			loOtherInfo = DirectCast(voAss.GetCustomAttributes(GetType(System.Reflection.AssemblyInformationalVersionAttribute), True)(0), System.Reflection.AssemblyInformationalVersionAttribute)
		Catch
		End Try
		If loOtherInfo Is Nothing = False Then
			loVer &= " " & loOtherInfo.InformationalVersion
		End If
		Return loVer
	End Function

	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
End Class
