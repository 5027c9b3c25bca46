' Implements a container template type whose inputs and outputs are defined by the elements it
' contains rather than by stored configuration. An input's data type is taken from the node that
' feeds the container, or, if there is none, from a contained element whose input reads from that
' container input. Outputs are delegated: ElementOutputLink maps each container output to a
' sub-element node, whose node variable, data type and value are returned as the container's own.
' The contained elements are tied to the element's SUBELEMENTS property node, which gets a GUID
' key on first use.
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

#Region "Base class utils"

Public Class stdContainer
    Inherits LicencedTemplateTypeBaseClass

    ''' <summary>
    ''' Nothing until first requested; VB compares Nothing as equal to "", so the first call
    ''' resolves the name and caches it.
    ''' </summary>
    Private msDisplayProgID As String

    Public Overrides Function DisplayName() As String
        Return "Standard Container"
    End Function
    Public Overrides Function IsContainer() As Boolean
        IsContainer = True
    End Function


#Region "Display and inputs editor types"

    Public Overrides Function DisplayTypeName() As String
        If msDisplayProgID = "" Then
            msDisplayProgID = ParserBaseClass.sGetComponentName(New ucStdContainer)
        End If
        Return msDisplayProgID
    End Function

    Public Overrides Function InputTypeFromTemplate(ByVal vsInputKey As String, _
                                                    ByVal voTemplate As ScriptTemplate) As String
        '   Container template doesn't have any stored inputs
        '--------------------------------------------------
        Return ""
    End Function

    Public Overrides Function InputTypeFromElement(ByVal vsInputKey As String, ByVal voElement As Element) _
                                    As String
        Dim nI As Integer
        Dim sNdType As String = ""
        Dim oInputNode As Node
        Dim oSubElements As Elements
        Dim oSubElementTemplate As Element
        Dim iInput As Integer

        oSubElements = voElement.SubElements("")
        ' The first choice is the type of the node that feeds this container input from outside,
        ' looked up by the source variable's name and definition type.
        oInputNode = voElement.InputNode(vsInputKey)
        If Not oInputNode Is Nothing Then
            If Not oInputNode.SourceVarDef() Is Nothing Then
                If Not oInputNode.SourceElement() Is Nothing Then
                    sNdType = _
                        oInputNode.SourceElement().Node( _
                            oInputNode.SourceVarDef().Name, _
                            oInputNode.SourceVarDef().DefType) _
                              .DataType
                End If
            End If
        End If
        ' Otherwise the search looks inside for a contained element whose input is sourced from
        ' this container under the same key, and uses that input's data type.
        If sNdType = "" Then
            For nI = 1 To oSubElements.Count
                oSubElementTemplate = oSubElements.Item(nI)
                With oSubElementTemplate.Template.Inputs()
                    For iInput = 1 To .Count
                        oInputNode = oSubElementTemplate.InputNode(.Item(iInput).Name)
                        If oInputNode.SourceElement() Is voElement AndAlso _
                          vsInputKey = oInputNode.SourceVarDef.Name Then
                            InputTypeFromElement = oInputNode.DataType
                            Exit Function
                        End If
                    Next
                End With
            Next
        Else
            InputTypeFromElement = sNdType
            Exit Function
        End If

        ' Neither source was found, so an empty string is returned as the type.
        InputTypeFromElement = ""
    End Function


#End Region

#Region "Handle Output variable and linked inputs"

    Public Overrides Function OutputNodeVariable(ByVal voElement As Element, _
                                                 ByVal vsOutputKey As String) _
                                                     As NodeVariable
        '   If a subelement is linked to an input (currently
        '   twin-linking between containers is an error), the
        '   container's output is linked to whichever subelement
        '   output(s) was linked to the input.  Thus
        '   if the subelement output configuration is changed,
        '   so also the Element.NodeDataChange event and any
        '   dependent children must be raised for the affected
        '    container output.
        '--------------------------------------------------

        Dim oSBTemplate As Node
        Dim oSubElements As Elements

        oSubElements = voElement.SubElements("")
        ' Without sub-elements there is nothing to link to, and the result is Nothing.
        If oSubElements Is Nothing Then Exit Function


        ' Any failure to find or read the linked sub-element node is swallowed, leaving the result
        ' as Nothing.
        Try
            oSBTemplate = oSubElements.ElementOutputLink(vsOutputKey)
            OutputNodeVariable = oSBTemplate.NodeVariable
        Catch ex As Exception
        End Try

    End Function

    Public Overrides Function OutputTypeFromElement(ByVal vsOutputKey As String, _
                                                    ByVal voElement As Element) As String
        Dim oNode As Node
        oNode = voElement.SubElements("").ElementOutputLink(vsOutputKey)
        ' An unlinked output yields Nothing, and errors reading the data type are ignored in the
        ' same way.
        If Not oNode Is Nothing Then
            Try
                OutputTypeFromElement = oNode.DataType
            Catch ex As Exception
            End Try
        End If

    End Function

    Public Overrides Sub OutputValue(ByVal voElement As Element, _
                                     ByVal vsOutputKey As String, _
                                     ByRef roOutputObject As ParserValueObject)
        Dim oNode As Node
        oNode = voElement.SubElements("").ElementOutputLink(vsOutputKey)
        ' The container's output value is the linked sub-element node's value object itself, with
        ' no cast.
        roOutputObject = oNode.ValueObject
    End Sub


    Private Function poGetSubXML(ByVal voElement As Element) As XmlNode
        Dim oSBConfigXML As XmlNode
        Dim sKey As String

        oSBConfigXML = voElement.Properties.SubItem("SUBELEMENTS").XMLNode
        sKey = GetAttribute(oSBConfigXML, "Key")
        ' The key is created once and stored, so later calls return the same GUID for this
        ' element's sub-element data.
        If sKey = "" Then
            'Create a new GUID for this elements subelement data
            sKey = System.Guid.NewGuid().ToString()
            SetAttribute(oSBConfigXML, "Key", sKey)
        End If
        Return oSBConfigXML
    End Function

    Public Overrides Function SubElementsList(ByVal voElement As Element) As Collection
        Dim oSBConfigXML As XmlNode
        Dim moOutColl As Collection

        oSBConfigXML = poGetSubXML(voElement)

        moOutColl = New Collection()
        ' The container exposes a single sub-element group, keyed by the GUID, labelled Contained
        ' Elements and backed by the SUBELEMENTS node.
        moOutColl.Add(New SubElementsItem(GetAttribute(oSBConfigXML, "Key"), "Contained Elements", True, oSBConfigXML))

        Return moOutColl

    End Function
#End Region


    ''' <summary>
    ''' Each of these flags returns True for container templates as well.
    ''' </summary>
    Public Overrides Function UserInputs() As Boolean
        UserInputs = True
    End Function
    Public Overrides Function UserOutputs() As Boolean
        UserOutputs = True
    End Function
    Public Overrides Function UserProperties() As Boolean
        UserProperties = True
    End Function

End Class

#End Region
