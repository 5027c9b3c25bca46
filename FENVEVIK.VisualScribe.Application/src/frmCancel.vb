Friend Class frmCancel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents moDoc As Engine.Document
    Private mbLoaded As Boolean = False

    ''' <summary>
    ''' Starts the cancel dialog box
    ''' </summary>
    ''' <param name="voDoc"></param>
    ''' <remarks></remarks>
    Public Sub Start(ByVal voDoc As Engine.Document)
        ' The dialog appears only after five seconds, so short generations never show it.
        tmrShow.Interval = 5000
        tmrShow.Enabled = True
        ' Assigning the WithEvents field hooks the document's status and progress events.
        moDoc = voDoc

    End Sub

    ''' <summary>
    ''' Raised If Cancel Was Selected in the Dialog Box
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        RaiseEvent Cancel(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Closes the Cancel dialogbox
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseForm()
        ' Clearing the WithEvents timer unhooks Tick, so a pending tick cannot show the form after
        ' it closes.
        tmrShow = Nothing

        Me.Close()
        moDoc = Nothing
        mbLoaded = False
    End Sub

    Private Sub tmrShow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShow.Tick
        If mbLoaded = False Then
            mbLoaded = True
            Me.Show()
            ' Unhooks Tick so the form is shown only once.
            tmrShow = Nothing
        End If

    End Sub

    Private Sub frmCancel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        mbLoaded = False
        tmrShow = Nothing
        moDoc = Nothing

    End Sub

    Private Sub moDoc_StatusMessage(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.StatusMessageEventArgs) Handles moDoc.StatusMessage

        lblStatus.Text = e.Message

    End Sub

    Private Sub moDoc_PercentGenerated(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.PercentDoneArgs) Handles moDoc.PercentGenerated
        On Error Resume Next
        ' Values outside the bar's range throw; this skips them and leaves the bar as it was.
        prgStatus.Value = e.PercentDone
    End Sub
End Class
