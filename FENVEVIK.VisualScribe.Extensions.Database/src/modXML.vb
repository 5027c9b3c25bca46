Imports System.Xml

Module modXML

    ''' <summary>
    ''' Appends a new empty element. voFromNode must belong to a document, so an XmlDocument itself,
    ''' whose OwnerDocument is Nothing, cannot be passed.
    ''' </summary>
    Function AddNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String) As XmlNode
        AddNode = voFromNode.OwnerDocument.CreateElement(vsNodeName)
        voFromNode.AppendChild(AddNode)
    End Function

    ''' <summary>
    ''' Finds the child named vsNodeName whose attribute equals the value, creating it with that
    ''' attribute when absent, so repeated calls give one node per value.
    ''' </summary>
    Function AddUniqueNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As XmlNode
        AddUniqueNode = voFromNode.SelectSingleNode(vsNodeName & "[@" & vsAttribKey & "=" & psXPathLiteral(vsAttribValue) & "]")
        If AddUniqueNode Is Nothing Then
            AddUniqueNode = AddNode(voFromNode, vsNodeName)
            SetAttribute(AddUniqueNode, vsAttribKey, vsAttribValue)
        End If
    End Function

    ''' <summary>
    ''' Quotes a value for XPath, in double quotes unless it holds one, else in single quotes. With
    ''' both it builds concat, e.g. a"b'c gives concat("a", '"', "b'c").
    ''' </summary>
    Private Function psXPathLiteral(ByVal vsValue As String) As String
        If vsValue.IndexOf(""""c) < 0 Then Return """" & vsValue & """"
        If vsValue.IndexOf("'"c) < 0 Then Return "'" & vsValue & "'"
        Return "concat(""" & vsValue.Replace("""", """, '""', """) & """)"
    End Function

    ''' <summary>
    ''' Creates the attribute if needed, sets its value and returns the attribute node.
    ''' </summary>
    Function SetAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As XmlNode
        SetAttribute = voNode.Attributes.GetNamedItem(vsAttribName)
        If SetAttribute Is Nothing Then
            SetAttribute = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(SetAttribute)
        End If
        SetAttribute.Value = vsAttribValue
    End Function

    ''' <summary>
    ''' A missing attribute reads as "", the same as an empty one.
    ''' </summary>
    Function GetAttribute(ByVal voNode As XmlNode, ByVal vsAttributeName As String) As String
        Dim loAttrib As XmlNode = voNode.Attributes.GetNamedItem(vsAttributeName)
        If loAttrib Is Nothing Then
            GetAttribute = ""
        Else
            GetAttribute = loAttrib.Value
        End If
    End Function

    ''' <summary>
    ''' Ensures the attribute exists without changing an existing value; a new one is empty.
    ''' </summary>
    Function AddAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String) As XmlAttribute
        Dim loThing As Xml.XmlNode
        loThing = voNode.Attributes.GetNamedItem(vsAttribName)
        If loThing Is Nothing Then
            loThing = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(loThing)
        End If
        AddAttribute = CType(loThing, XmlAttribute)
    End Function

    ''' <summary>
    ''' Returns the first match of the XPath or appends a new element of that name, so vsNodeName
    ''' must also be a plain element name.
    ''' </summary>
    Function AddSingleNode(ByVal voNode As XmlNode, ByVal vsNodeName As String) As XmlNode
        AddSingleNode = voNode.SelectSingleNode(vsNodeName)
        If AddSingleNode Is Nothing Then
            AddSingleNode = AddNode(voNode, vsNodeName)
        End If
    End Function

    ''' <summary>
    ''' True when voParent is voChild or one of its ancestors. Nothing for either node, or nodes
    ''' from different documents, give False.
    ''' </summary>
    Function IsParentOf(ByVal voParent As XmlNode, ByVal voChild As xmlNode) As Boolean
        IsParentOf = False
        If Not (voParent Is Nothing Or voChild Is Nothing) Then
            If voParent.OwnerDocument Is voChild.OwnerDocument Then
                Dim loNode As XmlNode = voChild
                Do While Not loNode Is Nothing
                    If voParent Is loNode Then
                        IsParentOf = True
                        Exit Do
                    End If
                    loNode = loNode.ParentNode
                Loop
            End If
        End If
    End Function
End Module
