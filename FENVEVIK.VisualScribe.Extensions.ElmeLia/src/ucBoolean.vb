' Edits one boolean property of a script template, shown either as a captioned check box or as
' Yes/No option buttons, as the design-time settings choose. One of the two Init overloads must
' run first; each sets the template and definition, and for an element its StdBooleanInfo, before
' pInit lays out the chosen panel. Edits flow from chkBox to the option buttons and are saved from
' optYes's handler, which raises DataChanged.
Imports FENVEVIK.VisualScribe.ComponentModel.Design
Imports FENVEVIK.VisualScribe.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Schema
Imports FENVEVIK.VisualScribe.Utility

Partial Public Class ucBoolean
   Inherits System.Windows.Forms.UserControl
   Implements IUserProperty, IMenuList, IProjectPropertyTreeItem

   Dim moTemplate As ScriptTemplate
   Dim moElement As Element
   Dim moVar As VarDefinition
   ''' <summary>
   ''' True when pInit chose the check-box panel; the sizing functions and SelectedItem read it to
   ''' know which control is live.
   ''' </summary>
   Dim mbCheckBoxMode As Boolean
   Private moDesign As StdBooleanDesignTimeSettings
   ''' <summary>
   ''' Stays Nothing when initialised from a bare variable definition, so edits made then are not
   ''' saved.
   ''' </summary>
   Private moInfo As StdBooleanInfo

   Public Sub New()
      InitializeComponent()
      ' The designer's image stream is not shipped: blank icons stand in for False (0) and True (1).
      imlIcons.Images.Add(New Bitmap(16, 16))
      imlIcons.Images.Add(New Bitmap(16, 16))
   End Sub


   ''' <summary>
   ''' Edits the variable definition itself, with no element, so the value shown is the design-time
   ''' default.
   ''' </summary>
   Public Sub Init(ByVal voVar As VarDefinition) Implements IUserProperty.Init
      moTemplate = voVar.VarDefinitions.Template
      moElement = Nothing
      moVar = voVar
      pInit()
   End Sub

   ''' <summary>
   ''' Looks the definition up by key in the element's template; pInit then binds to that element's
   ''' stored value.
   ''' </summary>
   Public Sub Init(ByVal voElement As Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
      moElement = voElement
      moTemplate = voElement.Template
      moVar = moTemplate.Properties.Item(vsPropertyKey)
      pInit()
   End Sub


   Private Sub pInit()
      moDesign = moVar.DesignTimeSettings
      lblOptCaption.Text = moVar.Description

      If Not moDesign.StyleIsCheckBox Then
         pnlOption.Dock = DockStyle.Fill
         pnlOption.Visible = True
         mbCheckBoxMode = False
      Else
         pnlCheckBox.Dock = DockStyle.Fill
         pnlCheckBox.Visible = True
         mbCheckBoxMode = True
      End If

      If moElement Is Nothing Then
         ' This node is not on the screen and is not part of the Patient Object
         ' our data object is the variable definition (default value)
         chkBox.Checked = moDesign.DefaultValue

      Else
         ' The cast fails if the property node's value object is not a StdBooleanInfo.
         moInfo = CType(moElement.PropertyNode(moVar.Name).ValueObject, StdBooleanInfo)
         chkBox.Checked = moInfo.Value
      End If
   End Sub

   Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
      Dim liNewWidth As Integer
      Dim liSize As Integer

      ' get total width
      liNewWidth = Me.Width
      If mbCheckBoxMode Then
         ' if we are laying out a checkbox, remove the sizing for the checkbox.
         liNewWidth = liNewWidth - lblWidth.Left
      End If
      ' calculate likely label width
      liSize = (((lblWidth.Width - 1) \ liNewWidth) + 1) * lblWidth.Font.Height + 6
      ' Above, the line count is a rounded-up division of the measured text width by the available
      ' width: 250 px of text in 100 px gives (249\100)+1 = 3 lines, so 3 × 13 + 6 = 45 with a 13
      ' px font; option mode adds 20 for the buttons, giving 65.
      If Not mbCheckBoxMode Then
         liSize = liSize + 20
      End If
      Return liSize
   End Function

   Public Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
      Dim liSize As Integer

      liSize = lblWidth.Width
      ' A 130 px floor: a 90 px caption still asks for 130, and check-box mode then adds the
      ' label's left offset.
      If liSize < 130 Then
         liSize = 130
      End If
      If mbCheckBoxMode Then
         liSize = liSize + lblWidth.Left
      End If
      Return liSize
   End Function

   ''' <summary>
   ''' lblWidth gets a copy of the caption so its Width can be used by PreferredHeight and
   ''' PreferredWidth.
   ''' </summary>
   Private Sub lblOptCaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOptCaption.TextChanged
      lblWidth.Text = lblOptCaption.Text
      chkBox.Text = lblOptCaption.Text
   End Sub

   ''' <summary>
   ''' Only optYes's handler writes the value, so check-box edits are saved through this mirroring
   ''' onto the option buttons.
   ''' </summary>
   Private Sub chkBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBox.CheckedChanged
      Dim lbVal As Boolean = chkBox.Checked
      If lbVal Then
         optYes.Checked = True
      Else
         optNo.Checked = True
      End If
   End Sub

   Private Sub optYes_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optYes.CheckedChanged
      ' Errors are ignored and execution continues at the next statement.
      On Error Resume Next
      If moInfo Is Nothing Then Exit Sub
      ' Writing only on a real change avoids a redundant Save and DataChanged event.
      If moInfo.Value <> optYes.Checked Then
         moInfo.Value = optYes.Checked
         moInfo.Save()
         RaiseEvent DataChanged(Me, New EventArgs)
      End If
   End Sub

   Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IUserProperty.DataChanged

   Private Sub ucBoolean_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      HelpProvider1.HelpNamespace = ElmeLiaHelpFile()

   End Sub
   Public Function Items() As Collection Implements IMenuList.Items
      Items = New Collection
      Items.Add("Yes")
      Items.Add("No")
   End Function

   Public Function SelectedItem() As String Implements IMenuList.SelectedItem
      ' Reads whichever control is live in the current mode, returning one of the two strings
      ' Items offers.
      SelectedItem = IIf((mbCheckBoxMode AndAlso chkBox.Checked) OrElse (Not mbCheckBoxMode AndAlso optYes.Checked), "Yes", "No")
   End Function

   Public Sub SelectItem(ByVal vsItem As String) Implements IMenuList.SelectItem
      ' Any string other than "Yes" clears the box; the check box's change handler then updates
      ' the option buttons.
      chkBox.Checked = (vsItem = "Yes")
   End Sub

   Public Sub Init2(ByVal voPropertyNode As TreeNode, ByVal voImageReference As ImageReference) Implements IProjectPropertyTreeItem.Init
      ' Icons are added to the shared ImageReference once, by key, so every node reuses the same
      ' indexes.
      If Not voImageReference.Contains("STDBOOLEAN_YES") Then
         'cache images indexes
         voImageReference.Add(imlIcons.Images(1), "STDBOOLEAN_YES")
         voImageReference.Add(imlIcons.Images(0), "STDBOOLEAN_NO")
      End If
      ' Needs moInfo, so the control must have been initialised from an element; the node shows
      ' the same icon whether selected or not.
      voPropertyNode.ImageIndex = voImageReference.ImageIndex(IIf(moInfo.Value, "STDBOOLEAN_YES", "STDBOOLEAN_NO"))
      voPropertyNode.SelectedImageIndex = voPropertyNode.ImageIndex
   End Sub

End Class
