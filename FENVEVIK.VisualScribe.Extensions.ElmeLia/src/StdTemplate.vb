' Implements a standard template type whose inputs and outputs are described by the template's own
' configuration. The display, input-editor and output-calculation component names are resolved
' once by instantiating their controls, then cached in fields. Input and output data types come
' from the TYPE sub-item of each configuration entry. An output can be wired straight to an input
' through its IOLINK setting, and OutputNodeVariable then returns that input's connected node
' variable. OutputValue computes a value by combining the listed data items left to right with the
' output type's parser, then casting the result to that type.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility


Public Class stdTemplate
    Inherits LicencedTemplateTypeBaseClass

    ''' <summary>
    ''' Empty means not yet resolved; each name is filled on its first request and reused
    ''' afterwards.
    ''' </summary>
    Private msDisplayProgID As String = ""
    Private msInpEditorProgID As String = ""
    Private msOutputCalcProgID As String = ""

    Public Overrides Function DisplayName() As String
        Return "Standard Template"
    End Function

#Region "Display and inputs editor types"

    Public Overrides Function DisplayTypeName() As String
        If msDisplayProgID = "" Then
            ' The component name is obtained by creating a control instance, and the cache avoids
            ' doing this on every call.
            msDisplayProgID = TemplateTypeBaseClass.sGetComponentName(New ucStdTemplate)
        End If
        Return msDisplayProgID
    End Function

    Public Overrides Function InputTypeEditorTypeName() As String
        If msInpEditorProgID = "" Then
            msInpEditorProgID = TemplateTypeBaseClass.sGetComponentName(New sStdTempInpEdit)
        End If
        Return msInpEditorProgID
    End Function

    Public Overrides Function InputTypeFromElement(ByVal vsInputKey As String, ByVal voElement As Engine.Element) As String
        ' Reads the TYPE value of the input's configuration entry; the template-based overload
        ' below does the same starting from a template.
        Return voElement.Template.InputConfiguration(vsInputKey).SubItem("TYPE").Value()
    End Function

    Public Overrides Function InputTypeFromTemplate(ByVal vsInputKey As String, ByVal voTemplate As Engine.ScriptTemplate) As String
        Return voTemplate.InputConfiguration(vsInputKey).SubItem("TYPE").Value()
    End Function

#End Region

#Region "Handle Output variable and linked inputs"

    Public Overrides Function OutputNodeVariable(ByVal voElement As Element, _
                                                 ByVal vsOutputKey As String) _
                                                         As NodeVariable
        Dim oLinkToVarDef As VarDefinition
        Dim oNode As Node
        Dim sInputEqualsOutput As String
        ' EqualsInput names the input key whose connected node this output mirrors; when it is
        ' empty the function returns Nothing.
        sInputEqualsOutput = voElement.Template.OutputConfiguration(vsOutputKey) _
                                            .SubItem("IOLINK").Value("EqualsInput")
        If sInputEqualsOutput <> "" Then
            oLinkToVarDef = voElement.Template.VarDefinitions(enumKeyBy.Key).Item(sInputEqualsOutput)
            ' Raises when the linked input key is not defined, and below when that input has
            ' no connected node.
            If oLinkToVarDef Is Nothing Then _
              Err.Raise(vbObjectError, Description:="Output node is linked to an unknown input")

            oNode = voElement.InputNode(oLinkToVarDef.Name)
            If oNode Is Nothing Then _
              Err.Raise(vbObjectError, Description:="Input node '" & _
                                                          oLinkToVarDef.Name & _
                                                          "' is not connected")

            ' The output shares the node variable of the node connected to the linked input.
            OutputNodeVariable = oNode.NodeVariable()
        End If
    End Function

    Public Overrides Function OutputNodeIsVisibleExternally(ByVal voTemplate As Engine.ScriptTemplate, _
                                                            ByVal vsOutputKey As String) As Boolean
        ' An output counts as visible outside unless its VISIBILITY HiddenExt value reads as
        ' non-zero. For example, "1" hides it and "" shows it. An unknown output key falls through
        ' and returns False.
        Dim omyOutDef As VarDefinition = voTemplate.Outputs.ItemFromKey(vsOutputKey)
        If omyOutDef IsNot Nothing Then
            Return Val( _
                voTemplate.OutputConfiguration(omyOutDef.Name).SubItem("VISIBILITY").Value("HiddenExt") _
                ) = 0
        End If
    End Function

    Public Overrides Function OutputTypeFromElement(ByVal vsOutputKey As String, ByVal voElement As Engine.Element) As String
        Return voElement.Template.OutputConfiguration(vsOutputKey).SubItem("TYPE").Value()

    End Function

    Public Overrides Function OutputTypeFromTemplate(ByVal vsOutputName As String, ByVal voTemplate As Engine.ScriptTemplate) As String
        Return voTemplate.OutputConfiguration(vsOutputName).SubItem("TYPE").Value()
    End Function

#End Region

