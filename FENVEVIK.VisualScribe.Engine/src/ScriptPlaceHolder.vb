Option Strict On
Option Explicit On
Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' A position made of a node in a script's XML, the root of that script, and a message.
''' </summary>
<Description("Provides a bookmark or pointer to a position within a Script.")> Public Class ScriptPlaceHolder
    Private moNode As XmlNode     '<Not Persisted>
    '   position represented as a node within the script XML

    Private moInpScript As XmlNode 'This is only the root parse script node!
    '   XML Script the position lies within

    Private mbIsError As Boolean  '<Not Persisted>
    '   is this an error or a warning

    <Description("Gets the Message associated with the placeholder.")> Public ReadOnly Property Message() As String
        Get
            Message = msMessage
        End Get
    End Property
    Private msMessage As String 'the message to be associated with the position

    <Description("Provides the Script as XML in which the placeholder is positioned.")> Public Function Script() As XmlNode
        Script = moInpScript
    End Function

    <Description("Gets the position of the placeholder represented as a node within the XML Script.")> Public Function Node() As XmlNode
        Node = moNode
    End Function

    'vbMarkNode = you set as true when adding an output placeholder, which is not known until after the script node is added as part of the XSLT for the output.
    Friend Sub New(ByVal voPlaceNode As XmlNode, ByVal voInScript As XmlNode, _
                ByVal vsMessage As String, ByVal vbMarkNode As Boolean)

        moInpScript = voInScript
        msMessage = vsMessage
        moNode = voPlaceNode
        ' Output placeholders give the node a fresh GUID in a Tag attribute so that it can be
        ' identified later. Input placeholders leave the input XML unchanged.
        If vbMarkNode Then
            SetAttribute(moNode, "Tag", System.Guid.NewGuid().ToString())
        End If
    End Sub
End Class
