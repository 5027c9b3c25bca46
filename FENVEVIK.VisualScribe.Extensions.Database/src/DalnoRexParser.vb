Imports FENVEVIK.VisualScribe.Engine
Public MustInherit Class DalnoRexParser
    Inherits LicencedParserBaseClass2

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the extension's shared help file.
    ''' </summary>
    Public Overrides Function HelpFile() As String
        Return modDalnoRex.DalnoRexHelpFile()
    End Function

    ''' <summary>
    ''' Builds a page name inside the help file, e.g. suffix "Text" gives "Parser_Text.htm".
    ''' </summary>
    Protected Function HelpFileSuffix(ByVal vsSuffix As String) As String
        Return "Parser_" + vsSuffix + ".htm"
    End Function
End Class
