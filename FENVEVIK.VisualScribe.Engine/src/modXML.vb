' Helpers for building and reading an XmlDocument tree. Each create-if-missing function first
' looks for an existing child or attribute and creates one in the node's OwnerDocument only when
' none matches, so repeated calls do not duplicate. AddUniqueNode and AddSingleNode reuse AddNode,
' and AddUniqueNode also relies on SetAttribute to stamp its key attribute.
Imports System.Xml

Module modXML

    Public Function AddNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String) As XmlNode
        Dim pvNode As XmlNode
        pvNode = voFromNode.OwnerDocument.CreateElement(vsNodeName)
        voFromNode.AppendChild(pvNode)
        AddNode = pvNode
    End Function

    ''' <summary>
    ''' vsNodeName is used as an XPath expression relative to voFromNode, so a plain name checks
    ''' direct children. The first child whose vsAttribKey attribute equals vsAttribValue is
    ''' returned; otherwise a new child carrying that attribute is appended.
    ''' </summary>
    Public Function AddUniqueNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As XmlNode
        Dim pvNode As XmlNode
        Dim pvAttr As XmlNode
        pvNode = Nothing
        For Each pvCandidate As XmlNode In voFromNode.SelectNodes(vsNodeName)
            If pvCandidate.Attributes IsNot Nothing Then
                pvAttr = pvCandidate.Attributes.GetNamedItem(vsAttribKey)
                If pvAttr IsNot Nothing AndAlso pvAttr.Value = vsAttribValue Then
                    pvNode = pvCandidate
                    Exit For
                End If
            End If
        Next
        If pvNode Is Nothing Then
            pvNode = AddNode(voFromNode, vsNodeName)
            SetAttribute(pvNode, vsAttribKey, vsAttribValue)
        End If
        AddUniqueNode = pvNode
    End Function

    ''' <summary>
    ''' The attribute is created only when missing, so an existing one keeps its position and just
    ''' gets the new value.
    ''' </summary>
    Public Function SetAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As XmlNode
        Dim pvAttr As XmlNode
        pvAttr = voNode.Attributes.GetNamedItem(vsAttribName)
        If pvAttr Is Nothing Then
            pvAttr = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(pvAttr)
        End If
        pvAttr.Value = vsAttribValue
        SetAttribute = pvAttr
    End Function
    Public Function GetAttribute(ByVal voNode As XmlNode, ByVal vsAttributeName As String) As String
        Dim pvAttr As XmlNode
        pvAttr = voNode.Attributes.GetNamedItem(vsAttributeName)
        ' A missing attribute gives the same empty result as an empty value.
        If pvAttr Is Nothing Then
            GetAttribute = ""
        Else
            GetAttribute = pvAttr.Value
        End If
    End Function
''' <summary>
''' Like SetAttribute, but any existing value is left untouched.
''' </summary>
Public Function AddAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String) As XmlAttribute
        Dim pvAttr As XmlNode
        pvAttr = voNode.Attributes.GetNamedItem(vsAttribName)
        If pvAttr Is Nothing Then
            pvAttr = voNode.OwnerDocument.CreateAttribute(vsAttribName)
            voNode.Attributes.SetNamedItem(pvAttr)
        End If
        AddAttribute = pvAttr
    End Function

    Public Function AddSingleNode(ByVal voNode As XmlNode, ByVal vsNodeName As String) As XmlNode
        Dim pvNode As XmlNode
        pvNode = voNode.SelectSingleNode(vsNodeName)
        If pvNode Is Nothing Then
            pvNode = AddNode(voNode, vsNodeName)
        End If
        AddSingleNode = pvNode
    End Function

    Public Function IsParentOf(ByVal voParent As XmlNode, ByVal voChild As XmlNode) As Boolean
        Dim pbAns As Boolean
        ' Returns True when voParent is voChild itself or any ancestor of it. Nothing on either
        ' side, or nodes from different documents, give False.
        If Not (voParent Is Nothing Or voChild Is Nothing) Then
            If voParent.OwnerDocument Is voChild.OwnerDocument Then
                Dim pvI As XmlNode
                pvI = voChild
                Do Until pvI Is Nothing
                    If voParent Is pvI Then
                        pbAns = True
                        Exit Do
                    End If
                    pvI = pvI.ParentNode
                Loop
            End If
        End If
        IsParentOf = pbAns
    End Function
End Module
