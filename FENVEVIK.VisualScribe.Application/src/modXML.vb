' Find-or-create helpers over the System.Xml DOM. AddNode appends a new child element.
' AddUniqueNode and AddSingleNode first look for a match with XPath relative to the given node and
' call AddNode only when none is found. SetAttribute and AddAttribute create a missing attribute
' on demand, while GetAttribute reads one with "" for absent. IsParentOf tests ancestry by walking
' up ParentNode links.
Imports System.Xml

Friend Module modXML


    Friend Function AddNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String) As XmlNode

        Dim voNew As XmlNode

        ' voFromNode must be a node inside a document; an XmlDocument itself has no OwnerDocument.
        voNew = voFromNode.OwnerDocument.CreateElement(vsNodeName)
        voFromNode.AppendChild(voNew)

        Return voNew

    End Function
    Friend Function AddUniqueNode(ByVal voFromNode As XmlNode, _
            ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As XmlNode

        Dim voNode As XmlNode

        ' Example: "lib", "id", "a" selects lib[@id="a"] among the direct children only.
        voNode = voFromNode.SelectSingleNode( _
                vsNodeName & "[@" & vsAttribKey & "=" & XPathLiteral(vsAttribValue) & "]")

        If voNode Is Nothing Then

            voNode = AddNode(voFromNode, vsNodeName)
            SetAttribute(voNode, vsAttribKey, vsAttribValue)

        End If

        Return voNode

    End Function

    ' Quotes a value as an XPath string literal.
    Private Function XPathLiteral(ByVal vsValue As String) As String

        ' Example: He said "hi" it's contains both quote kinds and becomes concat("He said ", '"',
        ' "hi", '"', " it's").
        If Not vsValue.Contains("""") Then
            Return """" & vsValue & """"
        ElseIf Not vsValue.Contains("'") Then
            Return "'" & vsValue & "'"
        Else
            Return "concat(""" & vsValue.Replace("""", """, '""', """) & """)"
        End If

    End Function

    ' Returns the added/existing attribute
    Friend Function SetAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As XmlNode

        ' An existing attribute is reused and its value overwritten.
        Dim vnode As XmlNode = voNode.Attributes.GetNamedItem(vsAttribName)

        If vnode Is Nothing Then
            vnode = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(vnode)
        End If

        vnode.Value = vsAttribValue

        Return vnode

    End Function
    ' returns the attribute value
    Friend Function GetAttribute(ByVal voNode As XmlNode, ByVal vsAttributeName As String) As String

        Dim vnode As XmlNode

        vnode = voNode.Attributes.GetNamedItem(vsAttributeName)
        ' A missing attribute and an empty one both give "".
        If vnode Is Nothing Then
            Return ""
        Else
            Return vnode.Value

        End If

    End Function
    Friend Function AddAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String) As XmlAttribute

        ' Unlike SetAttribute, the value is left as is, so a new attribute is empty.
        Dim vnode As XmlNode = voNode.Attributes.GetNamedItem(vsAttribName)

        If vnode Is Nothing Then
            vnode = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(vnode)
        End If

        Return DirectCast(vnode, XmlAttribute)

    End Function

    Friend Function AddSingleNode(ByVal voNode As XmlNode, ByVal vsNodeName As String) As XmlNode

        ' vsNodeName serves as an XPath expression for the lookup and as an element name for
        ' creation, so it must be a plain name when nothing matches.
        Dim vnode As XmlNode = voNode.SelectSingleNode(vsNodeName)

        If vnode Is Nothing Then
            vnode = AddNode(voNode, vsNodeName)

        End If

        Return vnode

    End Function

    ' Checks to see if node is contained in tree heirarchy
    Friend Function IsParentOf(ByVal voParent As XmlNode, ByVal voChild As XmlNode) As Boolean
        Dim vbParentFound As Boolean = False

        ' Nothing on either side or different documents gives False. The walk starts at voChild
        ' itself, so a node counts as its own parent.
        If Not (voParent Is Nothing Or voChild Is Nothing) Then
            If voParent.OwnerDocument Is voChild.OwnerDocument Then
                Do While Not voChild Is Nothing
                    If voParent Is voChild Then
                        vbParentFound = True
                        Exit Do
                    End If
                    voChild = voChild.ParentNode
                Loop
            End If
        End If

        Return vbParentFound

    End Function

End Module
