' Value object that turns an XML text source into list items. SourceXML follows the XMLTEXTSOURCE
' node reference to a SimpleText value and parses it once. ListOfItems then applies the XPath
' settings from XMLListDesignTimeSettings and caches the resulting items. Both caches last until
' OnRestoreFromPropertyXML clears them, so restored property data is parsed afresh on the next
' request.
Option Compare Text
Imports System.ComponentModel
Imports System.Xml
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
<Description("'XML List' data type Value Object.")> _
Public Class XMLListInfo
    Inherits FENVEVIK.VisualScribe.Extensions.ElmeLia.ListInfo

    Private moXML As XmlDocument
    Private moList As ListBase

    <Description("Creates a new instance for Property instances.")> _
    Public Sub New(<Description("The Element to which this value belongs.")> ByVal voBelongsToElement As VisualScribe.Engine.Element, _
                   <Description("The Node definition to which this value belongs.")> Optional ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition = Nothing)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
    End Sub

    <Description("Returns a node reference that refers to the item that contains the source tables")> _
    Public Overridable Function SourceXMLTextNodeRef() As VisualScribe.Engine.NodeReference

        Return Me.NodeReferences.Item("XMLTEXTSOURCE")
    End Function

    <Description("Returns the source tables")> _
    Public Overridable Function SourceXMLText() As SimpleTextInfo
        Return CType(Me.SourceXMLTextNodeRef.FindNodeRef.ValueObject("SimpleText"), SimpleTextInfo)
    End Function

    Public Function SourceXML() As XmlDocument
        ' The text is parsed once and cached. Blank or whitespace-only text leaves an empty
        ' document with no root, which later yields an empty list rather than an error.
        If Me.moXML Is Nothing Then
            Dim loSourceList As SimpleTextInfo = SourceXMLText()
            Dim loDoc As New XmlDocument()
            Try
                If loSourceList.TextValue.Trim <> "" Then loDoc.LoadXml(loSourceList.TextValue.Trim)
            Catch ex As Exception
                ' Every load failure is reported under this one fixed message.
                Throw New ApplicationException("The source text is not a valid XML document")
            End Try

            Me.moXML = loDoc
        End If

        Return Me.moXML
    End Function

    Public Overrides Function ListOfItems() As ListBase
        If Me.moList Is Nothing Then
            Dim loItems As New DynamicListInfoItems
            Dim loSettings As XMLListDesignTimeSettings
            Dim loItem As XmlNode
            Dim loListItem As ListItem
            Dim loElem As XmlNode

            loSettings = DirectCast(Me.VarDefinition.DesignTimeSettings, XMLListDesignTimeSettings)

            ' Item paths are evaluated from the document node, while value and display paths are
            ' evaluated from each item. With the editor defaults, <ITEMS><ITEM Display="Red"
            ' Value="1"/></ITEMS> gives one ListItem with display "Red" and value "1".
            Dim XMLItemList As XmlNodeList = SourceXML.SelectNodes(loSettings.ItemXPathIdentifier)
            For Each Item As XmlNode In XMLItemList
                Dim sValue As String = ""
                Dim sDisplay As String = ""
                ' SelectSingleNode takes only the first match. A path that matches nothing leaves
                ' that text empty rather than skipping the item.
                loElem = Item.SelectSingleNode(loSettings.ValueXPathIdentifier)
                If loElem IsNot Nothing Then sValue = loElem.InnerText
                loItem = Item.SelectSingleNode(loSettings.DisplayXPathIdentifier)
                If loItem IsNot Nothing Then sDisplay = loItem.InnerText
                loListItem = New ListItem(sDisplay, sValue)
                loItems.Add(loListItem)
            Next

            Me.moList = loItems
        End If

        Return Me.moList
    End Function

    Protected Overrides Sub OnRestoreFromPropertyXML()
        Me.moXML = Nothing
        Me.moList = Nothing
    End Sub

    Protected Overrides Sub OnSave()

    End Sub
End Class
