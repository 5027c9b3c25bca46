Imports System.Xml

''' <summary>
''' One generated output on a tab of the output viewer: Save, Save As and Save All buttons, the
''' script, and a status line. The buttons are passed on as events with the tab as sender.
''' </summary>
Friend Class ucOutputViewerTab
    Inherits System.Windows.Forms.UserControl

    Public Event SaveClick As EventHandler
    Public Event SaveAsClick As EventHandler
    Public Event SaveAllClick As EventHandler

    Private WithEvents seScript As New IxreVio.ScriptEditor.ScriptEditControl
    Private WithEvents cmdSave As New Button
    Private WithEvents cmdSaveAs As New Button
    Private WithEvents cmdSaveAll As New Button
    Private lblStatus As New Label
    Private mbTrialMode As Boolean
    Private moProductIdentity As Overlay.IProductIdentity

    Public Sub New()
        MyBase.New()

        Dim loButtons As New FlowLayoutPanel

        cmdSave.Text = "&Save"
        cmdSaveAs.Text = "Save &As..."
        cmdSaveAll.Text = "Save A&ll"
        loButtons.Controls.AddRange(New Control() {cmdSave, cmdSaveAs, cmdSaveAll})
        loButtons.FlowDirection = FlowDirection.TopDown
        loButtons.Dock = DockStyle.Left
        loButtons.Width = 88
        lblStatus.Dock = DockStyle.Bottom
        lblStatus.Height = 18
        seScript.Dock = DockStyle.Fill
        seScript.ButtonsVisible = False
        seScript.IsReadOnly = True
        Me.Controls.AddRange(New Control() {seScript, loButtons, lblStatus})
    End Sub

    ''' <summary>
    ''' In trial mode the script cannot be cut or copied out of the tab.
    ''' </summary>
    Public Property TrialMode() As Boolean
        Get
            Return mbTrialMode
        End Get
        Set(ByVal Value As Boolean)
            mbTrialMode = Value
            seScript.CutCopyAllowed = Not Value
        End Set
    End Property

    Public Property ProductIdentity() As Overlay.IProductIdentity
        Get
            Return moProductIdentity
        End Get
        Set(ByVal Value As Overlay.IProductIdentity)
            moProductIdentity = Value
        End Set
    End Property

    Public Property Script() As XmlNode
        Get
            Return seScript.oText
        End Get
        Set(ByVal Value As XmlNode)
            seScript.oText = Value
        End Set
    End Property

    Public WriteOnly Property HighlightScriptNode() As XmlNode
        Set(ByVal Value As XmlNode)
            seScript.HighlightScriptNode = Value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal Value As String)
            lblStatus.Text = Value
        End Set
    End Property

    Public WriteOnly Property StatusIsError() As Boolean
        Set(ByVal Value As Boolean)
            lblStatus.ForeColor = IIf(Value, Color.Red, SystemColors.ControlText)
        End Set
    End Property

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        RaiseEvent SaveClick(Me, e)
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveAs.Click
        RaiseEvent SaveAsClick(Me, e)
    End Sub

    Private Sub cmdSaveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveAll.Click
        RaiseEvent SaveAllClick(Me, e)
    End Sub

    ''' <summary>
    ''' A cut or copy refused in trial mode offers the purchase prompt.
    ''' </summary>
    Private Sub seScript_IllegalCutCopyAttempted() Handles seScript.IllegalCutCopyAttempted
        If Not mbTrialMode Then Exit Sub
        Dim loPrompt As New frmPurchasePrompt
        loPrompt.MainMessage = "The evaluation version of " & moProductIdentity.ProductName & " does not allow copying of Output Scripts."
        loPrompt.ClickHereMessage = "to purchase your fully licenced copy of " & moProductIdentity.ProductName & "."
        loPrompt.ShowForm(moProductIdentity.OrderWebSite, Me.FindForm)
    End Sub

End Class
