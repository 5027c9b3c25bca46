' A ScriptOutput variant that collects written text in a StringBuilder instead of building XML as
' it goes. Nested outputs share their parent's builder and writer, so every level appends to one
' buffer, and indenting and unindenting do nothing. XML is rebuilt from the buffer only on demand:
' each write discards the cached node, and oResultXML regenerates a SCRIPT node with T and CR
' children. Warnings and errors are still handled by the base class.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml.XPath
Imports System.Xml.Xsl

Public Class ScriptOutputDirect
    Inherits ScriptOutput
    ''' <summary>
    ''' Cached XML form of the buffer; Nothing means it is stale and must be rebuilt.
    ''' </summary>
    Private moCalcNode As XmlNode

    Private moText As StringWriter
    Private moBuilder As StringBuilder

    Friend Sub New(ByVal voDoc As Document, Optional ByVal voOutputRootXML As XmlNode = Nothing, _
                                Optional ByVal voParentOutput As ScriptOutputDirect = Nothing, Optional ByVal voOutputStartXML As XmlNode = Nothing)

        MyBase.New(voDoc, voOutputRootXML, voParentOutput, voOutputStartXML)
        ' Starts as the insertion node, so asking for XML before anything is written returns that
        ' node unchanged.
        moCalcNode = moOutputXML

        If Not voParentOutput Is Nothing Then
            moBuilder = voParentOutput.foBuilder()
            moText = voParentOutput.foWriter()
        Else
            moBuilder = New StringBuilder()
            moText = New StringWriter(moBuilder)
        End If
    End Sub

    ''' <summary>
    ''' Because the builder is shared, a nested output returns the whole shared buffer, not only its
    ''' own writes.
    ''' </summary>
    Protected Overrides Function sResultText() As String
        'return strings that have been captured correctly.
        Return moBuilder.ToString()
    End Function

    Friend Function foBuilder() As StringBuilder
        foBuilder = moBuilder
    End Function

    Friend Function foWriter() As StringWriter
        foWriter = moText
    End Function

    Protected Overrides Function oResultXML() As XmlNode
        If moCalcNode Is Nothing Then

            moCalcNode = AddSingleNode(moOutputXML, "SCRIPT")

            Me.moOutputXML.RemoveChild(moCalcNode)
            moCalcNode = AddSingleNode(moOutputXML, "SCRIPT")


            ' Same splitting as the base class's pAddTextToNode: one T node per line, a CR between
            ' lines and after a trailing line feed, with mlCurX kept in step; "x" & vbLf & "y"
            ' gives T(x), CR, T(y) and mlCurX 1.
            Dim oReader As StringReader
            oReader = New StringReader(sResultText())
            Dim bAddAtEnd As Boolean = sResultText().EndsWith(Chr(10))
            Dim bFirst As Boolean = True
            Dim sLine As String
            Dim oNowt As XmlNode

            Do
                sLine = oReader.ReadLine()
                If sLine Is Nothing Then Exit Do
                If bFirst Then
                    bFirst = False
                Else
                    oNowt = AddNode(moCalcNode, "CR")
                    mlCurX = 0
                End If
                oNowt = AddNode(moCalcNode, "T")
                oNowt.InnerText = sLine
                mlCurX += sLine.Length
            Loop
            If bAddAtEnd Then
                oNowt = AddNode(moCalcNode, "CR")
                mlCurX = 0
            End If
        End If
        Return moCalcNode
    End Function

    ''' <summary>
    ''' With indenting a no-op, Warning and ScriptError add no SCRIPT level, and since
    ''' pAddTextToNode is never reached here, their output placeholders mark the node set as last
    ''' added in the constructor.
    ''' </summary>
    Protected Overrides Sub pIndentScript()
    End Sub

    Protected Overrides Sub pUnIndentScript()
    End Sub

    Public Overrides Sub ScriptWrite(<Description("The text to write to the Output Script.")> ByVal vsScript As String)
        ' Writes go to the shared buffer, and clearing the cache forces the next XML request to
        ' rebuild.
        moText.Write(vsScript)
        moCalcNode = Nothing
    End Sub


    ''' <summary>
    ''' Rebuilds the XML when stale before raising the event, so listeners see the current content.
    ''' </summary>
    Protected Overrides Sub OnUpdateOutputXML()
        oResultXML()
        MyBase.OnUpdateOutputXML()
    End Sub


End Class
