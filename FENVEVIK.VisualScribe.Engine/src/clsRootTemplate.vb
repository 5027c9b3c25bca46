' Template type for the document root: a container whose sub-elements are kept under the element's
' SUBELEMENTS property node, with user properties allowed but no user inputs or outputs.
Option Strict Off
Option Explicit On

Friend Class clsRootTemplate
    Inherits TemplateTypeBaseClass

    Public Overrides Function DisplayName() As String
        DisplayName = "Document Template"
    End Function

    Public Overrides Function IsContainer() As Boolean
        IsContainer = True
    End Function

    Private Function poGetSubXML(ByVal voElement As Element) As System.Xml.XmlNode
        'Get the Subelements
        Dim oKeyNode As System.Xml.XmlNode
        oKeyNode = voElement.Properties.SubItem("SUBELEMENTS").XMLNode
        Dim sKey As String
        sKey = GetAttribute(oKeyNode, "Key")
        ' A new GUID is created and stored on the node only when the Key attribute is empty, so
        ' later calls return the same key.
        If sKey = "" Then
            sKey = System.Guid.NewGuid.ToString
            SetAttribute(oKeyNode, "Key", sKey)
        End If
        poGetSubXML = oKeyNode
    End Function

    Public Overrides Function SubElementsList(ByVal voElement As Element) As Collection
        Dim colKeyNode As System.Xml.XmlNode
        colKeyNode = poGetSubXML(voElement)
        SubElementsList = New Collection
        ' A single list, titled Document Elements, keyed by that node's Key attribute.
        Dim subItem1 As New SubElementsItem(GetAttribute(colKeyNode, "Key"), "Document Elements", True, colKeyNode)
        SubElementsList.Add(subItem1)
    End Function

    Public Overrides Function UserInputs() As Boolean
        UserInputs = False
    End Function

    Public Overrides Function UserOutputs() As Boolean
        UserOutputs = False
    End Function

    Public Overrides Function UserProperties() As Boolean
        UserProperties = True
    End Function

    ''' <summary>
    ''' Writes nothing, so roOutputObject is left as passed.
    ''' </summary>
    Public Overrides Sub OutputValue(ByVal voElement As Element,
         ByVal vsOutputKey As String,
         ByRef roOutputObject As ParserValueObject)


    End Sub
End Class
