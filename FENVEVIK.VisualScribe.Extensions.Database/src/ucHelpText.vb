''' <summary>
''' Shows one help page: Init joins the text of every child P element into the label, separated by a
''' blank line, and stores any child HELPPAGE node for GetNextXML to return. NextAvailable fires
''' during Init, so handlers must be attached beforehand.
''' </summary>
Public Class ucHelpText
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Extensions.Database.IHelpPage

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub
    Private moNext As System.Xml.XmlNode

    Public Function GetNextXML() As System.Xml.XmlNode Implements IHelpPage.GetNextXML
        Return moNext
    End Function

    Public Sub Init(ByVal voInfoXML As System.Xml.XmlNode) Implements IHelpPage.Init
        Dim oPara As System.Xml.XmlNode
        Dim oParas As System.Xml.XmlNodeList
        Dim sText As String

        oParas = voInfoXML.SelectNodes("P")
        sText = ""
        For Each oPara In oParas
            ' The first paragraph gets no separator, so paragraphs A and B become A, CRLF, CRLF,
            ' B.
            sText += IIf(sText = "", "", vbCrLf + vbCrLf) & oPara.InnerText
        Next
        lblText.Text = sText
        moNext = voInfoXML.SelectSingleNode("HELPPAGE")
        If Not moNext Is Nothing Then
            RaiseEvent NextAvailable(Me, New NextEventArgs(True))
        End If
    End Sub

    Public Event NextAvailable(ByVal Sender As Object, ByVal e As FENVEVIK.VisualScribe.Extensions.Database.NextEventArgs) Implements IHelpPage.NextAvailable
End Class
