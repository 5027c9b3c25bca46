' Help page that renders an XML node's P, A, T and ACHM children as one LinkLabel text with
' clickable ranges. It remembers the node's HELPPAGE child as the next page and raises
' NextAvailable when that child exists. Until Init runs, GetNextXML returns Nothing. Clicking a
' link hands its stored target to the shell.
Imports System.Xml
Public Class ucHelpHyperLinkText
  Inherits System.Windows.Forms.UserControl
  Implements IHelpPage

  'The next XML to show
  Private moNext As XmlNode

  Public Event NextAvailable(ByVal sender As System.Object, ByVal e As NextEventArgs) Implements IHelpPage.NextAvailable

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Public Function GetNextXML() As System.Xml.XmlNode Implements IHelpPage.GetNextXML
    Return (moNext)
  End Function

  Public Sub Init(ByVal voInfoXML As XmlNode) Implements IHelpPage.Init
    Dim oChildren As XmlNodeList
    Dim oChild As XmlNode
    Dim sText As String
    Dim oLink As System.Windows.Forms.LinkLabel.Link
    Dim sChm As String
    Dim oHmChLink As System.Windows.Forms.LinkLabel.Link

    ' SelectNodes returns the union in document order, so the pieces appear in the order they are
    ' written in the XML.
    oChildren = voInfoXML.SelectNodes("P | A | T | ACHM")
    sText = ""
    lnkText.Text = ""
    For Each oChild In oChildren
      Select Case oChild.Name
        Case "P"
          ' Each paragraph is followed by a blank line (two line breaks), while A, ACHM and T
          ' pieces run on without separators.
          lnkText.Text = lnkText.Text & oChild.InnerText & vbCrLf & vbCrLf
        Case "A"
          lnkText.Text = lnkText.Text & oChild.InnerText
          ' The link range covers the text just appended: if the text is 30 characters after
          ' appending a 6-character anchor, the link starts at 24 with length 6.
          oLink = lnkText.Links.Add(Len(lnkText.Text) - Len(oChild.InnerText), Len(oChild.InnerText))
          sText = modXML.GetAttribute(oChild, "href")
          If sText.StartsWith("..") Then
            sText = "file://" & IO.Path.GetDirectoryName(Me.GetType.Assembly.Location) & sText.Substring(2)
          End If
          oLink.LinkData = sText
        Case "ACHM"
          lnkText.Text = lnkText.Text & oChild.InnerText
          oHmChLink = lnkText.Links.Add(Len(lnkText.Text) - Len(oChild.InnerText), Len(oChild.InnerText))
          sChm = modXML.GetAttribute(oChild, "chm")
          If sChm.StartsWith("..") Then
            sChm = IO.Path.GetDirectoryName(Me.GetType.Assembly.Location) & sChm.Substring(2)
          End If
          ' Builds a compiled-help URL of the form "mk:@MSITStore:" + file path + "::" + the topic
          ' attribute, with the path resolved against the assembly folder as for A links.
          sChm = "mk:@MSITStore:" & sChm & "::"
          sChm = sChm & modXML.GetAttribute(oChild, "topic")
          oHmChLink.LinkData = sChm
        Case "T"
          lnkText.Text = lnkText.Text & oChild.InnerText
      End Select
    Next

    ' Now set the next XML and signal if there is
    ' a next page.
    moNext = voInfoXML.SelectSingleNode("HELPPAGE")

    ' With no HELPPAGE child, no event is raised and moNext stays Nothing.
    If Not moNext Is Nothing Then
      RaiseEvent NextAvailable(Me, New NextEventArgs(True))
    End If
  End Sub

  Private Sub lnkText_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkText.LinkClicked
    Try
      ' Process.Start opens the stored URL with its shell handler, and any failure is shown as an
      ' error.
      System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    Catch ex As Exception
      modError.ShowError(ex, "")
    End Try
  End Sub
End Class
