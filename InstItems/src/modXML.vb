Module modXML
    Public Function AddNode(ByVal voFromNode As Xml.XmlNode, _
          ByVal vsNodeName As String) As Xml.XmlNode

        Dim loNew As Xml.XmlNode
        loNew = voFromNode.OwnerDocument.CreateElement(vsNodeName)
        voFromNode.AppendChild(loNew)
        Return loNew

    End Function

    Public Function AddUniqueNode(ByVal voFromNode As Xml.XmlNode, ByVal vsNodeName As String, _
        ByVal vsAttribKey As String, ByVal vsAttribValue As String) As Xml.XmlNode

        Dim loNode As Xml.XmlNode
        loNode = voFromNode.SelectSingleNode(vsNodeName & "[@" & vsAttribKey & "=" & _
            XPathLiteral(vsAttribValue) & "]")
        If loNode Is Nothing Then
            loNode = AddNode(voFromNode, vsNodeName)
            SetAttribute(loNode, vsAttribKey, vsAttribValue)
        End If
        Return loNode

    End Function

    Private Function XPathLiteral(ByVal vsValue As String) As String
        If Not vsValue.Contains("""") Then Return """" & vsValue & """"
        If Not vsValue.Contains("'") Then Return "'" & vsValue & "'"
        Return "concat(""" & vsValue.Replace("""", """,'""',""") & """)"
    End Function

    Public Function SetAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As Xml.XmlNode
        Dim loNode As Xml.XmlNode
        loNode = voNode.Attributes.GetNamedItem(vsAttribName)
        If loNode Is Nothing Then
            loNode = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(loNode)
        End If
        loNode.Value = vsAttribValue
        Return loNode
    End Function
    Public Function GetAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttributeName As String) As String
        Dim loAttrib As Xml.XmlNode
        loAttrib = voNode.Attributes.GetNamedItem(vsAttributeName)
        If loAttrib Is Nothing Then
            Return ""
        End If
        Return loAttrib.Value
    End Function
    Public Function AddAttribute(ByVal voNode As Xml.XmlNode, ByVal vsAttribName As String) As Xml.XmlAttribute
        Dim loNode As Xml.XmlNode
        loNode = voNode.Attributes.GetNamedItem(vsAttribName)
        If loNode Is Nothing Then
            loNode = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(loNode)
        End If
        Return CType(loNode, Xml.XmlAttribute)
    End Function

    Public Function AddSingleNode(ByVal voNode As Xml.XmlNode, ByVal vsNodeName As String) As Xml.XmlNode
        Dim loNode As Xml.XmlNode
        loNode = voNode.SelectSingleNode(vsNodeName)
        If loNode Is Nothing Then
            loNode = AddNode(voNode, vsNodeName)
        End If
        Return loNode
    End Function
    Public Function IsParentOf(ByVal voParent As Xml.XmlNode, ByVal voChild As Xml.XmlNode) As Boolean
        Dim loCurr As Xml.XmlNode
        IsParentOf = False
        If voParent Is Nothing Or voChild Is Nothing Then Exit Function
        If voParent.OwnerDocument Is voChild.OwnerDocument Then
            loCurr = voChild
            Do While Not loCurr Is Nothing
                If voParent Is loCurr Then
                    IsParentOf = True
                    Exit Do
                End If
                loCurr = loCurr.ParentNode
            Loop
        End If
    End Function

End Module
