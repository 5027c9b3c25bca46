' Works out, for the element whose script is being generated, whether a container built on one
' chosen template lies above it and how many levels up it is. InitFromValues keeps that template.
' Generate dispatches on the function name. Both EXISTS and ANCESTOR call pFindMatchingParent,
' which climbs ParentElements one level at a time and counts the steps. FunctionName lists the two
' function names on top of the base class's list. Option Compare Text makes the Select Case name
' checks case-insensitive.
Option Compare Text

Friend Class RequiredTemplateParser
    Inherits Engine.ParserBaseClass2
    '----------------------------------
    Private moReqTemplate As Engine.ScriptTemplate

    Public Overrides Sub InitFromValues(ByVal voXMLValue As System.Xml.XmlNode, ByVal voObject As Object)
        MyBase.InitFromValues(voXMLValue, voObject)
        ' The object given at initialisation is taken as the required template; if none is given
        ' it stays Nothing, which Generate checks before searching.
        moReqTemplate = voObject
    End Sub

    Public Overrides Sub Generate(ByVal voContextElement As Engine.Element, ByVal voContextVarDef As Engine.VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As Engine.ScriptOutput)
        '------------------------------------
        ' Generate some script
        Dim oParentWithReq As Engine.Element
        Dim nGen As Integer
        Dim oParent As Engine.Element


        Select Case vsFunction
            Case "EXISTS"
                'Tests whether this container has any containters based on the chosen template
                If Not moReqTemplate Is Nothing Then
                    'Work up the tree until we find an ancestor container with a matching template
                    pFindMatchingParent(voContextElement, oParent, nGen)
                End If
                ' oParent is only set on a match, so EXISTS writes "True" or "False".
                voScript.ScriptWrite((Not oParent Is Nothing).ToString)

            Case "ANCESTOR"
                'Tells us how far back up the tree an ancestor is
                If Not moReqTemplate Is Nothing Then
                    ' Example: element E has parent P, and P's parent Q uses the required
                    ' template; nGen ends at 2 and oParentWithReq is Q.
                    pFindMatchingParent(voContextElement, oParentWithReq, nGen)
                    If oParentWithReq Is Nothing Then
                        voScript.ScriptError("Element is not contained by Required container '" & moReqTemplate.Name & "'")
                    End If
                Else
                    voScript.ScriptError("Required Template not loaded in this project")
                End If
                ' nGen is written even after an error: 0 when no template is loaded, or the count
                ' of levels up to the root when nothing matched.
                voScript.ScriptWrite(nGen.ToString)

            Case Else
                voScript.ScriptError("Function '" & vsFunction & "' not recognised")

        End Select
    End Sub

    Private Sub pFindMatchingParent(ByVal voFromElement As Engine.Element, ByRef roElemResult As Engine.Element, ByRef rnHowFar As Integer)
        '-------------------------------
        ' Scroll up the tree until we find a container with the required template
        Dim oP As Engine.Element
        oP = voFromElement
        rnHowFar = 0
        ' The loop stops at the root, whose ParentElements is Nothing. The step up comes before
        ' the test, so the starting element's own template is never checked.
        Do Until oP.ParentElements Is Nothing
            oP = oP.ParentElements.ParentElement
            rnHowFar += 1
            ' This is a reference comparison, so only the very same template instance counts as a
            ' match, not one with the same name.
            If oP.Template Is moReqTemplate Then
                roElemResult = oP
                Exit Do
            End If
        Loop
    End Sub

    Public Overrides Function NativeType() As String
        Return "RTP"
    End Function

    Public Overrides Function FunctionName(Optional ByVal voContextTemplate As Engine.ScriptTemplate = Nothing) As Collection
        Dim col As Collection
        col = MyBase.FunctionName(voContextTemplate)
        ' Adds to the collection returned by the base class.
        col.Add(New Engine.ParserFunction("EXISTS", "Returns 'True' if a container based on the Specified Template is a parent of the current Element"))
        col.Add(New Engine.ParserFunction("ANCESTOR", "Returns the number indicating how far up the ancestor tree the parent is"))
        Return col
    End Function

    Public Overrides Function DesignDataObject() As Object
    End Function

    Public Overrides Function DisplayDataObject() As Object
    End Function

    Public Overrides Function DisplayName() As String
        Return "Required Template Parser"
    End Function

    Public Overrides Function EditDataObject() As Object
    End Function
End Class
