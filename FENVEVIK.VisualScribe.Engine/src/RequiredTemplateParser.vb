' Answers script-time questions about whether the current Element sits inside a container built
' from one required template. InitFromValues must run first to store the
' RequiredTemplateParserInfo that names the template. Generate then dispatches on the function
' name, walks up the element's parents with pFindMatchingParent and writes the answer into the
' ScriptOutput. EXISTS writes True or False, ANCESTOR writes how many levels up the match lies,
' and any other name raises a script error. Option Compare Text makes the Select Case match on
' function names case-insensitive.
Option Compare Text
Option Strict On
Option Explicit On 
Imports System.ComponentModel


Public Class RequiredTemplateParser
    Inherits ParserBaseClass2

#Region "User Interface"

    Private moReqTemplate As RequiredTemplateParserInfo

#End Region

    Public Overrides Sub InitFromValues(ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' CType throws InvalidCastException if the value object is not a
        ' RequiredTemplateParserInfo, so a wrongly typed object fails here rather than later in
        ' Generate.
        moReqTemplate = CType(voObject, RequiredTemplateParserInfo)
    End Sub

    Public Overrides Sub Generate(ByVal voContextElement As Element, ByVal voContextVarDef As VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As ScriptOutput)

        Select Case vsFunction
            Case "EXISTS"
                Dim oNowt As Element = Nothing
                ' With no template loaded, EXISTS quietly writes False instead of raising an error
                ' as ANCESTOR does.
                If Not moReqTemplate Is Nothing Then
                    Dim nNowt As Integer
                    pFindMatchingParent(voContextElement, oNowt, nNowt)
                End If
                ' CStr of a Boolean gives "True" or "False", so the script receives that exact
                ' text.
                voScript.ScriptWrite(CStr(Not (oNowt Is Nothing)))
            Case "ANCESTOR"
                Dim oGenElem As Element = Nothing
                Dim nLevels As Integer
                If Not moReqTemplate Is Nothing Then
                    pFindMatchingParent(voContextElement, oGenElem, nLevels)
                    ' ScriptError always throws a ScriptGenerationException, so the count below is
                    ' written only after a match was found; a match at the grandparent writes "2".
                    If oGenElem Is Nothing Then
                        voScript.ScriptError("Element is not contained by Required container '" & moReqTemplate.Template.Name & "'")
                    End If
                Else
                    voScript.ScriptError("Required Template not loaded in this project")
                End If
                voScript.ScriptWrite(CStr(nLevels))
            Case Else
                voScript.ScriptError("Function '" & vsFunction & "' not recognised")
        End Select
    End Sub

    ''' <summary>
    ''' Climbs one parent at a time until an element's Template is the very same object as the
    ''' required one. rnHowFar counts the steps, so a direct parent gives 1. On no match,
    ''' roElemResult is left untouched, which is why both callers set it to Nothing first, and
    ''' rnHowFar ends as the number of levels to the top.
    ''' </summary>
    Private Sub pFindMatchingParent(ByVal voFromElement As Element, ByRef roElemResult As Element, ByRef rnHowFar As Integer)
        Dim oNextElem As Element
        oNextElem = voFromElement
        rnHowFar = 0
        ' The loop stops at an element with no ParentElements; the starting element itself is
        ' never compared.
        Do While Not oNextElem.ParentElements Is Nothing
            oNextElem = oNextElem.ParentElements.ParentElement()
            rnHowFar += 1
            ' Matches by reference (Is), not by template name.
            If oNextElem.Template Is moReqTemplate.Template Then
                roElemResult = oNextElem
                Exit Do
            End If
        Loop
    End Sub

    Public Overrides Function NativeType() As String
        NativeType = "RTP"
    End Function

    Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        ' Adds the two names Generate understands to whatever the base class already lists.
        FunctionName = MyBase.FunctionName(voContextTemplate)
        FunctionName.Add(New ParserFunction("EXISTS", "Returns 'True' if a container based on the Specified Template is a parent of the current Element"))
        FunctionName.Add(New ParserFunction("ANCESTOR", "Returns the number indicating how far up the ancestor tree the parent is"))
    End Function

    ''' <summary>
    ''' This parser supplies no design, display, edit or design-time objects, so each of these
    ''' returns Nothing.
    ''' </summary>
    Public Overrides Function DesignDataObject() As Object
        DesignDataObject = Nothing
    End Function

    Public Overrides Function DisplayDataObject() As Object
        DisplayDataObject = Nothing
    End Function

    Public Overrides Function DisplayName() As String
        DisplayName = "Required Template Parser"
    End Function

    Public Overrides Function EditDataObject() As Object
        EditDataObject = Nothing
    End Function

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        DesignTimeSettings = Nothing
    End Function

End Class
