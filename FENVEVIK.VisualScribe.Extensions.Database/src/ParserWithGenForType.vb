' Abstract base for parsers that build GenForType objects from a key and a source element;
' subclasses may override this creation.
Option Explicit On
Option Strict On

Imports FENVEVIK.VisualScribe.Engine

Public MustInherit Class ParserWithGenForType
    Inherits LicencedParserBaseClass2

    Public Sub New()
    End Sub

    Protected Overridable Function GetGenForObject(ByVal vsGenForKey As String, ByVal voSourceElement As Engine.Element) As GenForType
        Return New GenForType(vsGenForKey, voSourceElement)
    End Function
End Class
