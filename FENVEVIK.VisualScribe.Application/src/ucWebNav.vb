''' <summary>
''' Provides back/forward buttons for an attached WebBrowser and an options drop-down whose menu
''' subscribers can replace before it opens. Button enabled states are refreshed whenever a browser
''' is assigned, after each button click and on every Navigated event of that browser. The control
''' takes its parent's background color when reparented, and each color change repaints the panel as
''' a gradient.
''' </summary>
Public Class ucWebNav

#Region " Variables & Properties "

  Private WithEvents moParent As Control
  Private WithEvents moBrowser As WebBrowser

  Public Property Browser() As WebBrowser
    Get
      Return moBrowser
    End Get
    Set(ByVal value As WebBrowser)
      moBrowser = value
      ' Refresh immediately so the buttons match the new browser's history, or disable both when
      ' it is set to Nothing.
      pEnableNavButtons()
    End Set
  End Property

#End Region

  Private Sub pShowColor()
    pnlWebNav.ColorCurveToBackground(0.01F)
  End Sub

  Private Sub ucWebNav_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
    On Error Resume Next

    pShowColor()
  End Sub

  Private Sub ucWebNav_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
    On Error Resume Next

    ' Copying the parent's color raises BackColorChanged, which in turn repaints the panel
    ' gradient.
    moParent = Parent
    If moParent Is Nothing = False Then
      BackColor = moParent.BackColor
    End If
  End Sub

  Private Sub tsPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsPrev.Click
    If moBrowser Is Nothing = False Then
      moBrowser.GoBack()
      ' Navigation completes asynchronously, so the Navigated handler refreshes the buttons again
      ' once the page arrives.
      pEnableNavButtons()
    End If
  End Sub

  Private Sub pEnableNavButtons()
    ' AndAlso short-circuits, so CanGoForward and CanGoBack are never read on a Nothing browser.
    tsNext.Enabled = moBrowser Is Nothing = False AndAlso moBrowser.CanGoForward
    tsPrev.Enabled = moBrowser Is Nothing = False AndAlso moBrowser.CanGoBack
  End Sub

  Private Sub tsNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsNext.Click
    If moBrowser Is Nothing = False Then
      moBrowser.GoForward()
      pEnableNavButtons()
    End If
  End Sub

  Private Sub moBrowser_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles moBrowser.Navigated
    On Error Resume Next

    pEnableNavButtons()
  End Sub

#Region " ToolStrip Menu: "

  Public Class ContextMenuStripEventArgs

    Inherits EventArgs

    Dim moCms As ContextMenuStrip

    Public Sub New(ByVal cms As ContextMenuStrip)
      moCms = cms
    End Sub

    Public Property ContextMenu() As ContextMenuStrip
      Get
        Return moCms
      End Get
      Set(ByVal value As ContextMenuStrip)
        moCms = value
      End Set
    End Property

  End Class

  Public Event OptionsOpening(ByVal sender As Object, ByVal e As ContextMenuStripEventArgs)

  Private Sub tsOptions_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsOptions.DropDownOpening
    ' Subscribers get the current drop-down and may swap it through Args.ContextMenu; whatever it
    ' holds after the event is what opens.
    Dim Args As New ContextMenuStripEventArgs(CType(tsOptions.DropDown, ContextMenuStrip))
    RaiseEvent OptionsOpening(sender, Args)
    tsOptions.DropDown = Args.ContextMenu
  End Sub

#End Region

End Class
