' Implements the ME token. Generate writes facts about the context element into the output script,
' chosen by the function name that follows ME, and FunctionName lists the names offered for a
' template. The name, template details, container state and generating state are each written as a
' single value. SUBSCRIPT instead generates each sub-element of the context element into the same
' output.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Internal Parser used to implement the ME reserved token
''' </summary>
''' <remarks></remarks>
<Description("Internal Parser used to implement the ME reserved token")> _
Public Class clsParserMe
    Inherits ParserBaseClass

    Public Overrides Function DisplayName() As String
        DisplayName = "Current Element"
    End Function

    Public Overrides Function NativeType() As String
        NativeType = "__ME"
    End Function

    Public Overrides Sub Generate(ByVal voContextElement As Element, _
        ByVal voContextVarDef As VarDefinition, _
        ByVal vsFunction As String, ByVal vcolScripts As Collection, _
        ByVal voScript As ScriptOutput)

        ' Names are matched exactly as FunctionName lists them; the parameter scripts are ignored
        ' by every case except SUBSCRIPT.
        Select Case vsFunction

            Case "NAME" 'voContextElement.Name
                voScript.ScriptWrite(voContextElement.Name)

            Case "TEMPLATE.NAME" 'voContextElement.Template().Name
                voScript.ScriptWrite(voContextElement.Template().Name)

            Case "TEMPLATE.DESCRIPTION" 'voContextElement.Template.Description
                voScript.ScriptWrite(voContextElement.Template.Description)

            Case "TEMPLATE.TYPE" 'voContextElement.Template.TemplateType
                voScript.ScriptWrite(voContextElement.Template.TemplateType)

            Case "CONTAINSELEMENTS"  'voContextElement contains sub elements (voContextElement.SubElements <> nothing,  voContextElement.SubElements.count > 0) and TemplateType mdl.fTemplate().IsContainer()
                ' Writes True only when the template type is a container and the unnamed
                ' sub-element list exists and is not empty; a container with zero sub-elements
                ' writes False.
                If (voContextElement.Template.fTemplate.IsContainer() AndAlso voContextElement.SubElements("") IsNot Nothing AndAlso voContextElement.SubElements("").Count > 0) Then voScript.ScriptWrite(True) Else voScript.ScriptWrite(False)

            Case "ISGENERATING"  'voContextElement.Document.IsGenerating
                voScript.ScriptWrite(voContextElement.Document.IsGenerating)

            Case "SUBSCRIPT"
                ' SUBSCRIPT takes no parameters, so passing any script is an error.
                If vcolScripts.Count > 0 Then
                    Err.Raise(vbObjectError, , "Unexpected Parameters for .SUBSCRIPT")
                End If
                Dim osubElements As Elements
                Dim oElement As Element
                Dim nIdx As Int16
                osubElements = voContextElement.SubElements("")
                ' IsContainer is not checked here; the call fails only when no sub-element list
                ' exists.
                If osubElements Is Nothing Then Err.Raise(vbObjectError, , "No Sub Elements exist for this Element")
                ' Elements is indexed from 1, and each sub-element writes into voScript with the
                ' context element's current input script, so the output follows list order.
                For nIdx = 1 To osubElements.Count
                    oElement = osubElements.Item(nIdx)
                    oElement.fGenerateScriptWithOutput(voContextElement.fnCurrentInputScript, voScript)
                Next

            Case Else
                ' Unsupported names are reported through the output script rather than raised as
                ' errors.
                voScript.ScriptError("Function '" & vsFunction & "' not supported")

        End Select
    End Sub

    Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        Dim col As Collection
        Dim bAddIt As Boolean

        col = MyBase.FunctionName(voContextTemplate)
        col.Add(New ParserFunction("NAME", "The name of the current Element"))
        col.Add(New ParserFunction("TEMPLATE.NAME", "The name of the template of the current Element"))
        col.Add(New ParserFunction("TEMPLATE.DESCRIPTION", "The description of the template of the current Element"))
        col.Add(New ParserFunction("TEMPLATE.TYPE", "The type of Template of the current Element"))
        col.Add(New ParserFunction("CONTAINSELEMENTS", "'True' if the current Element contains subElements"))
        col.Add(New ParserFunction("ISGENERATING", "'True' if the Output Script is currently being generated"))

        ' SUBSCRIPT is offered by default. It is dropped only when the document finder finds the
        ' template's type and that type is not a container, so it stays listed when there is no
        ' template or the type is not found.
        bAddIt = True
        If Not voContextTemplate Is Nothing Then
            Dim oTT As TemplateTypeBaseClass = voContextTemplate.Templates().Library().Document().Finder().Item(FindObjectType.fotScriptTemplateType, voContextTemplate.TemplateType)
            If Not oTT Is Nothing Then
                If Not oTT.IsContainer Then
                    bAddIt = False
                End If
            End If
        End If

        If bAddIt Then
            col.Add(New ParserFunction("SUBSCRIPT", "Generates all the sub-Elements for the current container element"))
        End If


        FunctionName = col
    End Function

    ''' <summary>
    ''' No value is assigned, so Nothing is returned.
    ''' </summary>
    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As Engine.DesignTimeSettings

    End Function
End Class
