Imports System.Windows.Forms

Friend Module modError

	''' <summary>
	''' Default title, used when ShowError is given no title and the assembly has no product
	''' attribute.
	''' </summary>
	Private msMsgBoxTitle As String = "Visual Scribe"

	Private mcolStack As Collection

	Public Sub SetMessageBoxTitle(ByVal vsTitle As String)
		msMsgBoxTitle = vsTitle
	End Sub
	Public Function MessageBoxTitle() As String
		Return msMsgBoxTitle
	End Function

	Public Sub ShowError(ByVal vex As Exception, Optional ByVal vsTitle As String = "")
		' With no title given, the assembly's product name is used; if the attribute is absent,
		' indexing (0) fails, the error is swallowed, and msMsgBoxTitle is kept.
		If vsTitle = "" Then
			vsTitle = msMsgBoxTitle
			Dim vsPrd As System.Reflection.AssemblyProductAttribute = Nothing
			Try
				vsPrd = CType(GetType(modError).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)(0), System.Reflection.AssemblyProductAttribute)
			Catch ex As Exception

			End Try
			If Not vsPrd Is Nothing Then
				vsTitle = vsPrd.Product
			End If
		End If
		MessageBox.Show(vex.Message, vsTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
	End Sub

	''' <summary>
	''' Rethrows the same exception object after LogError, so callers still see the failure.
	''' </summary>
	Public Sub LogAndThrow(ByVal vex As Exception)
		LogError(vex)
		Throw vex
	End Sub

	Public Sub LogError(ByVal vex As Exception)

	End Sub

End Module
