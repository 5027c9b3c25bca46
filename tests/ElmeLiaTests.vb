Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The standard data types plug-in, used as the host uses it: the engine creates its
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
        loTemplate.Script(1) = poScript(vsScript)
        Return loTemplate
    End Function

    Private Function poScript(ByVal vsScript As String) As Xml.XmlElement
        Dim loXML As New Xml.XmlDocument
        loXML.LoadXml("<SCRIPT>" & vsScript & "</SCRIPT>")
        Return loXML.DocumentElement
    End Function

    Private Function poElement(ByVal voTemplate As ScriptTemplate) As Element
        Return moDoc.DocumentElement.SubElements("").Add(voTemplate.Key)
    End Function

    Private Sub pSetValue(ByVal voElement As Element, ByVal vsProperty As String, ByVal voValue As Object)
        If voValue Is Nothing Then Return
        Dim loInfo As Object = voElement.PropertyNode(vsProperty).ValueObject("")
        If TypeOf voValue Is Boolean Then loInfo.Value = voValue Else loInfo.TextValue = voValue
        loInfo.Save()
    End Sub

    ' Selects the items of a multi-select list, in the given order.
    Private Sub pSelect(ByVal voElement As Element, ByVal vsProperty As String, ByVal ParamArray vnItems() As Integer)
        Dim loInfo As Object = voElement.PropertyNode(vsProperty).ValueObject("")
        loInfo.SelectedItems.Clear()
        For Each lnItem As Integer In vnItems
            loInfo.SelectedItems.Add(loInfo.ListOfItems.Item(lnItem))
        Next
        loInfo.Save()
    End Sub

    Private Sub pReference(ByVal voTemplate As ScriptTemplate, ByVal vsProperty As String, ByVal vsReference As String, ByVal vsSource As String)
        Dim loSettings As DesignTimeSettings = voTemplate.Properties.Item(vsProperty).DesignTimeSettings
        loSettings.References.Item(vsReference).ReferenceKey = voTemplate.Properties.Item(vsSource).Key
        loSettings.References.Save()
    End Sub

    Private Const ITEMS_ABC As String = "<ITEMS><ITEM Display=""Ay"" ItemValue=""a""/><ITEM Display=""Be"" ItemValue=""b""/><ITEM Display=""Ce"" ItemValue=""c""/></ITEMS>"

    ' A: output O = P <op> Q (Standard Template output calculation) of type vsType, P of type vsPType
    ' (configured by vsPConfig); B writes its input I of type vsType, fed by A.O.
    Private Function psCalculated(ByVal vsOperator As String, ByVal vsType As String, ByVal vsPType As String, ByVal voP As Object, ByVal voQ As Object, Optional ByVal vsPConfig As String = "") As String
        Dim loA As ScriptTemplate = poTemplate("", "P", vsPType, "Q", vsType)
        If vsPConfig <> "" Then loA.Properties.Item("P").Configuration.XMLNode.InnerXml = vsPConfig
        loA.Outputs.Add("O")
        loA.OutputConfiguration("O").XMLNode.InnerXml = "<COMBOITEMS><COMBOITEM Order=""1"" Item=""" & loA.Properties.Item("P").Key & """/>" & _
            "<COMBOITEM Order=""2"" Item=""" & loA.Properties.Item("Q").Key & """ Operator=""" & vsOperator & """/></COMBOITEMS>"
        loA.OutputConfiguration("O").SubItem("TYPE").Value("Value") = vsType
        Dim loB As ScriptTemplate = poTemplate("<TOKEN Name=""I""/>")
        loB.Inputs.Add("I")
        loB.InputConfiguration("I").SubItem("TYPE").Value("Value") = vsType

        Dim loElemA As Element = poElement(loA)
        pSetValue(loElemA, "P", voP)
        pSetValue(loElemA, "Q", voQ)
        Dim loElemB As Element = poElement(loB)
        loElemB.InputNode("I") = loElemA.OutputNode("O")
        Return GeneratedText(moDoc, loElemB)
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
        Assert.Equal("PvQv", psCalculated("+", "SimpleText", "SimpleText", "Pv", "Qv"))
    End Sub

    <Fact>
    Public Sub StandardTemplate_UnknownOperator_StopsGeneration()
        Assert.Contains("Unrecognised Operator '-'", psCalculated("-", "SimpleText", "SimpleText", "Pv", "Qv"))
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
        pSetValue(loElem, "P", "ab" & vbCrLf & "cd")
        Assert.Equal("1=ab;2=cd;", GeneratedText(moDoc, loElem))
        loElem = poElement(poTemplate("<TOKEN Name=""P.ROWS""/>", "P", "SimpleText"))
        pSetValue(loElem, "P", "ab")
        Assert.Equal("No inner script provided with .ROWS", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub SimpleText_CurrentRowOutsideRows_IsAnError()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""P.CURRENTROW.TEXT""/>", "P", "SimpleText"))
        Assert.Equal("ERROR: .CURRENTROW.TEXT can only be used inside a .ROWS loop", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub Boolean_WritesValueAndNot()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""B.VALUE""/><T>/</T><TOKEN Name=""B.NOT""/>", "B", "StdBoolean"))
        pSetValue(loElem, "B", True)
        Assert.Equal("True/False", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub StringManipulation_AppliesItsFunctionsToTheirParameters()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""S.UPPER""><SCRIPT><T>abc</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.SUBSTR""><SCRIPT><T>abcdef</T></SCRIPT><SCRIPT><T>2</T></SCRIPT><SCRIPT><T>3</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.LEFTSTR""><SCRIPT><T>abc</T></SCRIPT><SCRIPT><T>2</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.LEFTPAD""><SCRIPT><T>7</T></SCRIPT><SCRIPT><T>3</T></SCRIPT><SCRIPT><T>0</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.REPLACE""><SCRIPT><T>a-b-c</T></SCRIPT><SCRIPT><T>-</T></SCRIPT><SCRIPT><T>+</T></SCRIPT></TOKEN>" & _
            "<TOKEN Name=""S.XMLSTRING""><SCRIPT><T>&lt;&amp;""&gt;</T></SCRIPT></TOKEN>", _
            "S", "StringManipulation"))
        Assert.Equal("ABCbcdab007a+b+c&lt;&amp;&quot;&gt;", GeneratedText(moDoc, loElem))
        loElem = poElement(poTemplate("<TOKEN Name=""S.LEFTSTR""><SCRIPT><T>abc</T></SCRIPT></TOKEN>", "S", "StringManipulation"))
        Assert.Equal("ERROR: .LEFTSTR requires two parameters", GeneratedText(moDoc, loElem))
        loElem = poElement(poTemplate("<TOKEN Name=""S.LEFTPAD""><SCRIPT><T>7</T></SCRIPT><SCRIPT><T>3</T></SCRIPT><SCRIPT/></TOKEN>", "S", "StringManipulation"))
        Dim lsPadded As String = Nothing
        Assert.True(Threading.Tasks.Task.Run(Sub() lsPadded = GeneratedText(moDoc, loElem)).Wait(10000), "an empty pad never ends")
        Assert.Equal("7", lsPadded)
    End Sub

    <Fact>
    Public Sub DynamicList_SelectsAnItemOfItsStaticListSource()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""D.SELECTEDVALUE""/><T>/</T><TOKEN Name=""D.SELECTEDTEXT""/><T>/</T>" & _
            "<TOKEN Name=""L.ITEMS""><SCRIPT><TOKEN Name=""L.ITEM.TEXT""/></SCRIPT></TOKEN>", "L", "StaticList", "D", "DynamicList")
        loTemplate.Properties.Item("L").Configuration.XMLNode.InnerXml = ITEMS_ABC
        pReference(loTemplate, "D", "LISTSOURCE", "L")
        Dim loElem As Element = poElement(loTemplate)
        Dim loInfo As Object = loElem.PropertyNode("D").ValueObject("")
        loInfo.SetSelectedValue("b")
        loInfo.Save()
        Assert.Equal("b/Be/AyBeCe", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub CustomScript_GeneratesItsScriptInTheElement()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""C.TEXT""/>", "C", "CustomScript"))
        loElem.Name = "Elem"
        Dim loInfo As Object = loElem.PropertyNode("C").ValueObject("")
        loInfo.Script.InnerXml = "<SCRIPT><T>by </T><TOKEN Name=""ME.NAME""/></SCRIPT>"
        loInfo.Save()
        Assert.Equal("by Elem", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub SimpleText_TextIsBlankAndChars()
        Dim loElem As Element = poElement(poTemplate("<TOKEN Name=""P.TEXT""/><T>/</T><TOKEN Name=""P.ISBLANK""/><T>/</T><TOKEN Name=""Q.ISBLANK""/><T>/</T>" & _
            "<TOKEN Name=""P.CHARS""><SCRIPT><TOKEN Name=""P.CURRENTCHAR.POSITION""/><TOKEN Name=""P.CURRENTCHAR.CHAR""/><TOKEN Name=""P.CURRENTCHAR.ISLAST""/></SCRIPT></TOKEN>", _
            "P", "SimpleText", "Q", "SimpleText"))
        pSetValue(loElem, "P", "ab")
        Assert.Equal("ab/False/True/1aFalse2bTrue", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub Boolean_AndOr_InTheOutputCalculation()
        Assert.Equal("False", psCalculated("AND", "StdBoolean", "StdBoolean", True, False))
        Assert.Equal("True", psCalculated("OR", "StdBoolean", "StdBoolean", True, False))
    End Sub

    <Fact>
    Public Sub StaticList_CountItemsSelection_AndNoSelectionIsAnError()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""L.COUNT""/><T>/</T><TOKEN Name=""L.NONESELECTED""/><T>/</T>" & _
            "<TOKEN Name=""L.ITEMS""><SCRIPT><TOKEN Name=""L.ITEM.INDEX""/><TOKEN Name=""L.ITEM.VALUE""/><TOKEN Name=""L.ITEM.ISLAST""/></SCRIPT></TOKEN><T>/</T>" & _
            "<TOKEN Name=""L.SELECTEDVALUE""/>", "L", "StaticList")
        loTemplate.Properties.Item("L").Configuration.XMLNode.InnerXml = ITEMS_ABC
        Dim loElem As Element = poElement(loTemplate)
        Dim loInfo As Object = loElem.PropertyNode("L").ValueObject("")
        loInfo.SetSelectedValue("b")
        loInfo.Save()
        Assert.Equal("3/False/1aFalse2bFalse3cTrue/b", GeneratedText(moDoc, loElem))
        Assert.Equal("ERROR: No item has been selected from the list", GeneratedText(moDoc, poElement(loTemplate)))
    End Sub

    <Fact>
    Public Sub MultiSelectLists_SelectedItemsInTheirOrder_AllSelectedByDefault()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""M.SELCOUNT""/><TOKEN Name=""M.SELECTEDITEMS""><SCRIPT><TOKEN Name=""M.ITEM.VALUE""/></SCRIPT></TOKEN><T>/</T>" & _
            "<TOKEN Name=""M.ITEMS""><SCRIPT><TOKEN Name=""M.ITEM.ISSELECTED""/></SCRIPT></TOKEN><T>/</T>" & _
            "<TOKEN Name=""O.SELECTEDITEMS""><SCRIPT><TOKEN Name=""O.ITEM.INDEX""/><TOKEN Name=""O.ITEM.VALUE""/></SCRIPT></TOKEN><T>/</T><TOKEN Name=""A.ALLSELECTED""/>", _
            "L", "StaticList", "M", "DynamicListMulti", "O", "DynamicListMultiOrdered", "A", "DynamicListMulti")
        loTemplate.Properties.Item("L").Configuration.XMLNode.InnerXml = ITEMS_ABC
        For Each lsList As String In {"M", "O", "A"}
            pReference(loTemplate, lsList, "LISTSOURCE", "L")
        Next
        Dim loElem As Element = poElement(loTemplate)
        pSelect(loElem, "M", 0, 2)
        pSelect(loElem, "O", 2, 0)
        Assert.Equal("2ac/TrueFalseTrue/1c2a/True", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub XMLList_ItemsFromItsSourceText_FeedADynamicList_BadXMLIsAnError()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""X.COUNT""/><TOKEN Name=""X.ITEMS""><SCRIPT><TOKEN Name=""X.ITEM.VALUE""/><TOKEN Name=""X.ITEM.TEXT""/></SCRIPT></TOKEN>" & _
            "<T>/</T><TOKEN Name=""D.SELECTEDTEXT""/>", "S", "SimpleText", "X", "XMLList", "D", "DynamicList")
        loTemplate.Properties.Item("X").Configuration.XMLNode.InnerXml = "<ITEMID Value=""r/i""/><DISPLAYID Value="".""/><VALUEID Value=""@v""/>"
        pReference(loTemplate, "X", "XMLTEXTSOURCE", "S")
        pReference(loTemplate, "D", "LISTSOURCE", "X")
        Dim loElem As Element = poElement(loTemplate)
        pSetValue(loElem, "S", "<r><i v=""1"">One</i><i v=""2"">Two</i></r>")
        Dim loInfo As Object = loElem.PropertyNode("D").ValueObject("")
        loInfo.SetSelectedValue("2")
        loInfo.Save()
        Assert.Equal("21One2Two/Two", GeneratedText(moDoc, loElem))
        loElem = poElement(loTemplate)
        pSetValue(loElem, "S", "<r>")
        Assert.Equal("ERROR: The source text is not a valid XML document", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub ScriptSelector_GeneratesTheSelectedItemsScript_FollowingRedirects_ElseTheDefault()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""Z.TEXT""/>", "L", "StaticList", "Z", "ScriptSelector")
        loTemplate.Properties.Item("L").Configuration.XMLNode.InnerXml = ITEMS_ABC
        pReference(loTemplate, "Z", "LISTSOURCE", "L")
        Dim loSettings As Object = loTemplate.Properties.Item("Z").DesignTimeSettings
        loSettings.Script("a") = poScript("<T>for </T><TOKEN Name=""L.SELECTEDTEXT""/>")
        loSettings.RedirectScriptKey("b") = "a"
        loSettings.DefaultScript = poScript("<T>none</T>")
        loSettings.Save()
        Dim loElem As Element = poElement(loTemplate)
        Dim loInfo As Object = loElem.PropertyNode("L").ValueObject("")
        loInfo.SetSelectedValue("b")
        loInfo.Save()
        Assert.Equal("for Be", GeneratedText(moDoc, loElem))
        Assert.Equal("none", GeneratedText(moDoc, poElement(loTemplate)))
    End Sub

    <Fact>
    Public Sub GeneratedText_GeneratesItsDesignScript_AndReportsRecursion()
        Dim loTemplate As ScriptTemplate = poTemplate("<TOKEN Name=""G.TEXT""/>", "P", "SimpleText", "G", "GenText")
        loTemplate.Properties.Item("G").Configuration.XMLNode.InnerXml = "<GENSCRIPT><SCRIPT><T>[</T><TOKEN Name=""P.TEXT""/><T>]</T></SCRIPT></GENSCRIPT>"
        Dim loElem As Element = poElement(loTemplate)
        pSetValue(loElem, "P", "x")
        Assert.Equal("[x]", GeneratedText(moDoc, loElem))
        loTemplate = poTemplate("<TOKEN Name=""G.TEXT""/>", "G", "GenText")
        loTemplate.Properties.Item("G").Configuration.XMLNode.InnerXml = "<GENSCRIPT><SCRIPT><TOKEN Name=""G.TEXT""/></SCRIPT></GENSCRIPT>"
        Assert.Equal("ERROR: Recursion detected when attempting to generate G.TEXT", GeneratedText(moDoc, poElement(loTemplate)))
    End Sub

    <Fact>
    Public Sub StandardContainer_GeneratesItsSubElements()
        Dim loBox As ScriptTemplate = moLib.Templates.Add("Standard Container")
        loBox.Script(1) = poScript("<TOKEN Name=""ME.CONTAINSELEMENTS""/><T>:</T><TOKEN Name=""ME.SUBSCRIPT""/>")
        Dim loInner As ScriptTemplate = poTemplate("<TOKEN Name=""ME.NAME""/><T>;</T>")
        Dim loElem As Element = poElement(loBox)
        loElem.SubElements("").Add(loInner.Key).Name = "A"
        loElem.SubElements("").Add(loInner.Key).Name = "B"
        Assert.Equal("True:A;B;", GeneratedText(moDoc, loElem))
        Assert.Equal("False:", GeneratedText(moDoc, poElement(loBox)))
    End Sub

    ' The items an output calculation may use are those that cast to the output's type
    ' (MatchTypeMethod.AbleToCast); SimpleText's "+" casts each of them.
    <Fact>
    Public Sub OutputCalculation_CastsItsItems_WhereTheTypesAllow()
        Assert.Equal("TrueQv", psCalculated("+", "SimpleText", "StdBoolean", True, "Qv"))
        Assert.Equal("AyQv", psCalculated("+", "SimpleText", "StaticList", Nothing, "Qv", ITEMS_ABC & "<DEFAULTS><ITEMVALUE Value=""a""/></DEFAULTS>"))
        Assert.Equal("GenQv", psCalculated("+", "SimpleText", "GenText", Nothing, "Qv", "<GENSCRIPT><SCRIPT><T>Gen</T></SCRIPT></GENSCRIPT>"))
        Assert.EndsWith("No Name or Key supplied", psCalculated("+", "SimpleText", "XMLList", Nothing, "Qv"))
    End Sub

    <Fact>
    Public Sub Licence_WithoutAKeyFile_ParsersRunUnderTheEvaluationLicence()
        Dim loPlugIn As Reflection.Assembly = moDoc.Finder.Item(FindObjectType.fotParser, "SimpleText").GetType.Assembly
        Assert.False(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(loPlugIn.Location), "ElmeLia.lic")))
        Dim loKeys As LicenceKeyProcessor = loPlugIn.GetCustomAttributes(GetType(LicenceKeyProcessor), True)(0)
        Assert.Equal("Evaluation Licence", loKeys.CurrentLicenceStatus())
    End Sub

End Class
