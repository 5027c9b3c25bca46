' Pairs a check box with a text box: checking the box enables the panel holding the text, and both
' changes are passed on as events. TextValueChanged fires when TextValue is set in code and when
' the text box passes validation, so typed edits are reported when focus leaves the field, not per
' keystroke.
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Utility
Class ucOptionalText
  Inherits System.Windows.Forms.UserControl

  Public Event TextValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  Public Event OptionCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

  Sub New()
    MyBase.New()

    InitializeComponent()
  End Sub

  Public Property OptionChecked() As Boolean
    Get
      Return chkDBName.Checked
    End Get
    Set(ByVal value As Boolean)
      ' The check box raises CheckedChanged only when the value actually changes, so setting the
      ' same value raises no OptionCheckedChanged.
      chkDBName.Checked = value
    End Set
  End Property

  Public Property TextValue() As String
    Get
      Return txtDBName.Text
    End Get
    Set(ByVal value As String)
      txtDBName.Text = value
      ' Raised on every assignment, even when the text is unchanged.
      RaiseEvent TextValueChanged(Me, EventArgs.Empty)
    End Set
  End Property

  Public Property Caption() As String

    Get
      Return chkDBName.Text
    End Get

    Set(ByVal value As String)
      chkDBName.Text = value
    End Set

  End Property

  Private Sub chkDBName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDBName.CheckedChanged
    ' The panel's enabled state always follows the check box, so unchecking greys out the text
    ' entry.
    pnlName.Enabled = chkDBName.Checked
    RaiseEvent OptionCheckedChanged(Me, e)
  End Sub

  Private Sub txtDBName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDBName.Validated
    RaiseEvent TextValueChanged(Me, e)
  End Sub
End Class
