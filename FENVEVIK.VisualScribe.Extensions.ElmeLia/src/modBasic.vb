Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility

Friend Module modBasic
	''' <summary>
	''' Native type names of this extension's parsers; "List" matches SimpleList.NativeType.
	''' </summary>
	Public Const SIMPLE_TEXT As String = "SimpleText"
	Public Const LIST_PARSER As String = "List"
	Public Const SEL_LIST_PARSER As String = "SelectableList"
	Public Const SEL_MULTI_LIST_PARSER As String = "SelectableListMulti"
	Public Const DYN_LIST_MULTI_SEL As String = "DynamicListMulti"
	Public Const XML_LIST_PARSER As String = "XMLList"

	Public mbSimpleTextDisplayWordwrap As Boolean = False

#Region "Utility Functions"

	Public Function bBoolValue(ByVal voXML As XmlNode) As Boolean
		' On Error Resume Next: a missing BOOLVALUE node or Value attribute leaves vsValue as
		' Nothing, which equals "" in VB, so the result is False; text that CBool cannot read also
		' gives False.
		On Error Resume Next
		Dim vsValue As String

		vsValue = voXML.SelectSingleNode("BOOLVALUE/@Value").Value
		If vsValue <> "" Then
			bBoolValue = CBool(vsValue)
		End If
	End Function

	Public Sub SetBoolValue(ByVal voXML As XmlNode, ByVal vbValue As Boolean)
		' Written as "1" or "0", which CBool in bBoolValue reads back as True or False.
		SetAttribute(AddSingleNode(voXML, "BOOLVALUE"), "Value", IIf(vbValue, "1", "0"))
	End Sub
#End Region

#Region "Common Help Functions"
	Public Function ElmeLiaHelpFile() As String
		' The help file must sit in the same folder as this assembly.
		Return System.IO.Path.GetDirectoryName(GetType(modBasic).Assembly.Location) & "\ElmeLia.chm"
	End Function
#End Region

End Module


''' <summary>
''' Base for this extension's parsers, pointing their help at the shared help file.
''' </summary>
Public MustInherit Class ElmeLiaParser
	Inherits LicencedParserBaseClass2

	Public Overrides Function HelpFile() As String
		Return ElmeLiaHelpFile()
	End Function

#Region "Common Help Functions"
	Protected Function HelpFileSuffix(ByVal vsSuffix As String) As String
		' For example, "list" gives "Parser_list.htm".
		Return "Parser_" & vsSuffix & ".htm"
	End Function
#End Region
End Class
