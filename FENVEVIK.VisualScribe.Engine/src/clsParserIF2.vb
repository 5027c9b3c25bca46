' Implements the IF operator for script generation. Generate takes two or three scripts
' (condition, then-branch, optional else-branch) and turns the condition into its script text. It
' lowercases that text outside quoted literals and evaluates it as an XPath predicate against the
' small node tree cached by XMLNode. A match generates the second script; no match generates the
' third, if there is one.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml
Imports System.Xml.Xsl
Imports System.ComponentModel

Friend Class clsParserIF2
    Inherits ParserBaseClass

    Private Shared moInputXML As XPathDocument = New XPathDocument(New StringReader("<true>1</true>"))
    ' A string comparison rather than a check of IF() != 0
    Private Shared msXSL1 As String = "<?xml version=""1.0""?><xsl:stylesheet xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" version=""1.0""><xsl:output method=""text"" />" _
            & "   <xsl:template match=""/"">" _
            & "       <xsl:if test="""
    Private Shared msXSL2 As String = """>1" _
            & "       </xsl:if>" _
            & "   </xsl:template></xsl:stylesheet>"

    Private Shared moXMLNode As System.Xml.XmlNode = Nothing
    ''' <summary>
    ''' Builds the tree once and keeps it in moXMLNode: ROOT holds TEST, which holds a child named
    ''' true. Generate selects TEST[condition] from ROOT, so inside the predicate the context is
    ''' TEST. A condition of true selects that child and counts as true, while false selects
    ''' nothing. A bare number is read as a position, so 1 matches and 0 or 2 do not.
    ''' </summary>
    Public Shared Function XMLNode() As System.Xml.XmlNode
        If moXMLNode Is Nothing Then
            Dim oDoc As New System.Xml.XmlDocument
            moXMLNode = oDoc.CreateElement("ROOT")
            Dim oTest As System.Xml.XmlNode
            oTest = AddNode(moXMLNode, "TEST")
            AddNode(oTest, "true")
        End If
        XMLNode = moXMLNode
    End Function

    Public Overrides Function DisplayName() As String
        DisplayName = "IF Operator"
    End Function

    Public Overrides Sub Generate(ByVal voContextElement As Element,
         ByVal voContextVarDef As VarDefinition,
         ByVal vsFunction As String,
         ByVal vcolScripts As Collection,
         ByVal voScript As ScriptOutput)
        '2 or 3 parameters, cond and fenvevik. yes and iff no
        If vcolScripts.Count < 2 Or vcolScripts.Count > 3 Then
            Err.Raise(vbObjectError, , "Incorrect number of parameters for 'IF' statement")
        End If

        ' String compare IF condition to "true" rather than condition != 0
        Dim ovRes As ScriptResult
        ' Item 1 is the condition; only the text of its generated result is used.
        ovRes = voContextElement.GenerateTestScript(vcolScripts.Item(1))

        ' If test result script is blank, return error
        ' Now convert the result to lowercase, outside quoted literals, to standardize
        Dim nd_test As System.Xml.XmlNode = Nothing
        ' XPath names and operators are case sensitive, so 'Yes'='Yes' AND TRUE becomes
        ' 'Yes'='Yes' and true, which parses and is true, while the quoted literal keeps its case.
        Dim sCondition As String = psLowerOutsideLiterals(ovRes.Script())
        Select Case sCondition
            Case ""
                Err.Raise(vbObjectError, , "No boolean condition provided for 'IF'")
        End Select

        ' Test the validity of the xpath condition statement
        Try
            ' A condition that does not parse throws here and is raised again as an error that
            ' names the condition; a condition that parses but is false just returns Nothing.
            nd_test = XMLNode().SelectSingleNode("TEST[" & sCondition & "]")
        Catch ex As Exception
            Err.Raise(vbObjectError, , "Invalid boolean condition: " & sCondition)
        End Try

        If nd_test Is Nothing Then ' false condition
            ' With only two scripts, a false condition generates nothing.
            If vcolScripts.Count > 2 Then
                voContextElement.GenerateScript(vcolScripts.Item(3))
            End If
        Else ' true condition
            voContextElement.GenerateScript(vcolScripts.Item(2))
        End If

    End Sub

    Public Overrides Function NativeType() As String
        NativeType = "__IF"
    End Function

    ''' <summary>
    ''' Lowercases only characters outside quoted literals. A literal closes only on the quote
    ''' character that opened it, so "it's" stays whole, and an unclosed quote leaves the rest of
    ''' the text unchanged.
    ''' </summary>
    Private Shared Function psLowerOutsideLiterals(ByVal vsText As String) As String
        Dim oText As New System.Text.StringBuilder(vsText.Length)
        Dim bInQuote As Boolean = False
        Dim cQuote As Char = " "c
        For Each cNext As Char In vsText
            If bInQuote Then
                oText.Append(cNext)
                If cNext = cQuote Then bInQuote = False
            ElseIf cNext = "'"c OrElse cNext = """"c Then
                bInQuote = True
                cQuote = cNext
                oText.Append(cNext)
            Else
                oText.Append(Char.ToLower(cNext))
            End If
        Next
        Return oText.ToString()
    End Function
    Public Overrides Sub InitFromValues(ByVal voObject As ParserValueObject)
        'Nothing
    End Sub
    ''' <summary>
    ''' No value is assigned, so Nothing is returned.
    ''' </summary>
    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        'Nothing
    End Function
End Class
