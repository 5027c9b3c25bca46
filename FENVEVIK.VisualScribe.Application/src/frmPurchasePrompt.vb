' Shows a modal prompt with two caller-set messages and a link that opens the order URL in
' Internet Explorer. The URL is passed to ShowForm and kept until the link is clicked.
Option Strict On
Option Explicit On

Public Class frmPurchasePrompt
    Inherits System.Windows.Forms.Form

    Private msOrderURL As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Both message properties read and write the labels directly, so they must be set before
    ''' ShowForm, which blocks until the form closes.
    ''' </summary>
    Public Property MainMessage() As String
        Get
            Return Me.lblMes.Text
        End Get
        Set(ByVal Value As String)
            Me.lblMes.Text = Value
        End Set
    End Property

    Public Property ClickHereMessage() As String
        Get
            Return Me.lblClickHereMes.Text
        End Get
        Set(ByVal Value As String)
            Me.lblClickHereMes.Text = Value
        End Set
    End Property

    Public Sub ShowForm(ByVal vsClickHereURL As String, ByVal vfrmParent As Form)
        ' Stored first because the link handler reads it while the dialog is open.
        msOrderURL = vsClickHereURL
        Me.ShowDialog(vfrmParent)
    End Sub

    Private Sub lnkPurchase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPurchase.Click
        Try
            ' The URL goes to IExplore.exe as a command-line argument; a launch failure is shown
            ' through ShowError rather than thrown.
            System.Diagnostics.Process.Start("IExplore.exe", msOrderURL)
        Catch ex As Exception
            Call ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