#Region "OutputCalcEditor"

    Public Overrides Function OutputCalcEditorTypeName() As String
        If msOutputCalcProgID = "" Then
            msOutputCalcProgID = ParserBaseClass.sGetComponentName(New ucStdTemplateOutputCalc)
        End If
        Return msOutputCalcProgID
    End Function

    Public Overrides Sub OutputValue(ByVal voElement As Element, _
                                     ByVal vsOutputKey As String, _
                                     ByRef roOutputObject As ParserValueObject)
        Dim lCount As Integer
        Dim moPropCnfg As CustomProperty
        Dim mnXMLNod As Engine.Node
        moPropCnfg = voElement.Template.OutputConfiguration(vsOutputKey)
        mnXMLNod = voElement.OutputNode(vsOutputKey)

        Dim mparser As ParserBaseClass

        ' The calculation object supplies the item count, the item names and the operator for each
        ' item of this output.
        Dim mocalc As New clsStdOutputCalc(moPropCnfg, voElement.Template, vsOutputKey)
        ' The parser for the output's declared data type does the combining and the final cast.
        mparser = voElement.Document.Finder().Item(FindObjectType.fotParser, voElement.Template.OutputDataType(vsOutputKey))

        If mparser Is Nothing Then
            Err.Raise(vbObjectError, Description:="Output '" & vsOutputKey & _
                                                        "' has an an unknown or illegal data type")
        End If

        ' An output with no calculation items cannot be computed, so it is rejected before any
        ' item is resolved.
        If mocalc.nCount = 0 Then
            'Quit with an error!
            Err.Raise(vbObjectError, Description:="Method of calculating output '" & _
                                                        vsOutputKey & "' not specified")
        End If

        Dim objNewValue, objBaseValue As Engine.ParserValueObject
        Dim objBaseType As ParserBaseClass

        Dim objItmNode As Engine.Node
        Dim objValNode As Node
        Dim objItmValue As ParserValueObject
        Dim objItmType As ParserBaseClass
        Dim objItmNameRes As NameResolver

        ' Items are folded left to right. The first item's value starts the running result, and
        ' each later item is combined into it using that item's operator. For items A, B and C the
        ' result is Combine(Combine(A, op2, B), op3, C), so the operator of item 1 is never used.
        For lCount = 1 To mocalc.nCount
            ' Each item name is resolved relative to the element; an unknown name and an
            ' unconnected node both stop the calculation with an error.
            objItmNameRes = voElement.FindNode(mocalc.sItem(lCount), "")
            If objItmNameRes Is Nothing Then
                'Quit with an error!
                Err.Raise(vbObjectError, Description:="Data item '" & mocalc.sItem(lCount) & _
                                                            "' not found.")
            End If
            objItmNode = objItmNameRes.oNode()
            If objItmNode Is Nothing Then
                'Quit with an error!
                Err.Raise(vbObjectError, Description:="Data item '" & mocalc.sItem(lCount) & _
                                                            "' not connected.")
            End If

            ' The item's own parser travels with its value so that Combine knows the types of both
            ' operands.
            objItmType = objItmNameRes.oParser()

            If lCount > 1 Then

                'If this is the second value item combine it with the first
                'using the Combine function of the parser.

                'Get a *object* to the next value to add to the running total

                objItmValue = objItmNode.ValueObject()
                Try
                    mparser.Combine(voElement.Document.Finder(), _
                                    objBaseValue, _
                                    objBaseType, _
                                    mocalc.sOperator(lCount), _
                                    objItmValue, _
                                    objItmType, _
                                    objNewValue, _
                                    mnXMLNod)

                    If objNewValue Is Nothing Then
                        'Value not calculated
                        Err.Raise(vbObjectError, _
                                   Description:="No data returned from calculation")
                    End If
                    ' After combining, the running value has the output parser's type, which
                    ' becomes the base type for the next step.
                    objItmType = mparser
                Catch ex As Exception
                    objNewValue = Nothing
                    LogAndThrow(ex)
                    Dim sMessage As String
                    sMessage = ex.Message
                End Try
            Else
                objNewValue = objItmNode.ValueObject
            End If
            objBaseType = objItmType


            objValNode = objItmNode
            'Set the objBaseValue value to the lower level of data entity
            objBaseValue = objNewValue


            ' A cast is attempted only after the last item, and only when the running type differs
            ' from the output type. For a single item whose parser differs from the output's, this
            ' is the only conversion it gets.
            If lCount = mocalc.nCount AndAlso mparser.NativeType <> objBaseType.NativeType Then
                If Not mparser.CanCastDataFrom(objBaseType) Then
                    Err.Raise(vbObjectError, _
                        Description:="Unable to cast item '" & mocalc.sItem(lCount) & _
                        "' to type '" & mparser.DisplayName & "'")
                Else
                    objNewValue = Nothing
                    ' CastDataFrom receives the output node as context and fills objNewValue with
                    ' the converted value.
                    mparser.CastDataFrom(objBaseValue, objBaseType, objNewValue, mnXMLNod)
                    objBaseType = mparser
                End If
            End If

        Next

        ' The final running value, combined and cast as needed, is returned through the ByRef
        ' parameter.
        roOutputObject = objNewValue

    End Sub

    Private Sub pRaiseError(ByVal vsOutputKey As String, ByVal vsElement As String)
        ' Re-raises the current error with the same number, source and help data, prefixing the
        ' output key and element name to its description.
        Err.Raise(Err.Number, Err.Source, _
            "Error obtaining Output '" & vsOutputKey & _
            "' for Element '" & vsElement & "' - " & Err.Description, Err.HelpFile, Err.HelpContext)
    End Sub

#End Region

#Region "Base Functions"
    ''' <summary>
    ''' Each of these flags returns True for this template type.
    ''' </summary>
    Public Overrides Function UserInputs() As Boolean
        Return True
    End Function
    Public Overrides Function UserOutputs() As Boolean
        Return True
    End Function
    Public Overrides Function UserProperties() As Boolean
        Return True
    End Function
#End Region


End Class
