Imports System.Xml
Module modXML

#Region "XML Helper Functions"

    ''' -----------------------------------------------------------------------------
    ''' <summary>Helper function for adding a new node to the end of the list of children
    ''' of a supplied node.</summary>
    ''' <param name="voFromNode">Node to which we are appending the new node.</param>
    ''' <param name="vsNodeName">Name of the new node to add.</param>
    ''' <returns>The XmlNode that was appended to the supplied node.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function AddNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String) As XmlNode

        Dim oNode As XmlNode

        ' OwnerDocument is Nothing when voFromNode is an XmlDocument, so pass its root element
        ' instead.
        oNode = voFromNode.OwnerDocument.CreateElement(vsNodeName)

        'Append the node to the end of the list of the current node's children.
        voFromNode.AppendChild(oNode)

        Return oNode

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>Gets the named child node if it exists.  If not, creates a new node.</summary>
    ''' <param name="voFromNode">The XmlNode to which we are going to append a new Unique Node.</param>
    ''' <param name="vsNodeName">Name of the new XmlNode.</param>
    ''' <param name="vsAttribKey">Name of the attribute which will describe the value
    ''' passed in by vsAttribValue.</param>
    ''' <param name="vsAttribValue">The value of the attribute vsAttribKey that
    ''' make the child uniquely identified apart from other children of voFromNode.</param>
    ''' <returns>XmlNode.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function AddUniqueNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As XmlNode

        Dim oNewNode As XmlNode

        ' Only direct children are matched, and the first match is returned. For name item, key id
        ' and value a"b the query is item[@id='a"b'].
        oNewNode = voFromNode.SelectSingleNode(vsNodeName & "[@" & vsAttribKey & "=" & XPathLiteral(vsAttribValue) & "]")
        If oNewNode Is Nothing Then
            oNewNode = AddNode(voFromNode, vsNodeName)
            SetAttribute(oNewNode, vsAttribKey, vsAttribValue)
        End If

        Return oNewNode

    End Function

    'Builds an XPath string literal that matches the given value exactly.
    Private Function XPathLiteral(ByVal vsValue As String) As String
        ' XPath 1.0 literals have no escape character, so the quote style is picked from the
        ' value. For a"b'c this returns concat("a",'"',"b'c").
        If Not vsValue.Contains("""") Then Return """" & vsValue & """"
        If Not vsValue.Contains("'") Then Return "'" & vsValue & "'"
        Return "concat(""" & vsValue.Replace("""", """,'""',""") & """)"
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>Sets the value of the named attribute/property on the given XML node.
    ''' Will create a new attribute if it doesn't exist.</summary>
    ''' <param name="voNode">The XmlNode whose attribute we will set the value of.</param>
    ''' <param name="vsAttribName">Name of the property whose value we are going to set.</param>
    ''' <param name="vsAttribValue">The value we are setting for the named custom property.</param>
    ''' <returns>The attribute node that holds the value.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function SetAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As XmlNode

        Dim oAttribute As XmlNode

        ' Attributes is Nothing for nodes that are not elements, so voNode must be an element.
        oAttribute = voNode.Attributes.GetNamedItem(vsAttribName)
        If oAttribute Is Nothing Then
            oAttribute = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(oAttribute)
        End If

        ' An existing attribute is overwritten in place and keeps its position.
        oAttribute.Value = vsAttribValue

        Return oAttribute

    End Function

    Public Function GetAttribute(ByVal voNode As XmlNode, ByVal vsAttributeName As String) As String

        Dim oAttribute As XmlNode

        oAttribute = voNode.Attributes.GetNamedItem(vsAttributeName)
        If oAttribute Is Nothing Then
            ' A missing attribute and an empty one both return "", so callers cannot tell them
            ' apart.
            Return ""
        Else
            Return oAttribute.Value
        End If

    End Function

    ''' <summary>
    ''' Returns the existing attribute unchanged, or a new one with an empty value.
    ''' </summary>
    Public Function AddAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String) As XmlAttribute

        Dim oAttribute As XmlNode

        oAttribute = voNode.Attributes.GetNamedItem(vsAttribName)

        If oAttribute Is Nothing Then
            oAttribute = voNode.OwnerDocument.CreateAttribute(vsAttribName)

            voNode.Attributes.SetNamedItem(oAttribute)
        End If

        Return oAttribute

    End Function

    Public Function AddSingleNode(ByVal voNode As XmlNode, ByVal vsNodeName As String) As XmlNode

        Dim oNewNode As XmlNode

        ' vsNodeName is used as an XPath expression, and the first match wins. A child is created
        ' only when nothing matches.
        oNewNode = voNode.SelectSingleNode(vsNodeName)
        If oNewNode Is Nothing Then
            oNewNode = AddNode(voNode, vsNodeName)
        End If

        Return oNewNode

    End Function

    ''' <summary>
    ''' Returns True when voParent is voChild itself or one of its ancestors. Nothing arguments or
    ''' nodes from different documents give False.
    ''' </summary>
    Public Function IsParentOf(ByVal voParent As XmlNode, ByVal voChild As XmlNode) As Boolean

        Dim oParent As XmlNode
        Dim bIsParent As Boolean

        bIsParent = False

        If Not (voParent Is Nothing Or voChild Is Nothing) Then
            If voParent.OwnerDocument Is voChild.OwnerDocument Then
                oParent = voChild
                ' An attribute's ParentNode is Nothing, so this walk never finds a parent above an
                ' attribute.
                Do Until oParent Is Nothing
                    If voParent Is oParent Then
                        bIsParent = True
                        Exit Do
                    End If
                    oParent = oParent.ParentNode
                Loop
            End If
        End If

        Return bIsParent

    End Function

#End Region 'XML Helper Functions

End Module
