Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' MDI editor of one script template: name, description and type on top; tabs for the input
''' scripts (one per input of the library's output map), the inputs, the outputs and the
''' properties. Each change is recorded as an undo step against the template.
''' </summary>
Friend Class frmEditTemplate
    Inherits System.Windows.Forms.Form
    Implements IUndoForm

    Public Event TemplateNameChanged(ByVal sender As Object)

    Private WithEvents moTemplate As ScriptTemplate
    Private mimlIcons As ImageList
    Private WithEvents moUndo As ProjectUndo
    Private WithEvents moSnapShot As ProjectSnapShot
    Private mcolEditors As New Collection
    Private mbScriptsChanged As Boolean

    Private WithEvents txtName As New TextBox
    Private WithEvents txtDescription As New TextBox
    Private lblType As New Label
    Private tabMain As New TabControl
    Private tabScripts As New TabControl
    Private WithEvents lstInputs As New ListBox
    Private WithEvents lstOutputs As New ListBox
    Private pnlInputDesign As New Panel
    Private pnlOutputDesign As New Panel
    Private WithEvents ucProperties As New ucEditProperty

    Public Sub New()
        MyBase.New()

        Dim loTop As New Panel
        Dim loLabel As Label
        Dim lnRow As Integer

        For Each lsCaption As String In New String() {"Name", "Description"}
            loLabel = New Label
            loLabel.Text = lsCaption
            loLabel.SetBounds(6, 8 + lnRow * 26, 70, 20)
            loTop.Controls.Add(loLabel)
            lnRow += 1
        Next
        txtName.SetBounds(80, 6, 300, 20)
        txtDescription.SetBounds(80, 32, 300, 20)
        txtName.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        txtDescription.Anchor = txtName.Anchor
        lblType.SetBounds(6, 58, 380, 18)
        lblType.Anchor = txtName.Anchor
        loTop.Controls.AddRange(New Control() {txtName, txtDescription, lblType})
        loTop.Size = New Size(392, 80)
        loTop.Dock = DockStyle.Top

        tabScripts.Dock = DockStyle.Fill
        pAddTab("Scripts", tabScripts)
        pAddTab("Inputs", pDefinitionPanel(lstInputs, pnlInputDesign, "Input"))
        pAddTab("Outputs", pDefinitionPanel(lstOutputs, pnlOutputDesign, "Output"))
        pAddTab("Properties", pDefinitionPanel(Nothing, ucProperties, "Property"))
        tabMain.Dock = DockStyle.Fill

        Me.Controls.AddRange(New Control() {tabMain, loTop})
        Me.ClientSize = New Size(560, 420)
    End Sub

    Public ReadOnly Property oScriptTemplate() As ScriptTemplate
        Get
            Return moTemplate
        End Get
    End Property

    Public Sub Init(ByVal voTemplate As ScriptTemplate, ByVal vimlIcons As ImageList, ByVal voUndo As ProjectUndo)
        moTemplate = voTemplate
        mimlIcons = vimlIcons
        SetFormIcon(Me, vimlIcons, 10)
        CreateSnapshot(voUndo)
        pShowTemplate()
    End Sub

    ''' <summary>
    ''' Writes the edited input scripts back to the template, as one undo step.
    ''' </summary>
    Public Sub SaveScripts()
        If Not mbScriptsChanged Then Exit Sub
        mbScriptsChanged = False
        For lnIndex As Integer = 1 To mcolEditors.Count
            moTemplate.Script(lnIndex) = CType(mcolEditors(lnIndex), IxreVio.ScriptEditor.ScriptEditControl).oText
        Next
        pValidate("Editing Scripts of Template '" & moTemplate.Name & "'")
    End Sub

    ''' <summary>
    ''' Called once an element of this template is on the work area: the template is now in use.
    ''' </summary>
    Public Sub ElementOfThisTemplateIsNowLoaded()
        pShowType()
    End Sub

    Public ReadOnly Property Snapshot() As ProjectSnapShot Implements IUndoForm.Snapshot
        Get
            Return moSnapShot
        End Get
    End Property

    Public Sub CreateSnapshot(ByVal voUndo As ProjectUndo) Implements IUndoForm.CreateSnapshot
        moUndo = voUndo
        moSnapShot = voUndo.GetSnapShot(moTemplate)
    End Sub

    Private Sub pValidate(ByVal vsAction As String)
        moSnapShot.Validate(vsAction, False)
        moSnapShot = moUndo.GetSnapShot(moTemplate)
        pRefreshIntellisense()
    End Sub

    ''' <summary>The script editors offer the template's properties as they are now.</summary>
    Private Sub pRefreshIntellisense()
        For Each loEditor As IxreVio.ScriptEditor.ScriptEditControl In mcolEditors
            loEditor.BuiltIns = Intellisense.colBuiltIns(moTemplate)
            loEditor.DropDowns = Intellisense.IntellisenseMenu(moTemplate)
        Next
    End Sub

    Private Sub pAddTab(ByVal vsText As String, ByVal voContent As Control)
        Dim loTab As New TabPage(vsText)
        loTab.Controls.Add(voContent)
        tabMain.TabPages.Add(loTab)
    End Sub

    ''' <summary>
    ''' A definition tab: the list (or the property editor) with New and Delete buttons below.
    ''' </summary>
    Private Function pDefinitionPanel(ByVal vlstDefs As ListBox, ByVal voDesign As Control, ByVal vsKind As String) As Control
        Dim loPanel As New Panel
        Dim loButtons As New FlowLayoutPanel

        For Each lsAction As String In New String() {"New", "Delete", "Rename"}
            If vlstDefs Is Nothing And lsAction = "Rename" Then lsAction = "Required..."
            Dim loButton As New Button
            loButton.Text = lsAction
            loButton.Tag = vsKind
            AddHandler loButton.Click, AddressOf cmdDefinition_Click
            loButtons.Controls.Add(loButton)
        Next
        loButtons.Dock = DockStyle.Bottom
        loButtons.Height = 32
        voDesign.Dock = DockStyle.Fill
        loPanel.Controls.Add(voDesign)
        If Not vlstDefs Is Nothing Then
            vlstDefs.Dock = DockStyle.Left
            vlstDefs.Width = 150
            loPanel.Controls.Add(vlstDefs)
        End If
        loPanel.Controls.Add(loButtons)
        loPanel.Dock = DockStyle.Fill
        Return loPanel
    End Function

    Private Sub pShowTemplate()
        Dim loEditor As IxreVio.ScriptEditor.ScriptEditControl
        Dim loTab As TabPage

        Me.Text = "Template '" & moTemplate.Name & "'"
        txtName.Text = moTemplate.Name
        txtDescription.Text = moTemplate.Description
        pShowType()

        tabScripts.TabPages.Clear()
        mcolEditors = New Collection
        With moTemplate.Templates.Library.OutputMap
            For lnIndex As Integer = 1 To .Inputs
                loEditor = foCreateScriptEditControl(lnIndex)
                loEditor.BuiltIns = Intellisense.colBuiltIns(moTemplate)
                loEditor.DropDowns = Intellisense.IntellisenseMenu(moTemplate)
                loEditor.oText = moTemplate.Script(lnIndex)
                loEditor.Dock = DockStyle.Fill
                AddHandler loEditor.ContentsChanged, AddressOf Script_ContentsChanged
                mcolEditors.Add(loEditor)
                loTab = New TabPage(.InputName(lnIndex))
                loTab.Controls.Add(loEditor)
                tabScripts.TabPages.Add(loTab)
            Next
        End With
        mbScriptsChanged = False

        pListDefinitions(lstInputs, moTemplate.Inputs)
        pListDefinitions(lstOutputs, moTemplate.Outputs)
        ucProperties.Init(moTemplate.Properties, moUndo, mimlIcons)
    End Sub

    Private Sub pShowType()
        lblType.Text = "Type: " & moTemplate.TemplateType
        If moTemplate.IsReferenced Then lblType.Text &= "  (used by Elements of this Project)"
    End Sub

    Private Sub pListDefinitions(ByVal vlstDefs As ListBox, ByVal voDefs As VarDefinitions)
        vlstDefs.Items.Clear()
        For lnIndex As Integer = 1 To voDefs.Count
            vlstDefs.Items.Add(voDefs.Item(lnIndex).Name)
        Next
    End Sub

    Private Sub Script_ContentsChanged(ByVal sender As Control, ByVal e As System.EventArgs)
        mbScriptsChanged = True
    End Sub

    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        Try
            If txtName.Text = moTemplate.Name Then Exit Sub
            moTemplate.Name = txtName.Text
            pValidate("Renaming of Template '" & moTemplate.Name & "'")
            Me.Text = "Template '" & moTemplate.Name & "'"
            RaiseEvent TemplateNameChanged(Me)
        Catch ex As Exception
            txtName.Text = moTemplate.Name
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub txtDescription_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.Validated
        Try
            If txtDescription.Text = moTemplate.Description Then Exit Sub
            moTemplate.Description = txtDescription.Text
            pValidate("Editing Description of Template '" & moTemplate.Name & "'")
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub lstInputs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInputs.SelectedIndexChanged
        pShowDesign(lstInputs, pnlInputDesign, moTemplate.Inputs, enumVarDefType.vdtInput)
    End Sub

    Private Sub lstOutputs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOutputs.SelectedIndexChanged
        pShowDesign(lstOutputs, pnlOutputDesign, moTemplate.Outputs, enumVarDefType.vdtOutput)
    End Sub

    ''' <summary>
    ''' Shows the template type's design-time editor (input type or output calculation) for the
    ''' selected definition; a type without one shows nothing.
    ''' </summary>
    Private Sub pShowDesign(ByVal vlstDefs As ListBox, ByVal vpnlDesign As Panel, ByVal voDefs As VarDefinitions, ByVal vnType As enumVarDefType)
        Dim loType As TemplateTypeBaseClass
        Dim lsEditor As String
        Dim loEditor As Control

        Try
            pnlClear(vpnlDesign)
            If vlstDefs.SelectedIndex < 0 Then Exit Sub
            loType = CType(moTemplate.Templates.Library.Document.Finder.Item(FindObjectType.fotScriptTemplateType, moTemplate.TemplateType), TemplateTypeBaseClass)
            lsEditor = IIf(vnType = enumVarDefType.vdtInput, loType.InputTypeEditorTypeName, loType.OutputCalcEditorTypeName)
            If lsEditor = "" Then Exit Sub
            loEditor = CType(Activator.CreateInstance(oGetType(lsEditor)), Control)
            CType(loEditor, IDataTypeDesign).Init(moTemplate, voDefs.Item(vlstDefs.SelectedIndex + 1).Name, vnType)
            AddHandler CType(loEditor, IDataTypeDesign).DataChanged, AddressOf Design_DataChanged
            loEditor.Dock = DockStyle.Fill
            vpnlDesign.Controls.Add(loEditor)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pnlClear(ByVal vpnlDesign As Panel)
        While vpnlDesign.Controls.Count > 0
            RemoveControlFromParent(vpnlDesign.Controls(0), True)
        End While
    End Sub

    Private Sub Design_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        pValidate("Editing of Template '" & moTemplate.Name & "'")
    End Sub

    Private Sub ucProperties_evPropertyEdited(ByVal sender As Object, ByVal e As PropertiesEditedArgs) Handles ucProperties.evPropertyEdited
        pValidate(e.Action)
    End Sub

    ''' <summary>
    ''' New, Delete and Rename of inputs, outputs and properties; Required... opens the template's
    ''' required project properties.
    ''' </summary>
    Private Sub cmdDefinition_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim loButton As Button = CType(sender, Button)
        Dim lsKind As String = CStr(loButton.Tag)
        Dim loDefs As VarDefinitions
        Dim loList As ListBox = Nothing
        Dim lsName As String = ""

        Try
            Select Case lsKind
                Case "Input"
                    loDefs = moTemplate.Inputs
                    loList = lstInputs
                Case "Output"
                    loDefs = moTemplate.Outputs
                    loList = lstOutputs
                Case Else
                    loDefs = moTemplate.Properties
            End Select
            If Not loList Is Nothing AndAlso loList.SelectedIndex >= 0 Then lsName = CStr(loList.SelectedItem)

            Select Case loButton.Text
                Case "New"
                    lsName = AddNewVarDef(loDefs, lsKind.ToUpper, lsKind).Name
                Case "Delete"
                    If lsName = "" Then Exit Sub
                    loDefs.Remove(lsName)
                Case "Rename"
                    If lsName = "" Then Exit Sub
                    loDefs.Item(lsName).Name = InputBox("New name of the " & lsKind, "Rename " & lsKind, lsName)
                Case Else
                    Dim loReq As New frmAddReqProperty
                    loReq.ShowForm(Me, moTemplate, moUndo, mimlIcons)
                    moSnapShot = moUndo.GetSnapShot(moTemplate)
                    pRefreshIntellisense()
                    Exit Sub
            End Select
            pValidate(loButton.Text & " " & lsKind & " '" & lsName & "' of Template '" & moTemplate.Name & "'")
            If loList Is Nothing Then
                ucProperties.Init(loDefs, moUndo, mimlIcons, lsName)
            Else
                pListDefinitions(loList, loDefs)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' After an undo the editor shows the template again; if the undo removed it, it closes.
    ''' </summary>
    Private Sub moUndo_UndoComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.UndoComplete
        Try
            If moTemplate.Templates.Library.Document.Finder.Item(FindObjectType.fotScriptTemplate, moTemplate.Key) Is Nothing Then
                Me.Close()
            Else
                pShowTemplate()
                moSnapShot = moUndo.GetSnapShot(moTemplate)
            End If
        Catch
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A template deleted from its library (or moved to another) takes its editor with it.
    ''' </summary>
    Private Sub moTemplate_BeforeDelete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTemplate.BeforeDelete
        mbScriptsChanged = False
        Me.Close()
    End Sub

    Private Sub moSnapShot_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShot.BeforeAutoRemove
        moSnapShot = moUndo.GetSnapShot(moTemplate)
    End Sub

    Private Sub frmEditTemplate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            SaveScripts()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
        moUndo = Nothing
        moSnapShot = Nothing
    End Sub

End Class
