''' <summary>
''' Signals a script generation failure of its own type, passing the message and any inner exception
''' to ScriptGenerationException.
''' </summary>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")> _
Public Class NoOutputScriptException
	Inherits ScriptGenerationException
	Public Sub New(ByVal vsMessage As String)
		MyBase.New(vsMessage)
	End Sub

	Public Sub New(ByVal vsMessage As String, ByVal inner As Exception)
		MyBase.New(vsMessage, inner)
	End Sub
End Class
