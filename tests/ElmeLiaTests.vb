Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The standard data types plug-in (015), used as the host uses it: the engine creates its
''' parsers and template types from the register the installer wrote. Templates are added to the
''' installed Sample library in memory only.
''' </summary>
Public Class ElmeLiaTests

    Private moDoc As Document
    Private moLib As Library

    Public Sub New()
        EnsureTrialInstalled()
        moDoc = New Document
        moDoc.InitNew("")
        moLib = moDoc.Libraries.Add("Sample")
    End Sub

    Private Function poTemplate(ByVal vsScript As String, ByVal ParamArray vsProps() As String) As ScriptTemplate
        Dim loTemplate As ScriptTemplate = moLib.Templates.Add("Standard Template")
        For lnProp As Integer = 0 To vsProps.Length - 1 Step 2
            loTemplate.Properties.Add(vsProps(lnProp)).DataType = vsProps(lnProp + 1)
        Next
        Dim loXML As New Xml.XmlDocument
        loXML.LoadXml("<SCRIPT>" & vsScript & "</SCRIPT>")
        loTemplate.Script(1) = loXML.DocumentElement
        Return loTemplate
    End Function

    Private Function poElement(ByVal voTemplate As ScriptTemplate) As Element
        Return moDoc.DocumentElement.SubElements("").Add(voTemplate.Key)
    End Function

    Private Sub pSetText(ByVal voElement As Element, ByVal vsProperty As String, ByVal vsText As String)
        Dim loInfo As Object = voElement.PropertyNode(vsProperty).ValueObject("")
        loInfo.TextValue = vsText
        loInfo.Save()
    End Sub

    Private Function psGenerate(ByVal voElement As Element) As String
        Dim lcolElements As New Collection
        lcolElements.Add(voElement)
        Dim loResult As GenerateResult = moDoc.Generate(lcolElements)
        If loResult.ScriptError IsNot Nothing Then Return "ERROR: " & loResult.ScriptError.ErrorString
        Return loResult.Script(1).Script
    End Function

    ' A: output O = P <op> Q (Standard Template output calculation); B writes its input I, fed by A.O.
    Private Function psCalculated(ByVal vsOperator As String) As String
        Dim loA As ScriptTemplate = poTemplate("", "P", "SimpleText", "Q", "SimpleText")
        loA.Outputs.Add("O")
        loA.OutputConfiguration("O").XMLNode.InnerXml = "<COMBOITEMS><COMBOITEM Order=""1"" Item=""" & loA.Properties.Item("P").Key & """/>" & _
            "<COMBOITEM Order=""2"" Item=""" & loA.Properties.Item("Q").Key & """ Operator=""" & vsOperator & """/></COMBOITEMS>"
        loA.OutputConfiguration("O").SubItem("TYPE").Value("Value") = "SimpleText"
        Dim loB As ScriptTemplate = poTemplate("<TOKEN Name=""I.TEXT""/>")
        loB.Inputs.Add("I")
        loB.InputConfiguration("I").SubItem("TYPE").Value("Value") = "SimpleText"

        Dim loElemA As Element = poElement(loA)
        pSetText(loElemA, "P", "Pv")
        pSetText(loElemA, "Q", "Qv")
        Dim loElemB As Element = poElement(loB)
        loElemB.InputNode("I") = loElemA.OutputNode("O")
        Return psGenerate(loElemB)
    End Function

    <Fact>
    Public Sub Engine_CreatesTheStandardDataTypesAndTemplateTypes()
        For Each lsType As String In {"SimpleText", "GenText", "Label", "StdBoolean", "StaticList", "DynamicList", "DynamicListMulti", _
                                      "DynamicListMultiOrdered", "SelectableList", "SelectableListMulti", "XMLList", "CustomScript", _
                                      "ScriptSelector", "StringManipulation"}
            Assert.IsAssignableFrom(Of ParserBaseClass)(moDoc.Finder.Item(FindObjectType.fotParser, lsType))
        Next
        Assert.NotNull(moDoc.Finder.Item(FindObjectType.fotScriptTemplateType, "Standard Template"))
        Assert.NotNull(moDoc.Finder.Item(FindObjectType.fotScriptTemplateType, "Standard Container"))
    End Sub

    <Fact>
    Public Sub StandardTemplate_CombinesItems_IntoTheLinkedInput()
        Assert.Equal("PvQv", psCalculated("+"))
    End Sub

    <Fact>
    Public Sub StandardTemplate_UnknownOperator_StopsGeneration()
        Assert.Contains("Unrecognised Operator '-'", psCalculated("-"))
    End Sub

    <Fact>
    Public Sub StandardTemplate_OutputLinkedToInput_PassesThatInputsVariable()
        Dim loSource As ScriptTemplate = poTemplate("")
        loSource.Outputs.Add("O")
        Dim loLinked As ScriptTemplate = poTemplate("")
        loLinked.Inputs.Add("I")
        loLinked.Outputs.Add("O")
        loLinked.OutputConfiguration("O").SubItem("IOLINK").Value("EqualsInput") = loLinked.Inputs.Item("I").Key
        Dim loElemSource As Element = poElement(loSource)
        Dim loElemLinked As Element = poElement(loLinked)
        loElemLinked.InputNode("I") = loElemSource.OutputNode("O")

        Assert.Same(loElemSource.OutputNode("O").NodeVariable, loElemLinked.OutputNode("O").NodeVariable)
    End Sub

    <Fact>
    Public Sub SimpleText_Rows_LoopsOverEachRow()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""P.ROWS""><SCRIPT><TOKEN Name=""P.CURRENTROW.POSITION""/><T>=</T>" & _
                                                      "<TOKEN Name=""P.CURRENTROW.TEXT""/><T>;</T></SCRIPT></TOKEN>", "P", "SimpleText"))
        pSetText(loElem, "P", "ab" & vbCrLf & "cd")
        Assert.Equal("1=ab;2=cd;", psGenerate(loElem))
    End Sub

    <Fact>
    Public Sub SimpleText_CurrentRowOutsideRows_IsAnError()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""P.CURRENTROW.TEXT""/>", "P", "SimpleText"))
        Assert.Equal("ERROR: .CURRENTROW.TEXT can only be used inside a .ROWS loop", psGenerate(loElem))
    End Sub

    <Fact>
    Public Sub Boolean_WritesValueAndNot()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""B.VALUE""/><T>/</T><TOKEN Name=""B.NOT""/>", "B", "StdBoolean"))
        Dim loInfo As Object = loElem.PropertyNode("B").ValueObject("")
        loInfo.Value = True
        loInfo.Save()
        Assert.Equal("True/False", psGenerate(loElem))
    End Sub

    <Fact>
    Public Sub StringManipulation_AppliesItsFunctionsToTheirParameters()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""S.UPPER""><SCRIPT><T>abc</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.SUBSTR""><SCRIPT><T>abcdef</T></SCRIPT><SCRIPT><T>2</T></SCRIPT><SCRIPT><T>3</T></SCRIPT></TOKEN>", _
            "S", "StringManipulation"))
        Assert.Equal("ABCbcd", psGenerate(loElem))
    End Sub

    <Fact>
    Public Sub DynamicList_SelectsAnItemOfItsStaticListSource()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""D.SELECTEDVALUE""/><T>/</T><TOKEN Name=""D.SELECTEDTEXT""/><T>/</T>" & _
            "<TOKEN Name=""L.ITEMS""><SCRIPT><TOKEN Name=""L.ITEM.TEXT""/></SCRIPT></TOKEN>", "L", "StaticList", "D", "DynamicList")
        loTemplate.Properties.Item("L").Configuration.XMLNode.InnerXml = "<ITEMS><ITEM Display=""Ay"" ItemValue=""a""/><ITEM Display=""Be"" ItemValue=""b""/></ITEMS>"
        Dim loSettings As DesignTimeSettings = loTemplate.Properties.Item("D").DesignTimeSettings
        loSettings.References.Item("LISTSOURCE").ReferenceKey = loTemplate.Properties.Item("L").Key
        loSettings.Save()
        Dim loElem As Element = poElement(loTemplate)
        Dim loInfo As Object = loElem.PropertyNode("D").ValueObject("")
        loInfo.SetSelectedValue("b")
        loInfo.Save()
        Assert.Equal("b/Be/AyBe", psGenerate(loElem))
    End Sub

    <Fact>
    Public Sub CustomScript_GeneratesItsScriptInTheElement()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""C.TEXT""/>", "C", "CustomScript"))
        loElem.Name = "Elem"
        Dim loInfo As Object = loElem.PropertyNode("C").ValueObject("")
        loInfo.Script.InnerXml = "<SCRIPT><T>by </T><TOKEN Name=""ME.NAME""/></SCRIPT>"
        loInfo.Save()
        Assert.Equal("by Elem", psGenerate(loElem))
    End Sub

End Class
