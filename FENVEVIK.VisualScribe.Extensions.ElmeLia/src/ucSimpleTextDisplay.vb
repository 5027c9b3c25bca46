' Shows a node's text read-only in a rich text box, cutting text longer than 100000 characters
' down to that length plus "...". DisplayData loads the text, then pDoSize applies the word-wrap
' setting held in mbSimpleTextDisplayWordwrap. The check box mirrors that setting, and toggling it
' writes the setting back and reapplies it.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucSimpleTextDisplay
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IDataDisplay

  <System.ComponentModel.Description("Initialises the User control by providing it with the data to be displayed.")> _
  Public Sub DisplayData(<System.ComponentModel.Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) _
        Implements IDataDisplay.DisplayData

    Dim loInfo As SimpleTextBaseInfo = CType(voNode.ValueObject(""), SimpleTextBaseInfo)

    Dim lsText As String = loInfo.TextValue
    ' For example, a 150000-character value becomes its first 100000 characters plus "...", which
    ' is 100003 characters in total.
    If lsText.Length > 100000 Then
      lsText = Strings.Left(lsText, 100000) & "..."
    End If
    If lsText = "" Then
      Me.rtfText.Clear()
    Else
      ' Replacing the full selection swaps the whole content at once; the KeyDown handler blocks
      ' only keyboard input, not this change.
      Me.rtfText.SelectAll()
      Me.rtfText.SelectedText = lsText
    End If

    pDoSize()

    ' Checked is set after pDoSize, so any CheckedChanged it raises stores the same value back and
    ' applies the same wrap again.
    Me.chkWrap.Checked = mbSimpleTextDisplayWordwrap
    Me.BackColor = System.Drawing.SystemColors.Control
  End Sub

  Private Sub pDoSize()
    Me.rtfText.WordWrap = mbSimpleTextDisplayWordwrap
  End Sub

  Private Sub chkWrap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWrap.CheckedChanged
    On Error Resume Next
    mbSimpleTextDisplayWordwrap = Me.chkWrap.Checked
    pDoSize()
  End Sub

  Private Sub rtfText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtfText.KeyDown
    ' This procedure cancels any attempts to insert text other than the text replacement.
    e.Handled = True
  End Sub
End Class
