Option Explicit On

Imports System.Xml
Imports FENVEVIK.VisualScribe

''' <summary>
''' Stellt ein einzelnes Element auf Entwicklungszeit in einer
''' StaticListVar dar.
''' </summary>
''' <remarks>
''' Dabei wird sofort auf der DOM zugegriffen und nicht
''' über ein Temporarglied gearbeitet.
''' </remarks>
Friend Class StaticListItem

    Private moXML As XmlNode

    Public Sub New(ByVal voXMLItem As XmlNode)
        moXML = voXMLItem
    End Sub

    Public Property Display() As String
        Get
            ' If the attribute is missing, the failed access resumes at the next line, so the
            ' result is an empty string.
            On Error Resume Next
            Return moXML.Attributes.GetNamedItem("Display").Value
            Return ""
        End Get
        Set(ByVal value As String)
            SetAttribute(moXML, "Display", value)
        End Set
    End Property

    Public Property ItemValue() As String
        Get
            On Error Resume Next
            Return moXML.Attributes.GetNamedItem("ItemValue").Value
            Return ""
        End Get
        Set(ByVal value As String)
            SetAttribute(moXML, "ItemValue", value)
        End Set
    End Property

    Public Sub RemoveItem()
        ' Detaches the node from the DOM at once; this object still holds it.
        moXML.ParentNode.RemoveChild(moXML)
    End Sub

    Public Overrides Function ToString() As String
        ' Example: Display "Red" and ItemValue "1" give "Red (1)".
        Dim lsText As String = Display & " (" & ItemValue & ")"
        Return lsText
    End Function

End Class
