Imports System.Reflection
Imports IxreVio.ScriptEditor

''' <summary>
''' The script editor on a form, as a script is edited in it. Keystrokes that need
''' the keyboard's own state (Ctrl+Space) cannot be sent here; the mouse and the "." key are.
''' </summary>
Public Class ScriptEditorTests
    Implements IDisposable

    Private ReadOnly moForm As New Form
    Private ReadOnly moEdit As New ScriptEditControl

    Public Sub New()
        moEdit.Dock = DockStyle.Fill
        moForm.Controls.Add(moEdit)
        moForm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moForm.Close()
        moForm.Dispose()
    End Sub

    Private ReadOnly Property Box() As RichTextBox
        Get
            Return moEdit.InternalControl
        End Get
    End Property

    Private Sub SetScript(ByVal vsXml As String)
        Dim oDoc As New Xml.XmlDocument
        oDoc.LoadXml(vsXml)
        moEdit.oText = oDoc.DocumentElement
    End Sub

    ' Selects as the mouse does: the control updates its buttons on the mouse-up.
    Private Sub MouseSelect(ByVal vnStart As Integer, ByVal vnLength As Integer)
        Box.Select(vnStart, vnLength)
        Raise(Box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Private Shared Sub Raise(ByVal voControl As Control, ByVal vsOn As String, ByVal voArgs As EventArgs)
        voControl.GetType().GetMethod(vsOn, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {voArgs.GetType()}, Nothing).Invoke(voControl, New Object() {voArgs})
        Application.DoEvents()
    End Sub

    Private Shared Function OpenForm(ByVal vsTypeName As String) As Form
        For Each oForm As Form In Application.OpenForms
            If oForm.GetType().Name = vsTypeName AndAlso oForm.Visible Then Return oForm
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub OTextRoundTripKeepsTokenArgumentsAndComment()
        Const SCRIPT As String = "<SCRIPT><T>If </T><TOKEN Name=""IF""><SCRIPT><TOKEN Name=""ME.NAME"" /></SCRIPT>" &
            "<SCRIPT><T>a{b}\</T><CR /><TAB /><T spc=""2"">c</T></SCRIPT></TOKEN><TOKEN Name=""_COMMENT""><SCRIPT>" &
            "<T>note </T><TOKEN Name=""X"" /></SCRIPT></TOKEN><CR /><T>end</T></SCRIPT>"
        SetScript(SCRIPT)

        Assert.Equal(SCRIPT, moEdit.oText.OuterXml)
        Assert.Equal(SCRIPT, moEdit.oText.OuterXml)
    End Sub

    <Fact>
    Public Sub TokenInsertedAtCaretBecomesTokenNode()
        SetScript("<SCRIPT><T>A </T></SCRIPT>")
        Box.Select(2, 0)

        moEdit.Token()
        Box.SelectedText = "IF"

        Assert.Equal("<SCRIPT><T>A </T><TOKEN Name=""IF"" /></SCRIPT>", moEdit.oText.OuterXml)
    End Sub

    <Fact>
    Public Sub CommentThenUncommentSelection()
        SetScript("<SCRIPT><T>a bcd e</T></SCRIPT>")

        MouseSelect(2, 3)
        moEdit.Comment(Box)
        Assert.Equal("<SCRIPT><T>a </T><TOKEN Name=""_COMMENT""><SCRIPT><T>bcd</T></SCRIPT></TOKEN><T spc=""1"">e</T></SCRIPT>", moEdit.oText.OuterXml)

        MouseSelect(3, 3)
        moEdit.Comment(Box)
        Assert.Equal("<SCRIPT><T>a bcd e</T></SCRIPT>", moEdit.oText.OuterXml)
    End Sub

    <Fact>
    Public Sub FindNextThenReplaceAll()
        SetScript("<SCRIPT><T>one two one</T></SCRIPT>")
        Box.Select(0, 0)
        CType(moEdit.Controls.Find("Search", True)(0), Button).PerformClick()
        Dim oSearch As Form = OpenForm("frmSearch")
        Dim oFind As Button = CType(oSearch.Controls.Find("Find", True)(0), Button)
        oSearch.Controls.Find("SearchText", True)(0).Text = "one"
        oSearch.Controls.Find("ReplaceText", True)(0).Text = "1"

        oFind.PerformClick()
        Assert.Equal(0, Box.SelectionStart)
        oFind.PerformClick()
        Assert.Equal(8, Box.SelectionStart)
        Assert.Equal(3, Box.SelectionLength)

        ' Replace All reports its count in a message box: close it as it opens.
        Dim oTimer As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler oTimer.Tick, Sub()
                                    Dim oBox As Form = OpenForm("MessageBoxForm")
                                    If oBox IsNot Nothing Then oBox.Close()
                                End Sub
        CType(oSearch.Controls.Find("ReplaceAll", True)(0), Button).PerformClick()
        oTimer.Dispose()
        oSearch.Close()

        Assert.Equal("<SCRIPT><T>1 two 1</T></SCRIPT>", moEdit.oText.OuterXml)
    End Sub

    <Fact>
    Public Sub Replace_ReplacesOnlyFoundMatches_EachOnce()
        SetScript("<SCRIPT><T>one two one</T></SCRIPT>")
        Box.Select(0, 0)
        CType(moEdit.Controls.Find("Search", True)(0), Button).PerformClick()
        Dim oSearch As Form = OpenForm("frmSearch")
        Dim oReplace As Button = CType(oSearch.Controls.Find("Replace", True)(0), Button)
        oSearch.Controls.Find("SearchText", True)(0).Text = "one"
        oSearch.Controls.Find("ReplaceText", True)(0).Text = "1"
        Dim oTimer As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler oTimer.Tick, Sub()
                                    Dim oBox As Form = OpenForm("MessageBoxForm")
                                    If oBox IsNot Nothing Then oBox.Close()
                                End Sub

        ' Found, then the caret moved away: Replace searches on instead of writing at the caret.
        CType(oSearch.Controls.Find("Find", True)(0), Button).PerformClick()
        Box.Select(5, 0)
        oReplace.PerformClick()
        Assert.Equal("<SCRIPT><T>one two one</T></SCRIPT>", moEdit.oText.OuterXml)
        Assert.Equal(8, Box.SelectionStart)

        ' The text grows with each replacement made after the search wraps round, and a
        ' Replace after Replace All finds nothing more.
        SetScript("<SCRIPT><T>x x x x</T></SCRIPT>")
        Box.Select(6, 0)
        oSearch.Controls.Find("SearchText", True)(0).Text = "x"
        oSearch.Controls.Find("ReplaceText", True)(0).Text = "yy"
        CType(oSearch.Controls.Find("ReplaceAll", True)(0), Button).PerformClick()
        oReplace.PerformClick()
        Assert.Equal("<SCRIPT><T>yy yy yy yy</T></SCRIPT>", moEdit.oText.OuterXml)

        ' Upward, a replacement that holds the search text is not found again.
        SetScript("<SCRIPT><T>a a</T></SCRIPT>")
        Box.Select(3, 0)
        oSearch.Controls.Find("ReplaceText", True)(0).Text = "ba"
        oSearch.Controls.Find("SearchText", True)(0).Text = "a"
        CType(oSearch.Controls.Find("Combo1", True)(0), ComboBox).SelectedIndex = 2
        For i As Integer = 1 To 3
            oReplace.PerformClick()
        Next
        oTimer.Dispose()
        oSearch.Close()
        Assert.Equal("<SCRIPT><T>ba ba</T></SCRIPT>", moEdit.oText.OuterXml)
    End Sub

    <Fact>
    Public Sub ClickPastTheEndOfALineEndingInAToken_PutsTheCaretOnThatLine()
        ' As the template editor does: the script is set before its editor is shown.
        Dim oForm As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        Dim oEdit As New ScriptEditControl With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(oEdit)
        Dim oDoc As New Xml.XmlDocument
        oDoc.LoadXml("<SCRIPT><T>Flag: </T><TOKEN Name=""Shiny"" /><CR /></SCRIPT>")
        oEdit.oText = oDoc.DocumentElement
        oForm.Show()
        Application.DoEvents()
        Dim oBox As RichTextBox = oEdit.InternalControl
        Dim oPast As Point = oBox.PointToScreen(oBox.GetPositionFromCharIndex(12) + New Size(150, 4))

        XInput.Send(Sub() XInput.Press(1, oPast))
        oBox.SelectedText = "Y"
        Dim sScript As String = oEdit.oText.OuterXml
        oForm.Close()

        Assert.Equal("<SCRIPT><T>Flag: </T><TOKEN Name=""Shiny"" /><T>Y</T><CR /></SCRIPT>", sScript)
    End Sub

    <Fact>
    Public Sub FullStopListsSubItemsAndMousePickCompletesToken()
        Dim oMe As New DropDownItems
        oMe.Add(New DropDownItem("NAME"))
        oMe.Add(New DropDownItem("VALUE"))
        Dim oTop As New DropDownItems
        oTop.Add(New DropDownItem("IF", "", DropDownType.ddtBuiltInItem))
        oTop.Add(New DropDownItem("ME", "", DropDownType.ddtBuiltInItem, oMe))
        oTop.Add(New DropDownItem("Customer"))
        moEdit.DropDowns = oTop
        SetScript("<SCRIPT><TOKEN Name=""ME."" /></SCRIPT>")
        Box.Select(4, 0)

        Raise(Box, "OnKeyUp", New KeyEventArgs(Keys.OemPeriod))
        Dim oList As TreeView = CType(OpenForm("frmList").Controls(0), TreeView)
        Assert.Equal(New String() {"NAME", "VALUE"}, oList.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())

        Raise(oList, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(oList.Nodes(1), MouseButtons.Left, 1, 0, 0))
        Assert.Equal("<SCRIPT><TOKEN Name=""ME.VALUE"" /></SCRIPT>", moEdit.oText.OuterXml)
    End Sub

End Class
