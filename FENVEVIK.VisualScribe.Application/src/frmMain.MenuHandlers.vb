' Routes the main MDI form's menu, toolbar, library-list, property-grid and undo events to shared
' helper routines, with most handlers catching exceptions and passing them to ShowError. Project
' changes are bracketed by undo snapshots: a snapshot is taken from moUndo before the change and
' Validate is called afterwards with an action name, or moUndo is cleared where a change cannot be
' undone. Undo state comes back through moUndo events, which refresh the Undo button and menu
' text, reselect grid elements and reinitialise the library list. The panel handlers animate
' widths and keep splitters in step with panel visibility. The right panel's visibility is
' deferred through tmrHide, with the wanted state held in pnlRight.Tag.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Utility.Utilities
Imports FENVEVIK.VisualScribe.Overlay

Partial Friend Class frmMain
    Inherits PositionSavableForm


    '*************************
    '*** listbox

    Private Sub ucLibList_evLibraryEvent(ByVal sender As Object, ByVal voLibrary As Library, ByVal vnEventType As ucLibraryList.LibListEventType) Handles ucLibList.evLibraryEvent
        ' Dispatches on the library-list event type. A BadLicenceException from any branch leads
        ' to the purchase prompt instead of the generic error box; VB tests Catch clauses in
        ' order, so that clause must stay ahead of the general one.
        Try
            Dim lnResp As MsgBoxResult
            Dim lbBasicAllowed As Boolean

            Dim loEditMapSelection As frmEditMap

            Select Case vnEventType
                Case ucLibraryList.LibListEventType.LibrarySelected
                    ' Selecting a library shows it in the property grid through a
                    ' clsLibraryPropertiesRW wrapper; edits made there raise
                    ' prgNode_PropertyValueChanged further down.
                    prgNode.SelectedObject = New clsLibraryPropertiesRW(voLibrary)

                Case ucLibraryList.LibListEventType.EditOutputMap

                    loEditMapSelection = New frmEditMap

                    lbBasicAllowed =
                        (voLibrary.Document.Libraries.Count = 1) AndAlso _
                        (voLibrary.Document.Libraries.Item(1).Templates.Count = 0)
                    lbBasicAllowed = True

                    ' The snapshot is taken before the dialog opens, so it holds the output map as
                    ' it was. Validate is called with "Editing Output Map" only when the dialog
                    ' reports Changed.
                    Dim loSnapshot As ProjectSnapShot
                    loSnapshot = moUndo.GetSnapShot(voLibrary)

                    loEditMapSelection.InitForm(voLibrary.OutputMap, lbBasicAllowed)
                    ' ShowDialog is modal, so Changed is read only after the user has closed the
                    ' dialog.
                    loEditMapSelection.ShowDialog(Me)

                    If loEditMapSelection.Changed Then loSnapshot.Validate("Editing Output Map", False)


                Case ucLibraryList.LibListEventType.EditRefName
                    Dim lsMessage As String
                    Dim lsLibName As String
                    Dim lsInputLib As String

                    ' Renaming breaks references from existing projects and is not undoable, so a
                    ' critical-style OK/Cancel confirmation comes before the prompt for the new
                    ' name.
                    lsMessage = "The Library Reference Name is the unique name by which a project refers to" & vbNewLine & _
                                "a library.  Changing the Library Reference Name will mean that existing Projects" & vbNewLine & _
                                "will not be able to find and load this library." & vbNewLine & vbNewLine & _
                                "This action cannot be undone." & vbNewLine & vbNewLine & _
                                "Are you sure you want to proceed?"
                    ' Adding the two style flags gives an Integer, so CType casts the sum back to
                    ' MsgBoxStyle.
                    lnResp = modMainGUI.MsgBox(lsMessage, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, MsgBoxStyle), "Edit Library Reference Name")

                    If lnResp = MsgBoxResult.Ok Then
                        lsLibName = voLibrary.Name
                        lsInputLib = InputBox("Enter the new Library Reference Name for this Library", "New Reference Name", voLibrary.Name)

                        ' InputBox returns an empty string on Cancel. Empty input and an unchanged
                        ' name both fall through with no action; only a different, non-empty name
                        ' is applied.
                        If lsInputLib = "" Then
                        ElseIf lsInputLib = voLibrary.Name Then
                        Else
                            voLibrary.Name = lsInputLib
                            ' The undo history is cleared rather than snapshotted, because the
                            ' rename is declared non-undoable. lsLibName kept the old name, so the
                            ' tree branch keyed by that name can still be found and refreshed.
                            moUndo.Clear()
                            ucLibList.RefreshBranch(TreeNodeTag.NodeType.Library, lsLibName, "")
                        End If

                    Else
                        'Do nothing
                    End If

                Case ucLibraryList.LibListEventType.RemoveFromProject
                    Dim lsMessage As String

                    ' The action name is built before the removal and passed to Validate once the
                    ' removal has happened, e.g. "Removing Library 'Core'" for a library named
                    ' Core.
                    lsMessage = "Removing Library '" & voLibrary.Name & "'"

                    ' The document's internal library cannot be removed; choosing Remove on it
                    ' does nothing and shows no message.
                    If voLibrary Is voLibrary.Document.Libraries.InternalLibrary Then
                    Else
                        If modMainGUI.MsgBox("Choose OK to remove the Library from the Project", MsgBoxStyle.OkCancel, Nothing) = MsgBoxResult.Ok Then
                            Dim loSnapshot As ProjectSnapShot
                            ' The whole document is snapshotted rather than the library alone,
                            ' because removal changes the document's Libraries collection. The
                            ' Libraries branch is then rebuilt so the removed entry disappears
                            ' from the tree.
                            loSnapshot = moUndo.GetSnapShot(voLibrary.Document)
                            voLibrary.Document.Libraries.Remove(voLibrary.Name)
                            loSnapshot.Validate(lsMessage, False)
                            ucLibList.RefreshBranch(TreeNodeTag.NodeType.Libraries, "", "")
                        End If
                    End If

                Case ucLibraryList.LibListEventType.Save
                    ' pSaveScripts runs before any file is written, the same order used by
                    ' generation, MDI activation and the close check. The internal library is
                    ' saved through pSaveClick, the same path as the Save toolbar button, and any
                    ' other library through pbSaveFile with the library itself. The undo history
                    ' is cleared after either kind of save.
                    pSaveScripts()
                    If voLibrary Is moDoc.Libraries.InternalLibrary Then
                        pSaveClick()
                    Else
                        pbSaveFile(voLibrary)
                    End If
                    moUndo.Clear()
            End Select

        Catch obEx As BadLicenceException
            pPromptForBuy()

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub mnuFileLibs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileLibs.Click
        ' With no open document, a new one from poGetNewDocument is used, so the libraries dialog
        ' always has a document to add references to. The evLibraryAdded handler is attached
        ' before AddReferences is called, so additions made during that call reach
        ' frmLibraries_evLibraryAdded.
        Try
            Dim loDoc As Document
            Dim loLibraries As New frmLibraries
            If moDoc Is Nothing Then
                loDoc = poGetNewDocument()
            Else
                loDoc = moDoc
            End If

            AddHandler loLibraries.evLibraryAdded, AddressOf frmLibraries_evLibraryAdded
            loLibraries.AddReferences(loDoc, Me, ucLibList.ImageList(), moProductIdentity)

            prgNode.SelectedObject = prgNode.SelectedObject 'just to make sure nothing changed in dialog that's selected..

        Catch obEx As Exception
            ShowError(obEx, "")
        Finally
            mfrmLibraries = Nothing
        End Try
    End Sub

    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        Try
            FileClose()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub mfrmLibraries_LibrariesChanged(ByVal sender As Object) Handles mfrmLibraries.LibrariesChanged
        ' A LibrariesChanged event from the form held in mfrmLibraries rebuilds the whole
        ' Libraries branch of the tree.
        Try
            ucLibList.RefreshBranch(TreeNodeTag.NodeType.Libraries, "", "")
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    '**********************
    '*** Property Grid

    Private Sub prgNode_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles prgNode.PropertyValueChanged
        Try
            ' Select Case True runs the first Case whose condition is True and serves as a type or
            ' identity switch throughout this file. Here only library-property edits act: a
            ' library name shown in the tree may have changed, so the Libraries branch is rebuilt.
            Select Case True
                Case TypeOf prgNode.SelectedObject Is clsLibraryProperties
                    ucLibList.RefreshBranch(TreeNodeTag.NodeType.Libraries, "", "")
            End Select
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    '**********************
    '*** File

    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        Try
            pFileNew()

        Catch obEx As Exception
            ShowError(obEx, "")

        End Try
    End Sub

    Private Sub mnuProjectProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProjectProperties.Click, mnuProjectPropertiesAll.Click
        Try
            pEditProjectProperties()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub pEditProjectProperties()
        Dim loEditProperty As New frmEditProperty
        ' Both Project Properties menu items come here. The dialog receives the document element,
        ' moUndo and the library list's image list. It needs moDoc to be set; with no document,
        ' reading moDoc.DocumentElement throws and the calling handler shows the error.
        loEditProperty.EditProperties(moDoc.DocumentElement, Me, True, moUndo, ucLibList.ImageList)
    End Sub

    Private Sub mnuProjectGenerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGenerateGenerate.Click
        ' HourGlassCursor stores the previous cursor in loCurs. RestoreCursor sits after the Try
        ' block, so the cursor is restored both on success and after an error has been shown.
        Dim loCurs As Cursor = Nothing
        Try
            modMainGUI.HourGlassCursor(loCurs, Me)

            pSaveScripts()
            pGenerate(Nothing)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
        modMainGUI.RestoreCursor(loCurs, Me)
    End Sub

    Private Sub pGenerateClick()
        ' Shared by both toolbars and kept in the same order as the Generate menu item (scripts
        ' saved, then generation). No cursor handling is done here because the toolbar handlers
        ' already set the hourglass.
        pSaveScripts()
        pGenerate(Nothing)
    End Sub

    '********************
    '*** Command buttons

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            trvMessages.Nodes.Clear()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    '*******************
    '*** MDI Management

    Private Sub mnuWindowCascade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowCascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub mnuWindowHoriz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowHoriz.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub mnuWindowVert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowVert.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        ' Runs on each change of active child, including when none is left. The previous undo form
        ' is dropped first. If the new child implements IUndoForm, it creates a snapshot from
        ' moUndo as soon as it becomes active. pCheckPropertiesVisible then schedules the right
        ' panel's state for the new child.
        Try
            pSaveScripts() 'save current script (if applicable)
            pEnableToolbarButtons()

            moCurUndoForm = Nothing
            If Not Me.ActiveMdiChild Is Nothing Then
                If TypeOf Me.ActiveMdiChild Is IUndoForm Then
                    moCurUndoForm = CType(Me.ActiveMdiChild, IUndoForm)
                    moCurUndoForm.CreateSnapshot(moUndo)
                End If
            End If

            pCheckPropertiesVisible(Me.ActiveMdiChild)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub MdiClient_ControlRemoved(ByVal sender As Object, ByVal e As ControlEventArgs)
        ' Reruns the activation handler when the removed control is not the active child, so the
        ' zoom buttons, moCurUndoForm and the right panel follow the child that remains.
        If Not Me.ActiveMdiChild Is e.Control Then frmMain_MdiChildActivate(Me, EventArgs.Empty)
    End Sub

    Private Sub moUndo_SnapShotRolledBack(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.UndoEventArgs) Handles moUndo.SnapShotRolledBack
        Try
            ' Rolling back a library, template or document snapshot sets mbReinitTemplates; any
            ' other snapshot type leaves the flag as it was.
            Select Case e.SnapShot.Info.Type
                Case SnapShotType.Library, SnapShotType.Template, SnapShotType.Document
                    mbReinitTemplates = True
            End Select
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub cmdTemplatesShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTemplatesShow.Click
        Try
            Dim i As Integer
            Dim lnWidth As Integer

            ' Layout of the active child and the message panel is suspended during the animation,
            ' so only pnlLeft re-lays out on each step.
            If Not Me.ActiveMdiChild Is Nothing Then Me.ActiveMdiChild.SuspendLayout()
            If pnlMessageHistory.Visible Then pnlMessageHistory.SuspendLayout()

            lnWidth = pnlLeft.Width
            pnlLeft.Width = 0
            pnlLeft.Visible = True

            pnlShowTemplatesContainer.Visible = False

            ' The panel grows from 0 in steps of 30, with DoEvents repainting after each step. A
            ' 200-pixel panel passes through 0, 30, ... 180, because the loop stops at the last
            ' step not above the target, and is then set to exactly 200.
            For i = 0 To lnWidth Step 30
                pnlLeft.Width = i
                System.Windows.Forms.Application.DoEvents()
            Next
            pnlLeft.Width = lnWidth

            If pnlMessageHistory.Visible Then pnlMessageHistory.ResumeLayout()
            If Not Me.ActiveMdiChild Is Nothing Then Me.ActiveMdiChild.ResumeLayout(True)
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub cmdTemplatesHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTemplatesHide.Click
        Try
            Dim liWidth As Integer
            Dim i As Integer


            ' The current width is kept so it can be restored once the panel is hidden.
            liWidth = pnlLeft.Width
            If Not Me.ActiveMdiChild Is Nothing Then Me.ActiveMdiChild.SuspendLayout()
            If pnlMessageHistory.Visible Then pnlMessageHistory.SuspendLayout()

            ' The panel shrinks in steps of 30 but never below 5: a width of 200 gives 200, 170,
            ' 140, 110, 80, 50, 20. It is then hidden and set back to 200, so the next Show
            ' animates up to the same width, and pnlShowTemplatesContainer is shown as the way
            ' back.
            For i = liWidth To 5 Step -30
                pnlLeft.Width = i
                System.Windows.Forms.Application.DoEvents()
            Next

            pnlLeft.Visible = False

            pnlLeft.Width = liWidth

            pnlShowTemplatesContainer.Visible = True

            If pnlMessageHistory.Visible Then pnlMessageHistory.ResumeLayout()
            If Not Me.ActiveMdiChild Is Nothing Then Me.ActiveMdiChild.ResumeLayout(True)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub


    Private Sub pnlLeft_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeft.VisibleChanged
        ' Errors from the splitter updates are ignored. With WinForms docking, z-order decides
        ' docking order, so BringToFront keeps the splitter placed beside its panel.
        On Error Resume Next
        Me.splitMDILeft.Visible = pnlLeft.Visible
        Me.splitMDILeft.BringToFront()
    End Sub

    Private Sub pCheckPropertiesVisible(ByVal frmActive As System.Windows.Forms.Form)
        ' pnlRight is not shown or hidden here. The wanted visibility goes into its Tag, and
        ' tmrHide applies it on its next tick. Only frmElements children want the right panel;
        ' both branches start the timer.
        If TypeOf frmActive Is frmElements Then
            pnlRight.Tag = True
            tmrHide.Enabled = True
        Else
            pnlRight.Tag = False
            tmrHide.Enabled = True
        End If
    End Sub

    Private Sub pnlRight_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRight.VisibleChanged
        On Error Resume Next
        Me.splitDMIRight.Visible = pnlRight.Visible
        Me.splitDMIRight.BringToFront()
        ' While the properties panel is expanded, pnlPropertiesTop follows the right panel's
        ' visibility.
        If mbPropertiesExpanded Then pnlPropertiesTop.Visible = pnlRight.Visible
    End Sub

    Private Sub tmrHide_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrHide.Tick
        On Error Resume Next
        ' The timer acts once: it disables itself, then pnlRight takes the Boolean held in Tag.
        ' CBool of a Tag that is Nothing gives False.
        Me.tmrHide.Enabled = False
        pnlRight.Visible = CBool(pnlRight.Tag)
    End Sub

    Private Sub cmdPropertiesExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPropertiesExpand.Click
        Try
            pPropertiesExpand()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub pPropertiesExpand()
        ' Moves pnlProperties out of its current parent into pnlPropertiesTop and fills it. The
        ' height is copied first, so the top panel opens at the size pnlProperties had.
        ' mbPropertiesExpanded records the state that pnlRight_VisibleChanged reads.
        ' pnlPropertiesTop is shown only if the right panel is visible.
        Me.SuspendLayout()
        pnlPropertiesTop.Height = pnlProperties.Height
        modMainGUI.RemoveControlFromParent(pnlProperties, False)
        pnlPropertiesTop.Controls.Add(pnlProperties)
        pnlProperties.Dock = DockStyle.Fill

        prgNode.BringToFront()
        pnlPropertiesTop.BringToFront()

        If pnlRight.Visible Then pnlPropertiesTop.Visible = True
        cmdPropertiesExpand.Visible = False
        cmdPropertiesRestore.Visible = True
        Me.splitMDILeft.BringToFront()
        mbPropertiesExpanded = True
        Me.ResumeLayout(True)
    End Sub

    Private Sub cmdPropertiesRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPropertiesRestore.Click
        Try
            ' Moves pnlProperties back into pnlRight, docked at the top with pnlPropertiesTop's
            ' height, then hides the top panel and swaps the Expand and Restore buttons. The
            ' BringToFront calls that follow re-establish the docking order of the grid, the data
            ' panel and the left splitter.
            Me.SuspendLayout()
            modMainGUI.RemoveControlFromParent(pnlProperties, False)
            pnlPropertiesTop.Height = pnlProperties.Height
            modMainGUI.RemoveControlFromParent(pnlProperties, False)
            pnlProperties.Dock = DockStyle.Top
            pnlProperties.Height = pnlPropertiesTop.Height
            pnlRight.Controls.Add(pnlProperties)
            pnlPropertiesTop.Visible = False
            cmdPropertiesExpand.Visible = True
            cmdPropertiesRestore.Visible = False
            prgNode.BringToFront()
            pnlPropertiesTop.BringToFront()
            pnlData.BringToFront()
            mbPropertiesExpanded = False
            Me.splitMDILeft.BringToFront()
            Me.ResumeLayout(True)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub pnlPropertiesTop_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPropertiesTop.VisibleChanged
        On Error Resume Next
        ' Exactly one of splitPropertiesTop and splitUnderProperties is visible at a time,
        ' depending on whether pnlPropertiesTop is shown. The bring-to-front order sets which
        ' control docks next to which.
        splitPropertiesTop.Visible = pnlPropertiesTop.Visible
        splitUnderProperties.Visible = Not pnlPropertiesTop.Visible
        splitUnderProperties.BringToFront()
        pnlData.BringToFront()
        splitPropertiesTop.BringToFront()
    End Sub

    Private Sub tlbMain_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonDropDown

        Try
            ' Handles the drop-down arrows on the older toolbar. The undo popup is placed 144
            ' pixels from the toolbar's left edge, just under it, in screen coordinates. The While
            ' loop pumps messages until the popup stops reporting Loaded, so the non-modal Show
            ' blocks here like a modal call while the popup still handles input.
            Select Case True
                Case e.Button Is tbCustomMenu
                    pShowCustomMenu()

                Case e.Button Is tbUndo
                    Dim loUndoList As frmUndoPopup
                    Dim lopoint As Point

                    loUndoList = New frmUndoPopup
                    lopoint = tlbMain.PointToScreen(New Point(144, tlbMain.Height - 2))
                    loUndoList.Init(moUndo)
                    loUndoList.Location = lopoint
                    loUndoList.Show()

                    While loUndoList.Loaded
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    loUndoList = Nothing
            End Select

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub pShowCustomMenu()
        pShowCustomMenuItems()
        ' The menu is shown under the tool strip at x 210, but only when pShowCustomMenuItems
        ' leaves moCustomMenu set.
        If Not moCustomMenu Is Nothing Then moCustomMenu.Show(Me.tlsMain, New Point(210, tlsMain.Height))
    End Sub

    Private Sub pDefaultUndo()
        Try
            Dim loDefaultUndo As ProjectSnapShot

            ' DefaultUndo is Nothing when there is nothing to undo, and the call then does
            ' nothing.
            loDefaultUndo = moUndo.DefaultUndo
            If Not loDefaultUndo Is Nothing Then moUndo.Undo(loDefaultUndo)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Dim loForm As frmElements
        Dim loCurs As Cursor = Nothing

        Try
            ' The handler detaches itself from ButtonClick while it works, so clicks delivered in
            ' the meantime (for example during a DoEvents loop) do not start it again. It is
            ' reattached outside the Try block, so it is restored after an error too.
            RemoveHandler tlbMain.ButtonClick, AddressOf tlbMain_ButtonClick
            modMainGUI.HourGlassCursor(loCurs, Me)

            Select Case True
                Case e.Button Is tbUndo
                    pDefaultUndo()

                Case e.Button Is tbNew
                    pFileNew()

                Case e.Button Is tbAddRemoveLib
                    pAddRemoveLib()

                Case e.Button Is tbGenerate
                    pGenerateClick()

                Case e.Button Is tbOpen
                    pFileOpenClick()

                Case e.Button Is tbSave
                    pSaveClick()

                Case e.Button Is tbSaveAll
                    pSaveAllClick()

                ' Zoom acts only when the active child is a frmElements; for any other child, or
                ' no child, the buttons do nothing.
                Case e.Button Is tbZoomIn, e.Button Is tbZoomOut
                    If Not Me.ActiveMdiChild Is Nothing AndAlso _
                       TypeOf Me.ActiveMdiChild Is frmElements Then

                        loForm = CType(Me.ActiveMdiChild, frmElements)
                        If e.Button Is tbZoomOut Then
                            loForm.ZoomOut()
                        Else
                            loForm.ZoomIn()
                        End If
                    End If

                Case e.Button Is tbCustomMenu
                    pShowCustomMenu()
            End Select

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
        modMainGUI.RestoreCursor(loCurs, Me)

        AddHandler tlbMain.ButtonClick, AddressOf tlbMain_ButtonClick
    End Sub

    '*************************
    '*** New GUI

    Private Sub ToolStrip_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNew.Click, tsbOpen.Click, tsbSave.Click, tsbSaveAll.Click, tsbAddLibrary.Click, tsbGenerate.Click, tsbZoomIn.Click, tsbZoomOut.Click, tsbUndo.ButtonClick, tsbProperties.Click
        Dim loForm As frmElements
        Dim loCurs As Cursor = Nothing

        ' ToolStrip counterpart of tlbMain_ButtonClick, keyed by sender instead of e.Button, with
        ' the same actions. tsbProperties opens the custom menu. tsbUndo's ButtonClick, its button
        ' part, runs the default undo, while its arrow is handled by the drop-down handlers below.
        Try
            modMainGUI.HourGlassCursor(loCurs, Me)

            Select Case True
                Case sender Is tsbUndo
                    pDefaultUndo()

                Case sender Is tsbNew
                    pFileNew()

                Case sender Is tsbAddLibrary
                    pAddRemoveLib()

                Case sender Is tsbGenerate
                    pGenerateClick()

                Case sender Is tsbOpen
                    pFileOpenClick()

                Case sender Is tsbSave
                    pSaveClick()

                Case sender Is tsbSaveAll
                    pSaveAllClick()

                Case sender Is tsbZoomIn, sender Is tsbZoomOut
                    If Not Me.ActiveMdiChild Is Nothing AndAlso _
                       TypeOf Me.ActiveMdiChild Is frmElements Then

                        loForm = CType(Me.ActiveMdiChild, frmElements)
                        If sender Is tsbZoomOut Then
                            loForm.ZoomOut()
                        Else
                            loForm.ZoomIn()
                        End If
                    End If

                Case sender Is tsbProperties
                    pShowCustomMenu()
            End Select

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
        modMainGUI.RestoreCursor(loCurs, Me)
    End Sub

    Private Sub tsbUndo_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUndo.DropDownOpening
        ' Shows the undo list under the tool strip at x 136 and pumps messages until the popup
        ' closes, the same way as the older toolbar.
        Try
            Dim loUndoList As frmUndoPopup
            Dim lopoint As Point

            loUndoList = New frmUndoPopup
            lopoint = tlsMain.PointToScreen(New Point(136, tlsMain.Height))
            loUndoList.Init(moUndo)
            loUndoList.Location = lopoint
            loUndoList.Show()

            While loUndoList.Loaded
                System.Windows.Forms.Application.DoEvents()
            End While
            loUndoList = Nothing

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub ToolStrip_ButtonDropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUndo.DropDownOpened, tsbProperties.DropDownOpened
        ' Runs once a drop-down has opened: tsbProperties opens the custom menu, and tsbUndo
        ' places an undo popup at x 134, 2 pixels above the strip's bottom edge, then waits on
        ' Loaded as above.
        Try
            Select Case True
                Case sender Is tsbProperties
                    pShowCustomMenu()

                Case sender Is tsbUndo
                    Dim loUndoList As frmUndoPopup
                    Dim lopoint As Point

                    loUndoList = New frmUndoPopup
                    lopoint = tlsMain.PointToScreen(New Point(134, tlsMain.Height - 2))
                    loUndoList.Init(moUndo)
                    loUndoList.Location = lopoint
                    loUndoList.Show()

                    While loUndoList.Loaded
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    loUndoList = Nothing
            End Select

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub pEnableToolbarButtons()
        Dim loForm As frmElements
        ' The zoom buttons take CanZoomIn and CanZoomOut from the active frmElements and are
        ' disabled for any other child. In this file they are refreshed from MdiChildActivate.
        If Not Me.ActiveMdiChild Is Nothing AndAlso _
           TypeOf Me.ActiveMdiChild Is frmElements Then
            loForm = CType(Me.ActiveMdiChild, frmElements)
            tsbZoomIn.Enabled = loForm.CanZoomIn
            tsbZoomOut.Enabled = loForm.CanZoomOut
        Else
            tsbZoomIn.Enabled = False
            tsbZoomOut.Enabled = False
        End If
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        Try
            pDefaultUndo()

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub mnuEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Popup
        ' Under Mono the Edit menu shown beside a work area is a merged copy, so its Undo item is the
        ' one that takes the state.
        momnuUndoNew = CType(sender, MenuItem).MenuItems(mnuEditUndo.Index)
        If Not moUndo Is Nothing Then moUndo_ValidCountChanged(moUndo, EventArgs.Empty)
    End Sub

    Private Sub moUndo_ValidCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.ValidCountChanged
        Try
            ' DefaultUndo is read only when ValidCount is above zero.
            ' Read back, Enabled is also False while a dialog disables this form (Mono), so the
            ' count decides.
            tsbUndo.Enabled = (moUndo.ValidCount > 0)
            momnuUndoNew.Enabled = (moUndo.ValidCount > 0) 'added to right-click menu
            If moUndo.ValidCount > 0 Then
                Dim lsAction As String
                lsAction = moUndo.DefaultUndo.ActionName
                momnuUndoNew.Text = "&Undo " & lsAction 'added to right-click menu
                tsbUndo.ToolTipText = "Undo " & lsAction
            Else
                momnuUndoNew.Text = "(Can't Undo)" 'added to right-click menu
                tsbUndo.ToolTipText = momnuUndoNew.Text
            End If

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub moUndo_UndoComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.UndoComplete
        Dim lcolClsElemProperty As ArrayList
        Dim loObject As System.Object

        Try
            'Build list of selected elements
            lcolClsElemProperty = New ArrayList
            If Not prgNode.SelectedObjects Is Nothing Then
                For Each loObject In prgNode.SelectedObjects
                    If TypeOf loObject Is clsElementProperties Then
                        lcolClsElemProperty.Add(CType(loObject, clsElementProperties).Element.Key)
                    End If
                Next
                pSelectElements(CType(lcolClsElemProperty.ToArray(GetType(String)), String()))
            End If
            ucLibList.Init(moDoc)

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    '**React to name change to element.  If name changes, save snapshot

    Private Sub pGetElemNameSnapshot()
        ' moSnapShotElemName holds a name snapshot of the element being tracked, taken before any
        ' edit, so a later name change can be recorded as one undo step.
        If moElemProperties Is Nothing Then
            moSnapShotElemName = Nothing
        Else
            moSnapShotElemName = moUndo.GetSnapShot(moElemProperties, ProjectUndo.ElementSnapShotType.Name)
        End If
    End Sub

    Private Sub prgNode_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles prgNode.SelectedObjectsChanged
        Try
            Select Case True
                Case TypeOf prgNode.SelectedObject Is clsElementProperties
                    Dim lclsProp As clsElementProperties
                    lclsProp = CType(prgNode.SelectedObject, clsElementProperties)
                    ' moElemProperties handles NameChanged, so assigning it attaches that handler
                    ' to the newly selected element and detaches it from the previous one.
                    moElemProperties = lclsProp.Element

                    pGetElemNameSnapshot()
                    lclsProp = Nothing

                Case TypeOf prgNode.SelectedObject Is clsNodeProperties
                    Dim loProp As clsNodeProperties
                    loProp = CType(prgNode.SelectedObject, clsNodeProperties)
                    ' DoEvents before and after pShowData lets pending paint and grid messages run
                    ' around the data display. A node selection leaves moElemProperties and its
                    ' snapshot as they were.
                    System.Windows.Forms.Application.DoEvents()
                    pShowData(loProp.Node.NodeOfElement, loProp.Node.NodeOfVarDef)
                    System.Windows.Forms.Application.DoEvents()
                    loProp = Nothing

                Case Else
                    ' Any other selection stops element tracking, so NameChanged no longer fires
                    ' and no name snapshot is kept.
                    moElemProperties = Nothing

                    If Not moSnapShotElemName Is Nothing Then
                        moSnapShotElemName = Nothing
                    End If

            End Select

        Catch obEx As Exception
            ShowError(obEx, "")

        End Try
    End Sub

    Private Sub moElemProperties_NameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moElemProperties.NameChanged
        ' Each name change validates the pending snapshot as "Editing of Element Name" and then
        ' takes a fresh one. Consecutive renames therefore become separate undo steps, each
        ' restoring the name that came before it.
        moSnapShotElemName.Validate("Editing of Element Name", False)
        moSnapShotElemName = moUndo.GetSnapShot(moElemProperties, ProjectUndo.ElementSnapShotType.Name)
    End Sub

    Private Property pLibSnapshot(ByVal vsLibName As String) As ProjectSnapShot
        Get
            ' Reading a VB Collection by a missing key raises an error, which On Error Resume Next
            ' turns into a Nothing result.
            On Error Resume Next
            pLibSnapshot = CType(mcolSnapShotLibs(vsLibName), ProjectSnapShot)
        End Get
        Set(ByVal Value As ProjectSnapShot)
            ' Any entry under the key is removed first (the error is ignored if there is none) and
            ' then the new one is added, so each library name keeps only its latest snapshot.
            On Error Resume Next
            mcolSnapShotLibs.Remove(vsLibName)
            mcolSnapShotLibs.Add(Value, vsLibName)
        End Set
    End Property

    Private Sub moSnapShotElemName_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShotElemName.BeforeAutoRemove
        Try
            ' When the name snapshot is about to be removed automatically, a new one is taken for
            ' the current element, so name tracking goes on.
            pGetElemNameSnapshot()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Sub mfrmRootElement_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mfrmRootElement.Closing
        Try
            ' Setting Cancel to True keeps the root element form open; pbCheckForSave returns True
            ' when the user cancels a save.
            e.Cancel = pbCheckForSave()
        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

    Private Function pbCheckForSave() As Boolean
        Dim loFileObject As FileObject
        Dim loSaveForm As frmSaveAll
        Dim loSaveItems As Collection

        ' Returns True to cancel the close. When colSaveItems gives Nothing, the close is
        ' cancelled. Otherwise each file object it returns is saved through pbSaveFile, whose True
        ' result means that save was cancelled, and the first such result stops the loop. An empty
        ' collection returns False, and the close goes ahead.
        loSaveForm = New frmSaveAll()
        pSaveScripts()

        loSaveItems = loSaveForm.colSaveItems(moDoc, Me)
        If loSaveItems Is Nothing Then
            Return True
        End If

        For Each loFileObject In loSaveItems
            If pbSaveFile(loFileObject) Then
                Return True 'save was canceled... cancel close
            End If
        Next loFileObject

        Return False 'save completed or skipped... don't cancel this close
    End Function

    Private Sub mfrmRootElement_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmRootElement.Closed
        Try
            ' Runs only after Closing was not cancelled. Clearing mfrmRootElement also detaches
            ' its WithEvents handlers.
            pFileClose() 'reset everything to default
            mfrmRootElement = Nothing

        Catch obEx As Exception
            ShowError(obEx, "")
        End Try
    End Sub

End Class
