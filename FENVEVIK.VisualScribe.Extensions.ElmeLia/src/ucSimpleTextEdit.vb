' Edits a plain text property, either as a variable's default text or as an element's stored
' property value. Only the element overload of Init loads a SimpleTextInfo, and
' txtText_TextChanged saves and raises DataChanged only when one is present. mbInitialising is set
' while Init fills the text box, so that filling it is not treated as an edit. The design-time
' settings decide whether the control takes any height and whether spaces can be typed.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucSimpleTextEdit
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IUserProperty


  Private moTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate
  Private moElement As FENVEVIK.VisualScribe.Engine.Element
  Private moVar As FENVEVIK.VisualScribe.Engine.VarDefinition
  ''' <summary>
  ''' True only inside Init, so the TextChanged raised by loading txtText is not saved back.
  ''' </summary>
  Private mbInitialising As Boolean
  Private moDesign As SimpleTextDesignTimeSettings
  Private moInfo As SimpleTextInfo

  Public Sub Init(ByVal voVar As Engine.VarDefinition) Implements IUserProperty.Init

    mbInitialising = True
    moTemplate = voVar.VarDefinitions.Template
    ' This overload does not assign moInfo, so on a control first set up this way edits are not
    ' saved.
    moElement = Nothing
    moVar = voVar
    moDesign = CType(moVar.DesignTimeSettings, SimpleTextDesignTimeSettings)

    Me.lblName.Text = moVar.Description
    Me.txtText.Text = moDesign.DefaultText
    mbInitialising = False
  End Sub
  Public Sub Init(ByVal voElement As Engine.Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
    mbInitialising = True
    moElement = voElement
    moTemplate = voElement.Template
    moVar = moTemplate.Properties.Item(vsPropertyKey)
    moDesign = CType(moVar.DesignTimeSettings, SimpleTextDesignTimeSettings)
    moInfo = CType(moElement.PropertyNode(vsPropertyKey).ValueObject(""), SimpleTextInfo)
    Me.lblName.Text = moVar.Description
    ' If reading TextValue throws, the text box keeps its earlier content and Init still finishes.
    Try
      Me.txtText.Text = moInfo.TextValue
    Catch
    End Try
    mbInitialising = False
  End Sub

  Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged
    ' lblWidth holds the same text, so its Width serves as the text's single-line width for
    ' PreferredHeight and PreferredWidth.
    lblWidth.Text = lblName.Text
  End Sub

  Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
    Dim lnHeight As Integer
    If moDesign.HideFromUser = True Then
      lnHeight = 0
    Else
      ' The integer division rounds the label's line count up. For example, lblWidth 250 and Width
      ' 100 give (249 \ 100 + 1) = 3 lines; with font height 13 and txtText height 20, the result
      ' is 39 + 20 + 2 = 61.
      lnHeight = ((lblWidth.Width - 1) \ Width + 1) * lblName.Font.Height + txtText.Height + 2
    End If
    Return lnHeight
  End Function

  Public Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
    Dim lnWidth As Integer = lblWidth.Width
    ' The width never drops below 130, even for a short or empty label.
    If lnWidth < 130 Then lnWidth = 130
    Return lnWidth
  End Function

  Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged
    Try
      If Not mbInitialising AndAlso Not moInfo Is Nothing Then
        ' Saving only when the value differs avoids a save and a DataChanged event when nothing
        ' changed.
        If moInfo.TextValue <> Me.txtText.Text Then
          moInfo.TextValue = Me.txtText.Text
          moInfo.Save()
          OnDataChanged()
        End If
      End If
    Catch ex As Exception
      ShowError(ex, "")
    End Try
  End Sub

  Public Event DataChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IUserProperty.DataChanged

  Protected Sub OnDataChanged()
    RaiseEvent DataChanged(Me, New EventArgs)
  End Sub

  Private Sub txtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtText.KeyPress
    Try
      ' Only typed spaces are blocked; pasted text is not filtered by KeyPress.
      If moDesign.AllowSpaces = False Then
        If e.KeyChar = " "c Then e.Handled = True
      End If
    Catch ex As Exception
      ShowError(ex, "")
    End Try
  End Sub

  Private Sub ucSimpleTextEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
  End Sub
End Class
