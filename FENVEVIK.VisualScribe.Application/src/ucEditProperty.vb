' A user control that edits either one property definition or the ordered list of definitions of a
' script template. Each definition is shown as a preview control inside a selectable design frame,
' stacked vertically; selecting a frame fills the name, description and data-type fields and loads
' a data-type-specific design editor into a custom panel. Previews are rebuilt into a hidden
' second panel that is then swapped in. Edits set flags that a timer tick turns into a full
' rebuild or a relayout, and raise events for the host. Init must run first, since every handler
' relies on the template, document and undo objects it stores.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel

Friend Class ucEditProperty
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pairs display text with a key; ToString returns the display text, so a list control holding
    ''' the item shows sDisplay.
    ''' </summary>
    Private Class ListItem

        Public sDisplay As String
        Public sKey As String

        Public Overrides Function ToString() As String
            Return sDisplay
        End Function

    End Class

    ''' <summary>
    ''' Raised after every selection or rebuild; the argument is Nothing when no definition ended up
    ''' selected.
    ''' </summary>
    Public Event evPropertySelected(ByVal voVarDef As VarDefinition)
    Public Event evPropertyEdited(ByVal sender As Object, ByVal e As PropertiesEditedArgs)
    Public Event evPropertyNameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event evDataTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Design frames from the latest rebuild, in property order; each frame's Tag holds its 1-based
    ''' position, which pSelectControl and the drag handlers use as an index into moProperties.
    ''' </summary>
    Private mcolPropertyControls As Collection
    Private moCurrentPropertyControl As IUserProperty
    ''' <summary>
    ''' Design editor for the selected data type, hosted in pnlPropertyCustom; its DataChanged only
    ''' sets mbPropChanged. moPropDesignEditCont is the same object seen as a Control, and a
    ''' non-Nothing value tells pSelectControl an editor is loaded.
    ''' </summary>
    Private WithEvents moPropDesignEdit As IDesignProperty = Nothing
    Private moPropDesignEditCont As Control
    ''' <summary>
    ''' Exactly one of moProperties and moProperty is set by Init; that choice switches the control
    ''' between list mode and single mode in poGetCurProperty, SelectProperty and the rebuild.
    ''' </summary>
    Private moProperties As VarDefinitions
    Private moProperty As VarDefinition

    Private moDoc As Document
    Private moTemplate As ScriptTemplate
    ''' <summary>
    ''' 1-based index into moProperties of the selected definition; list-mode Init resets it to -1
    ''' until a frame is selected.
    ''' </summary>
    Private mnCurProperty As Integer
    Private WithEvents moCurrentProperty As FENVEVIK.VisualScribe.Engine.VarDefinition
    ''' <summary>
    ''' Both flags are polled by the tmrChanged tick: mbPropChanged asks for a full rebuild,
    ''' mbPropReposition for a relayout only.
    ''' </summary>
    Private mbPropChanged As Boolean = False
    Private mbPropReposition As Boolean = False
    Private moUndo As ProjectUndo
    Private mimlIcons As ImageList
    ''' <summary>
    ''' Either 0 or 1, naming which of the two preview panels is visible; the other is the build
    ''' target for the next rebuild.
    ''' </summary>
    Private mnCurrentPropertyControl As Integer = 0
    ''' <summary>
    ''' Last non-empty data type picked in ucSelDataType, exposed read-only through DataType.
    ''' </summary>
    Private msType As String = ""

    Private WithEvents mucDesignControl As ucDesignControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Single mode: clearing moProperties and setting moProperty must come before poGetCurProperty,
    ''' because that call picks its branch from those two fields.
    ''' </summary>
    Public Sub Init(ByVal voProperty As VarDefinition, ByVal voUndo As ProjectUndo, _
                    ByVal vimlIcons As ImageList)
        moProperties = Nothing
        moProperty = voProperty
        mimlIcons = vimlIcons
        moCurrentProperty = poGetCurProperty()
        moDoc = moProperty.VarDefinitions.Template.Templates().Library().Document
        moTemplate = moProperty.VarDefinitions.Template
        moUndo = voUndo
        pInit(voProperty.Name)
    End Sub


    ''' <summary>
    ''' List mode. When no name is passed, the definition at the previously selected index is
    ''' reselected by name; if that index no longer fits the new list, the lookup failure is
    ''' swallowed and nothing is selected.
    ''' </summary>
    Public Sub Init(ByVal voProperties As VarDefinitions, ByVal voUndo As ProjectUndo, _
                    ByVal vimlIcons As ImageList, Optional ByVal vsSelectedPropertyName As String = "")
        Dim lnCurProperty As Integer = Me.mnCurProperty
        Me.mnCurProperty = -1
        moCurrentProperty = Nothing
        mimlIcons = vimlIcons
        moProperties = voProperties
        moProperty = Nothing
        moDoc = moProperties.Template.Templates().Library().Document
        moTemplate = voProperties.Template
        moUndo = voUndo
        If vsSelectedPropertyName = "" AndAlso lnCurProperty > 0 Then
            Try
                vsSelectedPropertyName = moProperties.Item(lnCurProperty).Name
            Catch
            End Try
        End If
        pInit(vsSelectedPropertyName)
    End Sub
    ''' <summary>
    ''' Index 0 maps to pnlPropertiesControls and 1 to pnlPropertiesControls2; poOtherPropertyPanel
    ''' returns the opposite one.
    ''' </summary>
    Private Function poCurrentPropertyPanel() As Panel
        Return IIf(mnCurrentPropertyControl = 0, Me.pnlPropertiesControls, Me.pnlPropertiesControls2)
    End Function

    Private Function poOtherPropertyPanel() As Panel
        Return IIf(mnCurrentPropertyControl = 1, Me.pnlPropertiesControls, Me.pnlPropertiesControls2)
    End Function

    ''' <summary>
    ''' The Resize handler is moved before the index flips, because both panel lookups read
    ''' mnCurrentPropertyControl; the handler therefore follows the visible panel, and the final
    ''' call sizes the border to it at once.
    ''' </summary>
    Private Sub pSwitchPanels()
        Me.poCurrentPropertyPanel().Visible = False
        Me.poOtherPropertyPanel().Visible = True
        RemoveHandler Me.poCurrentPropertyPanel().Resize, AddressOf Me.pnlPropertiesControls_Resize
        AddHandler Me.poOtherPropertyPanel().Resize, AddressOf Me.pnlPropertiesControls_Resize
        Me.mnCurrentPropertyControl = 1 - Me.mnCurrentPropertyControl
        Me.pnlPropertiesControls_Resize(Me.poCurrentPropertyPanel(), EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Builds the text passed with evPropertyEdited. Inside internal templates it reads "Required
    ''' Project Property 'X' in '&lt;library&gt;'" for the library's predefined project properties
    ''' and "Project Property 'X'" otherwise; elsewhere it reads "Property 'X' in Template
    ''' '&lt;template&gt;'".
    ''' </summary>
    Private Function psTemplateDesc(ByVal voTemplate As ScriptTemplate) As String
        If TypeOf voTemplate.Templates Is InternalScriptTemplates Then
            If voTemplate.Templates.Library.PreDefinedProjectProperties.Template Is voTemplate Then
                Return "Required Project " & psCurPropertyUndoName() & " in '" & voTemplate.Templates.Library.DisplayName & "'"
            Else
                Return "Project " & psCurPropertyUndoName()
            End If
        Else
            Return psCurPropertyUndoName() & " in Template '" & voTemplate.Name & "'"
        End If
    End Function

    Private Function psCurPropertyUndoName() As String
        Dim loCurProperty As VarDefinition = Me.poGetCurProperty
        If loCurProperty Is Nothing Then Return "Properies" Else Return "Property '" & loCurProperty.Name & "'"
    End Function

    ''' <summary>
    ''' Order matters: the old design editor is removed, the data-type list is refilled with its
    ''' change handler detached, and the rebuild then selects vsSelected, which loads the new
    ''' editor.
    ''' </summary>
    Private Sub pInit(ByVal vsSelected As String)
        Me.pUnloadPropDesignEditControl()
        Me.pLoadPropTypes()
        Me.pLoadPropertyControls(vsSelected)
    End Sub


    ''' <summary>
    ''' The on-menu panel appears only when the selected preview implements IMenuEntry or IMenuList.
    ''' </summary>
    Private Sub pShowOnMenuSelection(ByVal voVarDef As VarDefinition, _
                                     ByVal voDataObject As IUserProperty)
        If TypeOf voDataObject Is IMenuEntry Or _
           TypeOf voDataObject Is IMenuList Then
            Me.chkOnMenu.Checked = voVarDef.OnMenu
            Me.pnlOnMenu.Visible = True
        Else
            Me.pnlOnMenu.Visible = False
        End If
    End Sub
    Private Sub pShowAutoLoad(ByVal voVarDef As VarDefinition)
        If voVarDef.IsPredefinedProjectProperty Then
            Me.chkAutoLoad.Checked = voVarDef.AutoLoadOnLibraryLoad
            Me.pnlAutoLoad.Visible = True
        Else
            Me.pnlAutoLoad.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The sender's Tag holds the source definition stored by pAddLinkedLabel. Setting
    ''' mbPropChanged makes the next timer tick rebuild the previews, so edits made in the separate
    ''' form show up here.
    ''' </summary>
    Private Sub SourceVarDef_EditClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim loEditForm As New frmEditSingleProperty
            loEditForm.ShowForm(Me.ParentForm, CType(DirectCast(sender, ucEditLinked).Tag, VarDefinition), Me.moUndo, mimlIcons)
            Me.mbPropChanged = True
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Expects pnlPropertyCustom to be empty; both callers unload first. A linked definition gets
    ''' only a label for its source, and its data type is left alone. An empty selection clears the
    ''' definition's DataType. Otherwise the selection is written to the definition and the matching
    ''' parser supplies the editor type name.
    ''' </summary>
    Private Sub pLoadPropertyDesignEditControl()
        Dim lsDataType As String = Me.ucSelDataType.SelectedType
        Dim loPropDef As VarDefinition = Me.poGetCurProperty
        If TypeOf loPropDef Is VarDefinitionLinked Then
            Me.pAddLinkedLabel(CType(loPropDef, VarDefinitionLinked).SourceVarDefinition)
            Exit Sub
        End If
        If lsDataType = "" Then
            loPropDef.DataType = ""
            Exit Sub
        End If
        If loPropDef.DataType <> lsDataType Then
            loPropDef.DataType = lsDataType
        End If
        ' With no parser, or a parser whose DesignDataTypeName is empty, the custom panel stays
        ' empty.
        Dim loParser As ParserBaseClass = Me.moTemplate.Templates.Library.Document.Finder.Item(FindObjectType.fotParser, lsDataType)

        If Not loParser Is Nothing Then
            Dim lsDataTypeDesign As String = loParser.DesignDataTypeName
            If lsDataTypeDesign <> "" Then
                Try
                    Dim loType As Type = modMainGUI.oGetType(lsDataTypeDesign)
                    ' The created type has to be a Control that implements IDesignProperty; if it
                    ' is not, a cast fails and the Catch shows an error label instead.
                    Me.moPropDesignEditCont = DirectCast(Activator.CreateInstance(loType), Control)
                    Me.pnlPropertyCustom.Controls.AddRange(New Control() {Me.moPropDesignEditCont})
                    Me.moPropDesignEditCont.Dock = DockStyle.Fill
                    Dim loPropDesign As IDesignProperty = CType(Me.moPropDesignEditCont, IDesignProperty)
                    loPropDesign.Init(loPropDef)
                    ' The field is assigned only after Init succeeds, so the WithEvents
                    ' DataChanged handler is attached to an initialized editor only.
                    Me.moPropDesignEdit = loPropDesign
                Catch exIn As Exception
                    ' If cleanup fails as well, LogAndThrow takes over and the exception leaves
                    ' this method.
                    Try

                        Me.pUnloadPropDesignEditControl()
                        Me.moPropDesignEditCont = Nothing
                        Me.moPropDesignEdit = Nothing
                        Me.pAddErrorLabel("Error: " & exIn.Message)
                    Catch ex As Exception
                        modError.LogAndThrow(ex)
                    End Try
                End Try
            End If
        End If

    End Sub

    Private Sub pAddErrorLabel(ByVal vsMessage As String)
        Dim loLabel As New Label
        loLabel.Text = vsMessage
        loLabel.TextAlign = ContentAlignment.MiddleCenter
        loLabel.ForeColor = Drawing.Color.Red
        Me.pnlPropertyCustom.Controls.Add(loLabel)
        loLabel.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' The label's Edit button is shown only when the licence enables library editing; its click
    ''' opens the source definition.
    ''' </summary>
    Private Sub pAddLinkedLabel(ByVal voVarDef As VarDefinition)
        Dim loLabel As New ucEditLinked
        loLabel.ShowEditButton = Me.moDoc.LicenceInfo.IsEnabled(LicenceInfo.Mode.EditLibraries)
        loLabel.Tag = voVarDef
        AddHandler loLabel.evEditClick, AddressOf SourceVarDef_EditClick
        loLabel.Visible = True
        loLabel.Dock = DockStyle.Fill
        Me.pnlPropertyCustom.Controls.Add(loLabel)
    End Sub

    ''' <summary>
    ''' The handler is detached while Init fills the list, so filling it is not taken as a user's
    ''' change of data type.
    ''' </summary>
    Private Sub pLoadPropTypes()
        RemoveHandler Me.ucSelDataType.SelectedValueChanged, AddressOf Me.ucSelDataType_SelectedValueChanged
        Me.ucSelDataType.Init(moTemplate.Templates.Library.Document)
        AddHandler Me.ucSelDataType.SelectedValueChanged, AddressOf Me.ucSelDataType_SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Field handlers are detached while values are set from code, so filling the boxes neither
    ''' writes back into the definition nor triggers a rebuild. The data type shown comes from the
    ''' template's PropertyDataType by name. Generic fields are disabled for linked definitions.
    ''' </summary>
    Private Sub pShowPropertyData()
        Dim loCurProperty As VarDefinition = Nothing
        RemoveHandler Me.txtPropertyDesc.TextChanged, AddressOf Me.txtPropertyDesc_TextChanged
        RemoveHandler Me.ucSelDataType.SelectedValueChanged, AddressOf Me.ucSelDataType_SelectedValueChanged
        RemoveHandler Me.cmdOnMenu.Click, AddressOf Me.cmdOnMenu_Click
        RemoveHandler Me.chkOnMenu.CheckedChanged, AddressOf Me.chkOnMenu_CheckedChanged
        ' A failed lookup, for instance while mnCurProperty is still -1, is treated the same as
        ' having no definition.
        Try
            loCurProperty = Me.poGetCurProperty
        Catch
        End Try
        If loCurProperty Is Nothing Then
            Me.pnlPropertiesFields.Visible = False
        Else
            Me.txtPropertyName.Text = loCurProperty.Name
            Me.txtPropertyDesc.Text = loCurProperty.Description
            Me.ucSelDataType.SelectedType = Me.moTemplate.PropertyDataType(loCurProperty.Name)
            Me.pnlGenericProperties.Enabled = Not TypeOf loCurProperty Is VarDefinitionLinked
            Me.pnlPropertiesFields.Visible = True
        End If
        AddHandler Me.cmdOnMenu.Click, AddressOf Me.cmdOnMenu_Click
        AddHandler Me.chkOnMenu.CheckedChanged, AddressOf Me.chkOnMenu_CheckedChanged
        AddHandler Me.txtPropertyDesc.TextChanged, AddressOf Me.txtPropertyDesc_TextChanged
        AddHandler Me.ucSelDataType.SelectedValueChanged, AddressOf Me.ucSelDataType_SelectedValueChanged
    End Sub
    ''' <summary>
    ''' All six handlers added in pLoadSingleProperty are detached before the frame is removed, so
    ''' discarded frames stop calling into this control.
    ''' </summary>
    Private Sub pRemoveSingleProperty(ByVal ucDesign As ucDesignControl)
        RemoveHandler ucDesign.SelectControl, AddressOf Me.ucUserPropDesign_Select
        RemoveHandler ucDesign.Leave, AddressOf Me.ucUserPropDesign_Leave
        RemoveHandler ucDesign.DragOver, AddressOf Me.ucUserPropDesign_DragOver
        RemoveHandler ucDesign.DragDrop, AddressOf Me.ucUserPropDesign_DragDrop
        RemoveHandler ucDesign.DragEnter, AddressOf Me.ucUserPropDesign_DragEnter
        RemoveHandler ucDesign.DragLeave, AddressOf Me.ucUserPropDesign_DragLeave
        modMainGUI.RemoveControlFromParent(ucDesign, True)
    End Sub
    ''' <summary>
    ''' Builds one frame in the hidden panel. If resolving the preview type or initializing the
    ''' preview throws, the frame falls back to ucNullUserProperty showing the error text. A
    ''' selected frame becomes the current preview and runs the full selection.
    ''' </summary>
    Private Sub pLoadSingleProperty(ByVal voVar As VarDefinition, _
                                    ByVal vnVarNum As Integer, _
                                    ByVal vbSelected As Boolean)
        Dim lsError As String = ""
        Dim ucUserPropDesign As New ucDesignControl
        ucUserPropDesign.AllowDrop = True
        ucUserPropDesign.Location = New Point(0, 0)
        Me.poOtherPropertyPanel.Controls.AddRange(New Control() {ucUserPropDesign})
        ucUserPropDesign.Width = Me.poOtherPropertyPanel.Width
        ucUserPropDesign.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Dim loType As Type
        Dim loUserProperty As IUserProperty
        Try
            loType = modMainGUI.oGetUserPropType(voVar)
            ucUserPropDesign.Init(loType)
        Catch
            ' Err.Description carries the message of the failure raised in the Try above.
            lsError = Err.Description
            loType = GetType(ucNullUserProperty)
            ucUserPropDesign.Init(loType)
        End Try
        AddHandler ucUserPropDesign.SelectControl, AddressOf Me.ucUserPropDesign_Select
        AddHandler ucUserPropDesign.Leave, AddressOf Me.ucUserPropDesign_Leave
        AddHandler ucUserPropDesign.DragOver, AddressOf Me.ucUserPropDesign_DragOver
        AddHandler ucUserPropDesign.DragDrop, AddressOf Me.ucUserPropDesign_DragDrop
        AddHandler ucUserPropDesign.DragEnter, AddressOf Me.ucUserPropDesign_DragEnter
        AddHandler ucUserPropDesign.DragLeave, AddressOf Me.ucUserPropDesign_DragLeave

        ucUserPropDesign.Tag = vnVarNum
        ' The frame has to be in the collection before pSelectControl below runs, since that
        ' method looks the selection up there.
        Me.mcolPropertyControls.Add(ucUserPropDesign)
        loUserProperty = CType(ucUserPropDesign.GetControl(), IUserProperty)
        Try
            loUserProperty.Init(voVar)
        Catch ex As Exception
            lsError = ex.Message
            loType = GetType(ucNullUserProperty)
            ucUserPropDesign.Init(loType)
            loUserProperty = CType(ucUserPropDesign.GetControl(), IUserProperty)
        End Try
        If vbSelected Then
            ucUserPropDesign.Selected = ucDesignControl.SelectionType.Selected
            moCurrentPropertyControl = CType(ucUserPropDesign.GetControl(), IUserProperty)
            pSelectControl(vnVarNum)
        Else
            ucUserPropDesign.Selected = ucDesignControl.SelectionType.NotSelected
        End If
        ' The error text is set last because the preview may have been replaced a second time at
        ' the fallback above.
        If TypeOf loUserProperty Is ucNullUserProperty Then CType(loUserProperty, ucNullUserProperty).Text = lsError
    End Sub
    ''' <summary>
    ''' Full rebuild into the hidden panel, then a swap. In single mode the one definition gets
    ''' index 1 and is selected. In list mode every definition is loaded in order and the one whose
    ''' name equals vsSelected is selected. The scroll position is kept across the swap.
    ''' </summary>
    Private Sub pLoadPropertyControls(Optional ByVal vsSelected As String = "")
        Dim loCurPos As Point = Me.pnlPropertiesControlsMain.AutoScrollPosition
        Dim loCurProp As VarDefinition = Nothing
        ' Cleared first, so a flag raised while the previews are built is not lost to a later
        ' reset.
        Me.mbPropChanged = False
        While Me.poOtherPropertyPanel.Controls.Count > 0
            Me.pRemoveSingleProperty(CType(Me.poOtherPropertyPanel.Controls(0), ucDesignControl))
        End While
        Me.mcolPropertyControls = New Collection
        Me.moCurrentPropertyControl = Nothing
        If moProperties Is Nothing Then
            Me.pLoadSingleProperty(moProperty, 1, True)
            loCurProp = moProperty
        Else
            If Me.moProperties.Count > 0 Then
                Dim loVar As VarDefinition, i As Integer
                For i = 1 To Me.moProperties.Count
                    loVar = Me.moProperties.Item(i)
                    Me.pLoadSingleProperty(loVar, i, vsSelected = loVar.Name)
                    If vsSelected = loVar.Name Then
                        loCurProp = loVar
                    End If
                Next
            End If
        End If
        Me.pRepositionUserPropertyControls(Me.poOtherPropertyPanel)
        Me.pSwitchPanels()
        ' AutoScrollPosition reads back as negative offsets but takes positive ones; scrolled 120
        ' pixels down it reads (0,-120), and (0,120) is assigned.
        Me.pnlPropertiesControlsMain.AutoScrollPosition = New Point(-loCurPos.X, -loCurPos.Y)
        ' The border is hidden when the new panel holds no frames.
        CType(Me.pnlPropertiesControlsBorder, Control).Visible = Me.poCurrentPropertyPanel.Controls.Count > 0
        If loCurProp Is Nothing Then
            Me.pnlPropertiesFields.Visible = False
        End If
        RaiseEvent evPropertySelected(loCurProp)
    End Sub

    ''' <summary>
    ''' Returns "" when there is no current definition, so a rebuild then selects nothing by name.
    ''' </summary>
    Private Function psCurProperty() As String
        Try
            Return Me.poGetCurProperty.Name
        Catch
        End Try

        Return ""
    End Function

    Private Sub moPropDesignEdit_DataChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moPropDesignEdit.DataChanged
        Me.mbPropChanged = True
    End Sub

    ''' <summary>
    ''' Refresh runs before reposition; a refresh clears the reposition flag because a rebuild
    ''' already lays the frames out.
    ''' </summary>
    Private Sub tmrChanged_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrChanged.Tick
        Try
            pRefreshControlsIfRequired()
            pRepositionControlsIfRequired()
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Relayout only, used after description edits that can change a preview's size.
    ''' </summary>
    Private Sub pRepositionControlsIfRequired()
        If Me.mbPropReposition Then
            Me.mbPropReposition = False
            Me.pRepositionUserPropertyControls(Me.poCurrentPropertyPanel)
            RaiseEvent evPropertyEdited(Me, New PropertiesEditedArgs("Editing " & psTemplateDesc(Me.moTemplate)))
        End If
    End Sub

    Private Sub pRefreshControlsIfRequired()
        If Me.mbPropChanged Then
            Me.mbPropChanged = False
            Me.mbPropReposition = False
            Me.pLoadPropertyControls(psCurProperty)
            RaiseEvent evPropertyEdited(Me, New PropertiesEditedArgs("Editing " & psTemplateDesc(Me.moTemplate)))
        End If
    End Sub
    ''' <summary>
    ''' Attached through AddHandler rather than Handles, so pLoadPropTypes and pShowPropertyData can
    ''' detach it while they set the type from code. It reloads the editor and previews for the new
    ''' type, keeping the selection by name.
    ''' </summary>
    Private Sub ucSelDataType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.pUnloadPropDesignEditControl()
            Me.pLoadPropertyDesignEditControl()
            Me.pLoadPropertyControls(psCurProperty)
            RaiseEvent evPropertyEdited(Me, New PropertiesEditedArgs("Editing " & psTemplateDesc(Me.moTemplate)))
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Two passes. The first sets the panel width to the largest preferred width, at least
    ''' vnMinWidth, plus two margins. The second stacks the frames with a one-pixel gap. With
    ''' heights 20 and 30 and a margin of 3, the frames sit at 0 (height 26) and 27 (height 36), and
    ''' the panel height is 64.
    ''' </summary>
    Private Sub pRepositionUserPropertyControls(ByVal voPropControls As Panel, _
                                                Optional ByVal vnMinWidth As Integer = 5)
        Dim lnPos As Integer = 0
        Dim lnWidth As Integer
        Dim loUserProp As IUserProperty
        Dim loDC As ucDesignControl
        For Each loDC In Me.mcolPropertyControls
            loUserProp = CType(loDC.GetControl, IUserProperty)
            lnWidth = loUserProp.PreferredWidth
            If lnWidth > vnMinWidth Then vnMinWidth = lnWidth
        Next

        voPropControls.Width = vnMinWidth + ucDesignControl.Margin * 2

        For Each loDC In Me.mcolPropertyControls
            loDC.Location = New Point(0, lnPos)
            loUserProp = CType(loDC.GetControl, IUserProperty)
            Dim lnHeight As Integer
            Dim lsError As String = "This Property is hidden"
            Try
                lnHeight = loUserProp.PreferredHeight
            Catch ex As Exception
                lnHeight = 0
                lsError = ex.Message
            End Try
            ' A preview reporting height 0, or throwing, is replaced by a null preview that shows
            ' why: the hidden-property text or the exception message.
            If lnHeight = 0 Then
                loDC.Init(GetType(ucNullUserProperty))
                Dim loNull As ucNullUserProperty = CType(loDC.GetControl, ucNullUserProperty)
                loNull.Text = lsError
                loUserProp = CType(loDC.GetControl, IUserProperty)
                lnHeight = loUserProp.PreferredHeight
            End If
            loDC.Height = lnHeight + ucDesignControl.Margin * 2
            lnPos += loDC.Height + 1
        Next
        voPropControls.Height = lnPos
    End Sub


    ''' <summary>
    ''' The preview is re-initialized so it shows the new description; the relayout waits for the
    ''' timer. Finally resumes layout even on the error path's Exit Sub.
    ''' </summary>
    Private Sub txtPropertyDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPropertyDesc.TextChanged
        Try
            Dim loCurProperty As VarDefinition = Me.poGetCurProperty
            Me.pnlPropertiesControlsMain.SuspendLayout()
            loCurProperty.Description = Me.txtPropertyDesc.Text
            Me.moCurrentPropertyControl.Init(loCurProperty)
            Me.mbPropReposition = True
        Catch ex As Exception
            modError.ShowError(ex, "")
            Exit Sub
        Finally
            Me.pnlPropertiesControlsMain.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Clears everything in the custom panel, whether editor, error label or linked label; setting
    ''' moPropDesignEdit to Nothing also detaches its DataChanged handler.
    ''' </summary>
    Private Sub pUnloadPropDesignEditControl()
        Do While Me.pnlPropertyCustom.Controls.Count > 0
            modMainGUI.RemoveControlFromParent(Me.pnlPropertyCustom.Controls(0), True)
        Loop
        Me.moPropDesignEdit = Nothing
        Me.moPropDesignEditCont = Nothing
    End Sub
    ''' <summary>
    ''' Leaving a frame flushes a pending rebuild right away instead of waiting for the timer.
    ''' </summary>
    Private Sub ucUserPropDesign_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.pRefreshControlsIfRequired()
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the drag-over highlight is reset, so a frame that is already selected stays selected.
    ''' </summary>
    Private Sub ucUserPropDesign_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim loTemp As ucDesignControl = CType(sender, ucDesignControl)
            If loTemp.Selected = ucDesignControl.SelectionType.DragOver Then
                CType(sender, ucDesignControl).Selected = ucDesignControl.SelectionType.NotSelected
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reordering happens only in list mode. Both Tags are 1-based positions from the last rebuild.
    ''' The dragged definition moves one step at a time until it reaches the target's index:
    ''' dragging 5 onto 2 calls MoveUp three times (5 to 4, 3, 2). The rebuild then reselects it by
    ''' name.
    ''' </summary>
    Private Sub ucUserPropDesign_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim lnDroppedIntoIndex As Integer
            Dim loTemp As ucDesignControl = CType(sender, ucDesignControl)
            If loTemp.Selected = ucDesignControl.SelectionType.DragOver Then
                CType(sender, ucDesignControl).Selected = ucDesignControl.SelectionType.NotSelected
            End If
            Dim loDragProp As clsDragProperty = Me.poDragData(sender, e)
            If loDragProp Is Nothing Then Exit Sub
            If Me.moProperties Is Nothing Then Exit Sub
            Dim loDragControl As ucDesignControl = loDragProp.DesignControl
            Dim loVarDrag As VarDefinition = moProperties.Item(CInt(Val(loDragControl.Tag)))
            Dim loVarDropped As VarDefinition = moProperties.Item(CInt(Val(loTemp.Tag)))
            lnDroppedIntoIndex = loVarDropped.Index
            While loVarDrag.Index <> lnDroppedIntoIndex
                If loVarDrag.Index > lnDroppedIntoIndex Then
                    loVarDrag.MoveUp()
                Else
                    loVarDrag.MoveDown()
                End If
            End While
            Me.pLoadPropertyControls(loVarDrag.Name)

        Catch ex As Exception
            modError.ShowError(ex, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Accepts only property drags coming from another frame, and marks the target frame with the
    ''' drag-over highlight.
    ''' </summary>
    Private Sub ucUserPropDesign_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim loDragProp As clsDragProperty = Me.poDragData(sender, e)
            If loDragProp Is Nothing Then Exit Sub
            e.Effect = DragDropEffects.Move
            CType(sender, ucDesignControl).Selected = ucDesignControl.SelectionType.DragOver
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Auto-scrolls while the pointer is within 15 pixels of the main panel's top or bottom edge,
    ''' by a fifth of the distance to that edge. Pointer Y 10 scrolls up 2 pixels; in a
    ''' 200-pixel-high panel, Y 190 scrolls down 2.
    ''' </summary>
    Private Sub ucUserPropDesign_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim loDragProp As clsDragProperty = Me.poDragData(sender, e)
            If loDragProp Is Nothing Then Exit Sub
            e.Effect = DragDropEffects.Move
            Dim loControl As ucDesignControl = CType(sender, ucDesignControl)
            Dim loPos As Point = Me.pnlPropertiesControlsMain.PointToClient(New Point(e.X, e.Y))
            If loPos.Y < 15 Then
                pScrollMainPanel(CInt(-loPos.Y / 5))
            ElseIf loPos.Y - Me.pnlPropertiesControlsMain.Height > -15 Then
                pScrollMainPanel(CInt(-(loPos.Y - Me.pnlPropertiesControlsMain.Height) / 5))
            End If
            loControl = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds vnScrollDown to the current offset: reading (0,-100) with a delta of 2 assigns (0,102).
    ''' </summary>
    Private Sub pScrollMainPanel(ByVal vnScrollDown As Integer)
        Dim loPos As Point = Me.pnlPropertiesControlsMain.AutoScrollPosition
        Me.pnlPropertiesControlsMain.AutoScrollPosition = New Point(-loPos.X, -loPos.Y + vnScrollDown)
    End Sub
    ''' <summary>
    ''' Returns Nothing when the data holds no clsDragProperty or when the dragged frame is the
    ''' sender itself, so a frame never accepts a drop onto itself.
    ''' </summary>
    Private Function poDragData(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.DragEventArgs) As clsDragProperty
        If e.Data.GetDataPresent(GetType(clsDragProperty)) Then
            Dim loDragData As clsDragProperty = CType(e.Data.GetData(GetType(clsDragProperty)), clsDragProperty)
            If loDragData.DesignControl IsNot sender Then Return loDragData
        End If
        Return Nothing
    End Function

    Private Sub ucUserPropDesign_Select(ByVal sender As Object)
        Try
            Me.pSelectControl(CInt(CType(sender, Control).Tag))
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reselecting the current frame while an editor is loaded skips the editor reload; any other
    ''' selection unloads and reloads it. Only the frame whose Tag matches is marked selected. If
    ''' none matches, moCurrentPropertyControl stays Nothing and mnCurProperty keeps its old value.
    ''' </summary>
    Private Sub pSelectControl(ByVal vnSelectedItem As Integer)
        Dim lbDoSelect As Boolean = True
        Dim lbReloadDataTypeControl As Boolean
        Dim loCont As Control
        Dim lbSelected As Boolean
        Dim loCurProperty As VarDefinition = Nothing
        If Me.mnCurProperty = vnSelectedItem AndAlso Not Me.moCurrentPropertyControl Is Nothing Then
            lbDoSelect = Me.moPropDesignEditCont Is Nothing
        End If

        lbReloadDataTypeControl = lbDoSelect
        Me.moCurrentPropertyControl = Nothing
        For Each loCont In Me.mcolPropertyControls
            lbSelected = loCont.Tag = vnSelectedItem
            CType(loCont, ucDesignControl).Selected = IIf(lbSelected, ucDesignControl.SelectionType.Selected, ucDesignControl.SelectionType.NotSelected)
            If lbSelected Then
                Me.mnCurProperty = loCont.Tag
                Me.moCurrentPropertyControl = CType(CType(loCont, ucDesignControl).GetControl, IUserProperty)
                ' Reassigning the WithEvents field moves the BeforeRequiredPropertyAutoAdd handler
                ' to the newly selected definition.
                Me.moCurrentProperty = Me.poGetCurProperty
            End If
        Next
        Me.pShowPropertyData()
        If lbReloadDataTypeControl Then
            Me.pUnloadPropDesignEditControl()

            Me.pLoadPropertyDesignEditControl()
        End If
        ' With no current definition, the menu and auto-load panels are simply left as they are.
        Try
            loCurProperty = Me.poGetCurProperty
            Me.pShowOnMenuSelection(loCurProperty, Me.moCurrentPropertyControl)
            Me.pShowAutoLoad(loCurProperty)
        Catch
        End Try
        RaiseEvent evPropertySelected(loCurProperty)
    End Sub

    ''' <summary>
    ''' In single mode only the matching name selects frame 1. In list mode the definition's Index
    ''' is used as the frame Tag. Unknown names are ignored.
    ''' </summary>
    Public Sub SelectProperty(ByVal vsPropertyName As String)
        Dim loVD As VarDefinition
        If Me.moProperties Is Nothing Then
            If Me.moProperty.Name = vsPropertyName Then Me.pSelectControl(1)

        Else
            If Me.moProperties.Count > 0 Then
                loVD = Me.moProperties.Item(vsPropertyName)
                If Not loVD Is Nothing Then Me.pSelectControl(loVD.Index)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The border takes the panel's size plus its offset on each side, so it frames the panel
    ''' evenly: a 200x64 panel at (4,4) gives a 208x72 border.
    ''' </summary>
    Private Sub pnlPropertiesControls_Resize(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles pnlPropertiesControls.Resize
        On Error Resume Next
        Dim loPanel As Panel = CType(sender, Panel)
        With Me.pnlPropertiesControlsBorder
            .Size = New Size(loPanel.Size.Width + loPanel.Left * 2, loPanel.Size.Height + loPanel.Top * 2)
        End With
        loPanel = Nothing
    End Sub

    ''' <summary>
    ''' Linked definitions are left unchanged; otherwise the options panel follows the check box.
    ''' </summary>
    Private Sub chkOnMenu_CheckedChanged(ByVal sender As Object, _
                                         ByVal e As System.EventArgs) Handles chkOnMenu.CheckedChanged
        Try
            Dim loVarDef As VarDefinition = Me.poGetCurProperty
            If Not TypeOf loVarDef Is VarDefinitionLinked Then
                loVarDef.OnMenu = Me.chkOnMenu.Checked
                Me.pnlOnMenuOptions.Visible = Me.chkOnMenu.Checked
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' A snapshot taken before the dialog lets a cancelled dialog undo every change to the
    ''' definition's menu position; a definition without a menu item returns before the dialog
    ''' opens.
    ''' </summary>
    Private Sub cmdOnMenu_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles cmdOnMenu.Click

        Dim loFrm As New frmMenuPosition
        Try
            Dim loVarDef As VarDefinition = Me.poGetCurProperty
            Dim loSnap As ProjectSnapShot = moUndo.GetSnapShot(loVarDef)
            loSnap.Validate("Edit Menu Position for Property '" & loVarDef.Name & "'", True)
            Dim loPos As MenuPosition = loVarDef.OnMenuItem
            If loPos Is Nothing Then Exit Sub
            If Not loFrm.EditMenu(Me.ParentForm, loPos, loVarDef.Description, loVarDef.VarDefinitions.Template.IsRootTemplate) Then
                Me.moUndo.Undo(loSnap)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Single mode ignores mnCurProperty; list mode indexes moProperties by it.
    ''' </summary>
    Private Function poGetCurProperty() As VarDefinition
        If Me.moProperties Is Nothing Then
            Return moProperty
        Else
            Return Me.moProperties.Item(Me.mnCurProperty)
        End If
    End Function

    Private Sub chkAutoLoad_CheckedChanged(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles chkAutoLoad.CheckedChanged
        Try
            Dim loVarDef As VarDefinition = Me.poGetCurProperty
            If loVarDef.IsPredefinedProjectProperty Then
                loVarDef.AutoLoadOnLibraryLoad = Me.chkAutoLoad.Checked
            End If

        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' When the Name setter throws, focus stays in the box through e.Cancel, the text is selected
    ''' and the message is shown next to it.
    ''' </summary>
    Private Sub txtPropertyName_Validating(ByVal sender As Object, _
                                           ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPropertyName.Validating
        Dim loVarDef As VarDefinition
        Try
            loVarDef = Me.poGetCurProperty
            ' With no property shown there is no name to check (a closing form validates every box).
            If loVarDef IsNot Nothing AndAlso loVarDef.Name <> Me.txtPropertyName.Text Then
                loVarDef.Name = Me.txtPropertyName.Text
                RaiseEvent evPropertyNameChanged(Me, EventArgs.Empty)
                RaiseEvent evPropertyEdited(Me, New PropertiesEditedArgs("Editing " & psTemplateDesc(Me.moTemplate)))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.txtPropertyName.SelectAll()
            Me.ErrorProvider1.SetError(txtPropertyName, ex.Message)
        End Try

    End Sub

    Private Sub txtPropertyName_Validated(ByVal sender As Object, _
                                         ByVal e As System.EventArgs) Handles txtPropertyName.Validated
        Me.ErrorProvider1.SetError(txtPropertyName, "")
    End Sub

    ''' <summary>
    ''' Yes lets the engine add the required project property reference; No cancels it.
    ''' </summary>
    Private Sub moCurrentProperty_BeforeRequiredPropertyAutoAdd(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinition.VarDefArgs) Handles moCurrentProperty.BeforeRequiredPropertyAutoAdd
        Try
            Dim lsMsg As String = "The Property '" & e.VarDef.Name & "' is not yet referenced by this Script Template as a 'Required Project Property'." & vbCrLf & vbCrLf & "Do you wish to add a reference to this Project Property? (recommended)"
            Select Case MessageBox.Show(lsMsg, "Add as a Required Project Property", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case Windows.Forms.DialogResult.Yes
                    e.Cancel = False
                Case Windows.Forms.DialogResult.No
                    e.Cancel = True
            End Select
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Public ReadOnly Property DataType() As String
        Get
            Return Me.msType
        End Get
    End Property

    ''' <summary>
    ''' Attached through Handles, so it also runs when the type is set from code. evDataTypeChanged
    ''' is raised only when a non-empty type differs from msType; an empty selection leaves msType
    ''' as it was, and any exception is discarded.
    ''' </summary>
    Private Sub ucSelDataType_SelectedValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucSelDataType.SelectedValueChanged
        Try
            Dim lsType As String = Me.ucSelDataType.SelectedType

            If lsType <> "" Then
                Dim loParser As ParserBaseClass = Me.moDoc.Finder.Item(FindObjectType.fotParser, lsType)
                If Me.msType <> lsType Then
                    Me.msType = lsType
                    RaiseEvent evDataTypeChanged(Me, EventArgs.Empty)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
