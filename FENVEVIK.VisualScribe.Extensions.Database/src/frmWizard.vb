' Runs a modal, page-by-page help wizard whose pages are described by XML nodes. Each node's Type
' attribute picks the page control, and pages are kept in a stack and layered in the main panel. A
' page enables Next by raising NextAvailable. Next asks the current page for the following page's
' XML and hides the old page; Prev disposes the current page and reveals the one below. Option
' Compare Text makes the Type match case-insensitive.
Option Compare Text
Option Strict On
Imports System.Windows.Forms
Imports System.Xml

Friend Class frmWizard

   Private mcolPages As Collection
   Private mucCurPage As IHelpPage

   Public Sub New()
      InitializeComponent()
   End Sub

   Public Overloads Sub DisplayForm(ByVal vfrmParent As Form, ByVal voInfoXML As XmlNode, Optional ByVal vbShowCheckBox As Boolean = True)

      ' The page stack is reset on each display, and the first page is shown before the title is
      ' read; an empty Title keeps the form's existing caption.
      mcolPages = New Collection
      pShowPage(voInfoXML)

      Dim sTitle As String
      sTitle = modXML.GetAttribute(voInfoXML, "Title")
      If sTitle <> "" Then Me.Text = sTitle

      Me.ShowDialog(vfrmParent)

   End Sub

   Private Sub pShowPage(ByVal voXML As XmlNode)

      Dim sType As String

      sType = modXML.GetAttribute(voXML, "Type")

      Dim oPage As IHelpPage = Nothing

      ' An unrecognised Type shows nothing and leaves the current page and the stack as they were.
      Select Case sType
         Case "Text"
            oPage = New ucHelpText
         Case "Options"
            oPage = New ucHelpOptions
         Case "HyperlinkText"
            oPage = New ucHelpHyperLinkText
      End Select

      If oPage IsNot Nothing Then
         AddHandler oPage.NextAvailable, AddressOf Page_NextAvailable

         ' Next stays disabled until the new page raises NextAvailable, and Prev is enabled only
         ' when an earlier page exists.
         Me.cmdNext.Enabled = False
         Me.cmdPrev.Enabled = (mcolPages.Count > 0)

         oPage.Init(voXML)

         mcolPages.Add(oPage)

         With CType(oPage, Control)
            .Dock = DockStyle.Fill
            Me.pnlMain.Controls.Add(CType(oPage, Control))
            .BringToFront()
         End With

         mucCurPage = oPage

      End If

   End Sub
   Private Sub Page_NextAvailable(ByVal sender As Object, ByVal e As NextEventArgs)
      Me.cmdNext.Enabled = e.NextAvail
   End Sub

   Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

      Dim oNextPage As XmlNode

      Try

         oNextPage = mucCurPage.GetNextXML

         If oNextPage Is Nothing Then
            Throw New ApplicationException("Unable to find next page")
         End If

         Dim oPrevPage As IHelpPage = mucCurPage

         pShowPage(oNextPage)

         With CType(oPrevPage, Control)
            ' The old page is hidden rather than disposed, so Prev can show it again with its
            ' state; if no page was added, it stays visible.
            If mucCurPage IsNot oPrevPage Then .Visible = False
         End With

      Catch ex As Exception
         modError.ShowError(ex)
      End Try

   End Sub


   Private Sub cmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
      Try
         Me.cmdPrev.Focus()

         ' The current page is removed, unhooked and disposed before the stack is popped. With
         ' three pages, Prev leaves two and keeps Prev enabled, and a second Prev leaves one and
         ' disables it. Next is re-enabled because the revealed page had already been advanced
         ' from.
         Me.pnlMain.Controls.Remove(CType(mucCurPage, Control))
         RemoveHandler mucCurPage.NextAvailable, AddressOf Page_NextAvailable
         CType(mucCurPage, Control).Dispose()
         mcolPages.Remove(mcolPages.Count)
         mucCurPage = CType(mcolPages.Item(mcolPages.Count), IHelpPage)
         With CType(mucCurPage, Control)
            .Visible = True
         End With

         Me.cmdNext.Enabled = True
         Me.cmdPrev.Enabled = (mcolPages.Count > 1)
      Catch ex As Exception
         modError.ShowError(ex)
      End Try

   End Sub

   Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
      Me.Close()
   End Sub


End Class
