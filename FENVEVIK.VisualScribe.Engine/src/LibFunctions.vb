' Keeps a library's functions in step with its XML, where each LibFunction wraps one FUNCTION
' child element and LibFunctions holds them in a collection keyed by the Name attribute. Adding,
' removing or renaming a function changes both the XML and the collection, then calls
' fPopulateFunctionsFinder on the library's foLibraries. fInit must run before the other members,
' because it sets the node and library and builds the collection. Each function keeps its
' description, script, parameters and a hidden template as child elements of its own node.
Imports FENVEVIK.VisualScribe.LanguageAutomation
Imports System.Xml

Public Enum ScriptErrors
  ScriptError = &H80040100
End Enum

Public Class LibFunctions
  Private moXML As XmlNode
  Private moLib As Library
  Private mcolFunctions As clsCollection

  Friend Function Library() As Library
    Library = moLib
  End Function
  Public Function Count() As Short
    Count = mcolFunctions.Count
  End Function
  ''' <summary>
  ''' Raises vbObjectError + 1 when Item already returns a function for the name; otherwise a new
  ''' FUNCTION node is created and the collection key is the given name.
  ''' </summary>
  Public Function Add(ByVal vsName As String) As LibFunction
    Dim loFunction As LibFunction

    loFunction = Item(vsName)
    If Not loFunction Is Nothing Then
      Err.Raise(vbObjectError + 1, , "A function with the name '" & vsName & "' is already present in this library")
    End If

    loFunction = New LibFunction(modXML.AddUniqueNode(moXML, "FUNCTION", "Name", vsName), Me)
    Call mcolFunctions.Add(loFunction, vsName)
    moLib.foLibraries.fPopulateFunctionsFinder()
    Add = loFunction
  End Function
  ''' <summary>
  ''' vvKey goes to both Item and the collection's Remove, so the XML node and the collection entry
  ''' that get removed belong to the same function.
  ''' </summary>
  Public Sub Remove(ByVal vvKey As Object)
    Dim loFunc As LibFunction

    loFunc = Item(vvKey)
    If loFunc Is Nothing Then
      Err.Raise(vbObjectError + 1, , "Unable to find Function '" & vvKey & "'""")
    End If

    Dim loNode As XmlNode
    ' Nodes without a Name attribute are skipped, and Exit For stops at the first match, so only
    ' one node is deleted.
    For Each loNode In moXML.SelectNodes("FUNCTION")
      If Not loNode.Attributes.GetNamedItem("Name") Is Nothing AndAlso loNode.Attributes.GetNamedItem("Name").Value = loFunc.Name Then
        moXML.RemoveChild(loNode)
        Exit For
      End If
    Next

    Call mcolFunctions.Remove(vvKey)
    moLib.foLibraries.fPopulateFunctionsFinder()
  End Sub
  Public Function Item(ByVal vvKey As Object) As LibFunction
    Item = mcolFunctions.Item(vvKey)
  End Function
  Public Function Key(ByVal vnIndex As Short) As String
    Key = mcolFunctions.Key(vnIndex)
  End Function
  ''' <summary>
  ''' Called by the Name setter before it changes the attribute, so the collection key keeps
  ''' matching the stored name.
  ''' </summary>
  Friend Sub fRekey(ByVal vsOldKey As String, ByVal vsNewKey As String)
    mcolFunctions.ReKey(vsOldKey, vsNewKey)
  End Sub


  '*****************************************************************************************************
  '* Private Methods
  '*****************************************************************************************************
  Friend Sub fInit(ByVal voXML As XmlNode, ByVal voLib As Library)
    moXML = voXML
    moLib = voLib
    Call pLoad()
  End Sub
  ''' <summary>
  ''' Replaces the collection with one LibFunction for each FUNCTION child, keyed by the name that
  ''' the wrapper reads back.
  ''' </summary>
  Private Sub pLoad()
    Dim loXMLFuncs As XmlNodeList
    Dim i As Short
    Dim loXML As XmlNode
    Dim loFunc As LibFunction

    mcolFunctions = New clsCollection

    loXMLFuncs = moXML.SelectNodes("FUNCTION")
    For i = 0 To loXMLFuncs.Count - 1
      loXML = loXMLFuncs.Item(i)
      loFunc = New LibFunction(loXML, Me)
      Call mcolFunctions.Add(loFunc, loFunc.Name)
    Next i
  End Sub
End Class
Public Class LibFunction
  Private moXML As XmlNode
  Private moFunctions As LibFunctions
  Private moVarTemplate As ScriptTemplate
  Private moVarTemplates As ScriptTemplates
  Private WithEvents moVarDefs As VarDefinitions


  Public Property Description() As String
    Get
      Description = modXML.AddSingleNode(moXML, "DESCRIPTION").InnerText
    End Get
    Set(ByVal Value As String)
      modXML.AddSingleNode(moXML, "DESCRIPTION").InnerText = Value
    End Set
  End Property
  Public Property Name() As String
    Get
      ' A node without a Name attribute yields Nothing instead of raising an error.
      On Error Resume Next
      Name = moXML.Attributes.GetNamedItem("Name").Value
    End Get
    Set(ByVal Value As String)
      Dim loFunc As LibFunction

      ' An unchanged name does nothing. If another function already uses the new name, the change
      ' is silently dropped. The rekey runs first, while Name still returns the old value.
      If Value <> Name Then
        loFunc = moFunctions.Item(Value)
        If loFunc Is Nothing Then
          moFunctions.fRekey(Name, Value)
          Call modXML.SetAttribute(moXML, "Name", Value)
          moFunctions.Library.foLibraries.fPopulateFunctionsFinder()
        End If
      End If
    End Set
  End Property
  Public Property Script() As String
    Get
      Script = modXML.AddSingleNode(moXML, "SCRIPT").InnerText
    End Get
    Set(ByVal Value As String)
      modXML.AddSingleNode(moXML, "SCRIPT").InnerText = Value
    End Set
  End Property
  Public Function Parameters() As VarDefinitions
    Parameters = moVarDefs
  End Function


  '*****************************************************************************************************
  '* Friend Methods
  '*****************************************************************************************************
  Friend Sub New(ByVal voXML As XmlNode, ByVal voFunctions As LibFunctions)
    moXML = voXML
    moFunctions = voFunctions

    ' Hidden templates live under HIDDENTEMPLATES. The first one is reused, or else one is added
    ' as "_Root" and renamed "Template". Both the set and the template are then locked.
    moVarTemplates = New InternalScriptTemplates(modXML.AddSingleNode(moXML, "HIDDENTEMPLATES"), voFunctions.Library)
    moVarTemplate = moVarTemplates.Item(1)
    If moVarTemplate Is Nothing Then
      moVarTemplate = moVarTemplates.Add("_Root")
      moVarTemplate.Name = "Template"
    End If
    moVarTemplates.fLockTemplates = True
    moVarTemplate.fLockTemplate = True

    ' Parameters are input definitions held in PARAMETERS and tied to the hidden template, and
    ' callers may add or remove them.
    moVarDefs = New VarDefinitions(moVarTemplate, modXML.AddSingleNode(moXML, "PARAMETERS"), enumVarDefType.vdtInput)
    moVarDefs.fAddRemoveAllowed = True
  End Sub
End Class
