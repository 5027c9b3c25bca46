''' <summary>
''' Fills the rich text box from a clsStdOutputCalc by walking indexes 1 to nCount: from index 2 on,
''' the indexed value is appended in blue, then every index appends its sItem in the fore colour.
''' </summary>
Friend Class ucOutputCalcDisplay
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub SetDisplay(ByVal voItem As clsStdOutputCalc)
        Dim centerPoint As Integer
        Dim index As Integer

        rtfShow.Text = ""
        For index = 1 To voItem.nCount
            If index > 1 Then
                rtfShow.AppendText(" ")
                centerPoint = rtfShow.Text.length
                Dim str As String
                str = voItem(index)
                rtfShow.AppendText(str)
                ' The value just appended is selected so that only it turns blue.
                rtfShow.SelectionStart = centerPoint
                rtfShow.SelectionLength = str.length
                rtfShow.SelectionColor = System.Drawing.Color.FromARGB(0, 0, 255)
                rtfShow.SelectionLength = 0
            End If
            rtfShow.SelectionStart = rtfShow.Text.length
            rtfShow.SelectionColor = Me.ForeColor
            rtfShow.AppendText(" " & voItem.sItem(index))
        Next
    End Sub
End Class
