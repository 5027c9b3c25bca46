' Help page that asks a question from the TEXT child and builds one radio button for each
' OPTIONS/OPTION, tagging each button with that option's HELPPAGE child. The next page starts as
' the node's own HELPPAGE. Choosing an option replaces it with that option's page and raises
' NextAvailable, saying whether that page exists.
Imports System.Xml
Public Class ucHelpOptions
  Inherits System.Windows.Forms.UserControl
  Implements IHelpPage

  Public Event NextAvailable(ByVal sender As System.Object, ByVal e As NextEventArgs) Implements IHelpPage.NextAvailable

  'The next XML to show
  Private moNext As XmlNode

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Public Function GetNextXML() As System.Xml.XmlNode Implements IHelpPage.GetNextXML
    Return (moNext)
  End Function

  Public Sub Init(ByVal voInfoXML As XmlNode) Implements IHelpPage.Init
    Dim oOptions As XmlNodeList
    Dim oOption As XmlNode
    Dim oTextXML As XmlNode
    Dim sText As String
    Dim oOpt As RadioButton

    oTextXML = voInfoXML.SelectSingleNode("TEXT")
    If Not oTextXML Is Nothing Then
      lblQuestion.Text = oTextXML.InnerText
    End If

    oOptions = voInfoXML.SelectNodes("OPTIONS/OPTION")
    sText = ""
    For Each oOption In oOptions
      oOpt = New RadioButton
      With oOpt
        .Dock = DockStyle.Top
        .Size = New Drawing.Size(400, 20)
        .TabIndex = 0
        .Text = modXML.GetAttribute(oOption, "Text")
        .Tag = oOption.SelectSingleNode("HELPPAGE")
        pnlCheck.Controls.AddRange(New Control() {oOpt})
        ' Docking uses z-order, so bringing each new top-docked button to the front places it
        ' below the earlier ones, keeping the options in XML order.
        .BringToFront()
      End With
      AddHandler oOpt.CheckedChanged, AddressOf Opt_CheckedChanged
    Next


    ' Now set the next XML and signal if there is
    ' a next page.
    moNext = voInfoXML.SelectSingleNode("HELPPAGE")

    If Not moNext Is Nothing Then
      RaiseEvent NextAvailable(Me, New NextEventArgs(True))
    End If
  End Sub

  Private Sub Opt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim oOpt As RadioButton

    oOpt = CType(sender, RadioButton)
    ' CheckedChanged also fires on the button being unchecked, so only the newly checked button
    ' updates the next page.
    If oOpt.Checked Then
      RaiseEvent NextAvailable(Me, New NextEventArgs(oOpt.Tag IsNot Nothing))
      moNext = CType(oOpt.Tag, XmlNode)
    End If
    oOpt = Nothing
  End Sub
End Class
