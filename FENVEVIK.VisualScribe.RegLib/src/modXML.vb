' Helper routines over XmlNode: get-or-create for child elements and attributes, attribute reads
' that treat absence as empty, and an ancestry test. New nodes are created through the given
' node's OwnerDocument.
Option Strict On
Option Explicit On
Module modXML

    Public Function AddNode(ByVal voFromNode As Xml.XmlNode, ByVal vsNodeName As String) As Xml.XmlNode

        Dim loReturn As Xml.XmlNode
        loReturn = voFromNode.OwnerDocument.CreateElement(vsNodeName)
        ' The new element goes last among the children.
        voFromNode.AppendChild(loReturn)
        Return loReturn

    End Function

    Public Function AddUniqueNode(ByVal voFromNode As Xml.XmlNode, ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As Xml.XmlNode
        Dim loReturn As Xml.XmlNode
        ' Returns the first child whose attribute matches, and only when none matches is a new
        ' element created and given the attribute.
        loReturn = voFromNode.SelectSingleNode(vsNodeName & "[@" & vsAttribKey & "=" & XPathLiteral(vsAttribValue) & "]")
        If loReturn Is Nothing Then
            loReturn = AddNode(voFromNode, vsNodeName)
            modXML.SetAttribute(loReturn, vsAttribKey, vsAttribValue)
        End If
        Return loReturn
    End Function

    Private Function XPathLiteral(ByVal vsValue As String) As String
        ' XPath 1.0 literals cannot escape quotes, so the value is wrapped in whichever quote it
        ' lacks. With both kinds, it is split at each double quote and joined by concat, e.g.
        ' a"b'c becomes concat("a", '"', "b'c").
        If Not vsValue.Contains("""") Then Return """" & vsValue & """"
        If Not vsValue.Contains("'") Then Return "'" & vsValue & "'"
        Return "concat(""" & vsValue.Replace("""", """, '""', """) & """)"
    End Function

    Public Function SetAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As Xml.XmlNode
        Dim loItem As Xml.XmlNode
        ' Get-or-create, and then the value is always overwritten.
        loItem = voNode.Attributes.GetNamedItem(vsAttribName)
        If loItem Is Nothing Then
            loItem = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(loItem)
        End If
        loItem.Value = vsAttribValue
        Return loItem
    End Function

    Public Function GetAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttributeName As String) As String
        Dim loXMLAttr As Xml.XmlNode
        loXMLAttr = voNode.Attributes.GetNamedItem(vsAttributeName)
        ' An absent attribute and an empty one both give an empty string.
        If loXMLAttr Is Nothing Then
            Return ""
        End If
        Return loXMLAttr.Value
    End Function

    Public Function AddAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttribName As String) As Xml.XmlAttribute
        Dim loItem As Xml.XmlNode
        Dim loReturn As Xml.XmlAttribute
        loItem = voNode.Attributes.GetNamedItem(vsAttribName)
        ' Unlike SetAttribute, this leaves the value alone, so a newly created attribute is empty.
        If loItem Is Nothing Then
            loReturn = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(loReturn)
        Else
            loReturn = CType(loItem, Xml.XmlAttribute)
        End If
        Return loReturn
    End Function

    Public Function AddSingleNode(ByVal voNode As Xml.XmlNode, ByVal vsNodeName As String) As Xml.XmlNode
        Dim loReturn As Xml.XmlNode
        ' vsNodeName serves both as an XPath query and as the name for a new element.
        loReturn = voNode.SelectSingleNode(vsNodeName)
        If loReturn Is Nothing Then
            loReturn = AddNode(voNode, vsNodeName)
        End If
        Return loReturn
    End Function

    Public Function IsParentOf(ByVal voParent As Xml.XmlNode, ByVal voChild As Xml.XmlNode) As Boolean

        Dim loItem As Xml.XmlNode

        If (voParent Is Nothing) Or (voChild Is Nothing) Then
            Exit Function
        End If

        If voParent.OwnerDocument IsNot voChild.OwnerDocument Then
            Exit Function
        End If

        loItem = voChild
        ' The walk starts at the child itself, so a node counts as its own parent. The result
        ' stays False when either node is Nothing or the documents differ.
        Do While Not loItem Is Nothing
            If voParent Is loItem Then
                IsParentOf = True
                Exit Do
            End If
            loItem = loItem.ParentNode
        Loop

    End Function

End Module
