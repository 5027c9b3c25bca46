Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility

Friend Module modXML

#Region "XML Helper functions"
	Public Function AddNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String) As XmlNode
		Dim voNode As XmlNode
		voNode = voFromNode.OwnerDocument.CreateElement(vsNodeName)
		voFromNode.AppendChild(voNode)
		AddNode = voNode
	End Function

	Public Function AddUniqueNode(ByVal voFromNode As XmlNode, ByVal vsNodeName As String, ByVal vsAttribKey As String, ByVal vsAttribValue As String) As XmlNode
		Dim voNode As XmlNode

		voNode = voFromNode.SelectSingleNode(vsNodeName & "[@" & vsAttribKey & "=" & XPathLiteral(vsAttribValue) & "]")
		If voNode Is Nothing Then
			voNode = AddNode(voFromNode, vsNodeName)
			SetAttribute(voNode, vsAttribKey, vsAttribValue)
		End If

		Return voNode
	End Function

	Public Function XPathLiteral(ByVal vsValue As String) As String
		If Not vsValue.Contains("""") Then Return """" & vsValue & """"
		If Not vsValue.Contains("'") Then Return "'" & vsValue & "'"
		Return "concat(""" & vsValue.Replace("""", """,'""',""") & """)"
	End Function

	Public Function SetAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String, ByVal vsAttribValue As String) As XmlNode
		Dim voxAttrib As XmlNode
		voxAttrib = voNode.Attributes.GetNamedItem(vsAttribName)
		If voxAttrib Is Nothing Then
			voxAttrib = voNode.OwnerDocument.CreateAttribute(vsAttribName)
			voNode.Attributes.SetNamedItem(voxAttrib)
		End If
		voxAttrib.Value = vsAttribValue
		Return voxAttrib
	End Function

	Public Function GetAttribute(ByVal voNode As XmlNode, ByVal vsAttributeName As String) As String
		Dim voxAttrib As XmlNode
		voxAttrib = voNode.Attributes.GetNamedItem(vsAttributeName)
		If voxAttrib Is Nothing Then
			GetAttribute = ""
		Else
			GetAttribute = voxAttrib.Value
		End If
	End Function

	Public Function AddAttribute(ByVal voNode As XmlNode, ByVal vsAttribName As String) As XmlAttribute
		Dim voxAttrib As XmlNode
		voxAttrib = voNode.Attributes.GetNamedItem(vsAttribName)
		If voxAttrib Is Nothing Then
			voxAttrib = voNode.OwnerDocument.CreateAttribute(vsAttribName)
			voNode.Attributes.SetNamedItem(voxAttrib)
		End If
		Return CType(voxAttrib, XmlAttribute)
	End Function

	Public Function AddSingleNode(ByVal voNode As XmlNode, ByVal vsNodeName As String) As XmlNode
		Dim voSingle As XmlNode
		voSingle = voNode.SelectSingleNode(vsNodeName)
		If voSingle Is Nothing Then
			voSingle = AddNode(voNode, vsNodeName)
		End If
		Return voSingle
	End Function

	Public Function IsParentOf(ByVal voParent As XmlNode, ByVal voChild As XmlNode) As Boolean
		Dim vbIsParent As Boolean = False
		If Not (voParent Is Nothing Or voChild Is Nothing) AndAlso (voParent.OwnerDocument Is voChild.OwnerDocument) Then
			Dim v As XmlNode = voChild
			Do While Not v Is Nothing
				If v Is voParent Then
					vbIsParent = True
					Exit Do
				End If
				v = v.ParentNode
			Loop

		End If

		Return vbIsParent
	End Function
#End Region


End Module
