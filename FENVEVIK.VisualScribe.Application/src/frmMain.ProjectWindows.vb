' Opening, showing and saving a project in the main window, and building and handling the
' project-property menus. pOpenFile creates the document (moDoc) and its undo tracker (moUndo). It
' then sets up the library list and menus and opens the root element window. Element and template
' windows are reused through lookups: mcolfrmElement for element windows, and a search of
' MdiChildren for template editors. Property menu handlers place an editing control in
' pnlMenuClick and take an undo snapshot before the change. After the change they call Validate on
' the snapshot with a description. The save paths first push open template editors' scripts into
' the model with pSaveScripts, then clear the undo history.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Utility.TreeNodeTag

Partial Friend Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

#Region " Open Project "
    ''' <summary>
    ''' Does nothing unless FileClose returns True. The loop repeats InitOpen until it succeeds.
    ''' Only ItemMissingException is handled here, so any other failure from InitOpen leaves the
    ''' loop without a retry. If the user cancels or picks no library, the exception is handed to
    ''' LogAndThrow.
    ''' </summary>
    Private Sub pOpenFile(ByVal vsFile As String)
        Dim lcolLibs As Collection = Nothing
        If FileClose() Then
            Dim vbLoaded As Boolean = False
            Do While vbLoaded = False
                ' Each attempt starts from a newly created document, a cleared message tree and a
                ' new ProjectUndo bound to that document. Nothing built during a failed InitOpen
                ' is reused by the next try.
                moDoc = poCreateDocWithLicCheck()

                trvMessages.Nodes.Clear()
                moLibraries = moDoc.Libraries()
                moUndo = New ProjectUndo(moDoc)
                Try

                    moDoc.InitOpen(vsFile, lcolLibs, "")
                    moRootElement = moDoc.DocumentElement
                    vbLoaded = True
                Catch exItemMissing As FENVEVIK.VisualScribe.Engine.ItemMissingException
                    Dim vsMsg2 As String
                    Dim vsNew As String
                    ' Picks the prompt by exception subtype. TemplateNotFoundException gets the
                    ' template wording, and every other ItemMissingException gets the generic
                    ' "missing item" wording.
                    Select Case True
                        Case TypeOf exItemMissing Is FENVEVIK.VisualScribe.Engine.TemplateNotFoundException
                            vsMsg2 = "Do you wish to specify an alternate Library that contains the required Template?"
                        Case Else
                            vsMsg2 = "Do you wish to specify an alternate Library that contains the missing item?"
                    End Select
                    If MsgBox(exItemMissing.Message & vbCrLf & vbCrLf & vsMsg2, _
                            MsgBoxStyle.OkCancel, "Template Not Found") = MsgBoxResult.Ok Then
                        Dim ofrmFind As New frmAlsoLoadLibs
                        vsNew = ofrmFind.GetLibrary(Me, ucLibList.ImageList)
                        If vsNew = "" Then
                            LogAndThrow(exItemMissing)
                        End If
                        ' lcolLibs starts as Nothing and is kept across retries. Every library
                        ' the user picks is added to it and passed to each later InitOpen, so
                        ' after two prompts both libraries are offered together.
                        If lcolLibs Is Nothing Then
                            lcolLibs = New Collection
                        End If
                        lcolLibs.Add(vsNew)
                    Else
                        LogAndThrow(exItemMissing)
                    End If
                End Try

            Loop

            ' After a successful open the title is the bare file name plus the product name. For
            ' example, opening C:\proj\a.vsdoc gives "a.vsdoc - " followed by the product name.
            Me.Text = System.IO.Path.GetFileName(vsFile) & " - " & moProductIdentity.ProductName
            pInitListsAndMenus()
            pAddMessageToList("Project " & vsFile & " opened", Document.DocMessageType.dmtInfo)
            pPopulateHelpMenus(moDoc)
            pShowRootElement()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Binds the library list to the current document. The template-management menu is enabled only
    ''' when the licence allows editing libraries.
    ''' </summary>
    Private Sub pInitListsAndMenus()

        ucLibList.Init(moDoc)


        mnuProjectTemplateManage.Enabled = moDoc.LicenceInfo.IsEnabled(LicenceInfo.Mode.EditLibraries)


    End Sub

    ''' <summary>
    ''' Walks the MDI children by index and re-reads UBound on every pass. Closing a form takes it
    ''' out of MdiChildren, so the index is stepped back to avoid skipping the form that moves into
    ''' its slot. A window whose key is the document element's key is kept even when Finder cannot
    ''' find that key.
    ''' </summary>
    Private Sub pRemoveDeletedSubElementForms()
        'If loading a project which no longer 
        'contains the root element then 
        'we need to close all the forms
        Dim i As Integer = 0
        While i <= UBound(Me.MdiChildren)
            Dim ofrm As Form = Me.MdiChildren(i)
            If TypeOf ofrm Is frmElements Then
                Dim ofrmElem As frmElements = ofrm
                Dim oelem As Element = moDoc.Finder.Item(FindObjectType.fotElement, ofrmElem.ElementKey)
                If oelem Is Nothing Then
                    If ofrmElem.ElementKey <> moDoc.DocumentElement.Key Then
                        ofrmElem.Close()
                        i -= 1
                    End If
                End If
            End If
            i += 1
        End While
    End Sub


    ''' <summary>
    ''' Handles list-style custom menu items. It loads the item's IMenuList control into the panel
    ''' and initialises it with the element and property name. It snapshots the whole element and
    ''' then calls Validate with a description. Only after that does it select the clicked text and
    ''' tick that item alone. Finally it calls PropertyDataChanged on the element.
    ''' </summary>
    Private Sub mnuCustomItem_Check(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Try
            ' The sender is cast to MenuItem before the CustomMenuItem test, so this handler
            ' expects to be attached only to menu items.
            Dim vomnu As MenuItem = sender
            Dim loIdentifier As clsCustomMenu.IdentifierItem
            If TypeOf vomnu Is CustomMenuItem Then
                loIdentifier = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)
                Dim vomnuList As IMenuList = loIdentifier.Control
                poLoadPropertyControl(vomnuList)

                vomnuList.Init(loIdentifier.Element, loIdentifier.VarDef.Name)
                Try
                    Dim loSnapShot As ProjectSnapShot
                    loSnapShot = moUndo.GetSnapShot(loIdentifier.Element, ProjectUndo.ElementSnapShotType.WholeElement)
                    Dim vsMsg As String
                    If loIdentifier.Element Is moDoc.DocumentElement Then
                        vsMsg = "Editing of Project Property '" & loIdentifier.VarDef.Name & "'"
                    Else
                        vsMsg = "Editing of Property '" & loIdentifier.VarDef.Name & "' of Element '" & loIdentifier.Element.Name & "'"
                    End If
                    loSnapShot.Validate(vsMsg, False)

                    vomnuList.SelectItem(vomnu.Text)
                    Dim vomnuTarget As Menu = vomnu.Parent
                    Dim vomnuSibling As MenuItem
                    For Each vomnuSibling In vomnuTarget.MenuItems
                        ' Radio-style ticking: after this loop exactly one sibling, the clicked
                        ' one, is Checked.
                        vomnuSibling.Checked = (vomnuSibling Is vomnu)
                    Next
                    loIdentifier.Element.PropertyDataChanged()

                Catch ex As Exception
                    pUnloadPropertyControl(False)
                    LogAndThrow(ex)
                End Try


            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Handles plain custom menu items. An item with no identifier or no control silently does
    ''' nothing, because the inner Catch swallows the cast failure. The control must implement
    ''' IUserProperty for Init. Only IMenuEntry controls can be clicked; any other control raises an
    ''' error that is shown to the user.
    ''' </summary>
    Private Sub mnuCustomItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim voControl As System.Windows.Forms.Control
        Dim voMeny As IMenuEntry
        Dim voControlIdentifier As clsCustomMenu.IdentifierItem = Nothing
        If TypeOf sender Is CustomMenuItem Then
            Try
                voControl = Nothing
                Try
                    voControlIdentifier = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)
                    voControl = voControlIdentifier.Control
                Catch ex As Exception
                    'no Control attached so do nothing
                End Try

                If voControl Is Nothing Then
                    'do nothing
                Else
                    ' The return value is ignored here; only the side effect of adding the control
                    ' to the panel matters.
                    poLoadPropertyControl(voControl)
                    CType(voControl, IUserProperty).Init(voControlIdentifier.Element, voControlIdentifier.VarDef.Name)
                    If TypeOf voControl Is IMenuEntry Then
                        voMeny = voControl
                        ' Status messages raised during MenuClick are forwarded to the main status
                        ' handler. The handler is removed in the Finally, so repeated clicks do
                        ' not stack up duplicate subscriptions.
                        AddHandler voMeny.StatusMessage, AddressOf moDoc_StatusMessage
                        Dim loSnapShot As ProjectSnapShot
                        ' The snapshot is taken before MenuClick changes anything and validated
                        ' after PropertyDataChanged. This makes the whole click one undo step with
                        ' a readable description.
                        loSnapShot = moUndo.GetSnapShot(voControlIdentifier.Element, ProjectUndo.ElementSnapShotType.WholeElement)
                        Try
                            voMeny.MenuClick()
                        Finally
                            RemoveHandler voMeny.StatusMessage, AddressOf moDoc_StatusMessage
                        End Try
                        pUnloadPropertyControl(False)
                        voControlIdentifier.Element.PropertyDataChanged()

                        Dim vsMsg As String

                        If voControlIdentifier.Element Is moDoc.DocumentElement Then
                            vsMsg = "Editing of Project Property '" & voControlIdentifier.VarDef.Name & "'"
                        Else
                            vsMsg = "Editing of Property '" & voControlIdentifier.VarDef.Name & "' of Element '" & voControlIdentifier.Element.Name & "'"
                        End If
                        loSnapShot.Validate(vsMsg, False)
                    Else
                        'Any other
                        Throw New ApplicationException("Unable to Perform click operation for this item")
                    End If

                End If
            Catch ex As Exception
                ShowError(ex, "")

            Finally
                ' Runs on every path, so the panel is empty after each click whether it succeeded,
                ' failed or had no control.
                pUnloadPropertyControl(False)

            End Try
        End If

    End Sub

#Region "Control Loading/unloading"
    ''' <summary>
    ''' Adds the control to pnlMenuClick only when its Container is Nothing. If adding fails, the
    ''' panel is emptied instead. The result is Nothing on every path, and both callers here discard
    ''' it.
    ''' </summary>
    Private Function poLoadPropertyControl(ByVal voCont As Control) As Control
        Dim voNew As Control = Nothing
        Try
            If voCont.Container Is Nothing Then
                pnlMenuClick.Controls.AddRange(New Control() {voCont})
            End If

        Catch _tex As System.Exception
            Try
                voNew = Nothing
                pUnloadPropertyControl(False)
            Catch tex As System.Exception
                LogAndThrow(tex)
            End Try
        End Try

        Return voNew
    End Function

    ''' <summary>
    ''' Keeps removing the panel's first child until none remain. This relies on
    ''' RemoveControlFromParent taking the control out of pnlMenuClick.Controls each time; otherwise
    ''' Count never drops. vbAndDispose is passed through unchanged for each control.
    ''' </summary>
    Private Sub pUnloadPropertyControl(ByVal vbAndDispose As Boolean)
        While pnlMenuClick.Controls.Count > 0
            RemoveControlFromParent(pnlMenuClick.Controls(0), vbAndDispose)
        End While
    End Sub
#End Region


#Region "Proedure for adding new properties"

    ''' <summary>
    ''' clsCustomMenu builds the project's custom property menu from the document element and wires
    ''' both handlers into it. The count it returns controls the divider's visibility. vomnu starts
    ''' as Nothing and is used only if GetMenu fills it. In that case a new context menu merges the
    ''' fixed root-properties menu first and the custom items after it.
    ''' </summary>
    Private Sub pShowCustomMenuItems()
        Dim vomnu As MenuItem = Nothing
        Dim vomnuBuilder As New clsCustomMenu
        With vomnuBuilder
            .ClickHandler = AddressOf mnuCustomItem_Click
            .ListClickHandler = AddressOf mnuCustomItem_Check
            Dim vnCount As Integer = .GetMenu(moDoc.DocumentElement, vomnu, "")
            mnuProjectPopertiesDivider.Visible = (vnCount > 0)
        End With

        If vomnu IsNot Nothing Then
            moCustomMenu = New Windows.Forms.ContextMenu
            moCustomMenu.MergeMenu(Me.cmProjectPropertiesRoot)
            moCustomMenu.MergeMenu(vomnu)
        End If

        ' The undo item is reached through Me.Menu by the index positions of mnuEdit and
        ' mnuEditUndo, so those positions must match the form's current main menu.
        momnuUndoNew = Me.Menu.MenuItems(mnuEdit.Index).MenuItems(mnuEditUndo.Index)
    End Sub

#End Region

#Region "Create Rightclick menu"


    ''' <summary>
    ''' The menu is built in a fixed order: the type's own entries, then Edit and Delete (not for
    ''' VarDefinitionLinked), then Create Copy. A divider is added only when something already
    ''' precedes it. For a non-linked definition with no type entries, the count is 0 so there is no
    ''' first divider; Edit and Delete make the count 2, so a divider goes in before Create Copy. A
    ''' linked definition with no type entries gets only Create Copy.
    ''' </summary>
    Private Function poProjectPropertyRightclickMenu(ByVal voVarDef As VarDefinition) As ContextMenu
        'This will differ in a few ways from
        'other right click types
        'a) if its  "s" then it should offer the option of deleting the property def 
        'and editing it.  Note that it WON'T offer this for a linked "s"
        'for Subitems it shoudl offer the ability to "snip the chain" 

        Dim vobuilder As New clsCustomMenu
        Dim vomnuNew As MenuItem
        Dim vomnuRoot As Windows.Forms.ContextMenu = New Windows.Forms.ContextMenu

        'When we work with objects we need to spec
        With vobuilder
            .ClickHandler = AddressOf mnuCustomItem_Click
            .ListClickHandler = AddressOf mnuCustomItem_Check
            Try
                ' If building the type menu fails, its entries are replaced by one disabled item
                ' showing the error text, so the rest of the menu is still offered.
                .GetMenuFromType(moDoc.DocumentElement, vomnuRoot, voVarDef.Name)
            Catch vex As Exception
                Dim vimnu As New CustomMenuItem
                vimnu.Text = "Error: " & vex.Message
                vimnu.Enabled = False
                vomnuRoot.MenuItems.Clear()
                vomnuRoot.MenuItems.Add(vimnu)
            End Try

        End With

        'The identifier should cantain 
        'the project root
        'the varname
        'the Variable definition.

        Dim voIdentifier As New clsCustomMenu.IdentifierItem(Nothing, voVarDef, moDoc.DocumentElement)

        ' All three added items share the same identifier. It carries no control (Nothing), the
        ' definition and the document element, which the click handlers read back from the sender.
        Dim vomnuDel As MenuItem

        If TypeOf (voVarDef) Is VarDefinitionLinked Then
            'do not include delete/edit options
        Else

            If vomnuRoot.MenuItems.Count > 0 Then
                Dim vomnuDivider As New MenuItem("-")
                vomnuRoot.MenuItems.Add(vomnuDivider)
            End If

            Dim vomnuEdit As New CustomMenuItem(voIdentifier)
            vomnuEdit.Text = "Edit Property &Definition..."
            AddHandler vomnuEdit.Click, AddressOf RootPropertyDefEdit_Click
            vomnuRoot.MenuItems.Add(vomnuEdit)

            vomnuDel = New CustomMenuItem(voIdentifier)
            vomnuDel.Text = "Dele&te"
            AddHandler vomnuDel.Click, AddressOf RootPropertyDefDel_Click
            vomnuRoot.MenuItems.Add(vomnuDel)

        End If


        If vomnuRoot.MenuItems.Count > 0 Then
            Dim vomnuDivider As New MenuItem("-")
            vomnuRoot.MenuItems.Add(vomnuDivider)
        End If

        vomnuNew = New CustomMenuItem(voIdentifier)
        vomnuNew.Text = "Create Copy"
        AddHandler vomnuNew.Click, AddressOf PPCopy_Click
        vomnuRoot.MenuItems.Add(vomnuNew)
        Return vomnuRoot
    End Function

    ''' <summary>
    ''' Snapshots the element's template and adds the identifier's VarDef to the template's
    ''' Properties. It then calls Validate, so the addition becomes one undo step. Errors are shown,
    ''' not rethrown.
    ''' </summary>
    Private Sub PPCopy_Click(ByVal sender As Object, ByVal e As EventArgs)
        'COPY from the definition
        Try

            Dim voIdentifier As clsCustomMenu.IdentifierItem = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)

            Dim voElement As Element = voIdentifier.Element
            Dim voTemplate As ScriptTemplate = voElement.Template
            Dim loSnapShot As ProjectSnapShot
            Dim vsMsg As String = "Copying of Project Property '" & voIdentifier.VarDef.Name & "'"
            loSnapShot = moUndo.GetSnapShot(voTemplate)
            voTemplate.Properties.Add(voIdentifier.VarDef)
            loSnapShot.Validate(vsMsg, False)
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the single-property editor on the definition and passes it the shared undo tracker, so
    ''' any undo recording is done by that dialog.
    ''' </summary>
    Private Sub RootPropertyDefEdit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim voIdentifier As clsCustomMenu.IdentifierItem = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)

            Dim voVarDef As VarDefinition = voIdentifier.VarDef


            Dim vofrm As New frmEditSingleProperty
            vofrm.ShowForm(Me, voVarDef, moUndo, ucLibList.ImageList)

        Catch ex As Exception
            ShowError(ex, "")

        End Try
    End Sub

    ''' <summary>
    ''' Acts only after the user confirms. The whole document is snapshotted, and Validate is called
    ''' before the definition is removed by name from its own VarDefinitions collection.
    ''' </summary>
    Private Sub RootPropertyDefDel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim voIdentifier As clsCustomMenu.IdentifierItem = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)

            Dim voVarDef As VarDefinition = voIdentifier.VarDef

            If MsgBox("Are you sure you wish to delete this Project Property", MsgBoxStyle.OkCancel, _
                        "Delete Project Property") = MsgBoxResult.Ok Then
                Dim loSnapShot As ProjectSnapShot
                loSnapShot = moUndo.GetSnapShot(moDoc)
                loSnapShot.Validate("Deleting Project Property '" & voVarDef.Name & "'", False)
                voVarDef.VarDefinitions.Remove(voVarDef.Name)
            End If
        Catch ex As Exception
            ShowError(ex, "")

        End Try
    End Sub

#End Region

#Region " New Project "
    ''' <summary>
    ''' Creates a licence-checked document and starts it as a new, empty project.
    ''' </summary>
    Private Function poGetNewDocument() As Document
        Dim vofrmDoc As Document = poCreateDocWithLicCheck()
        vofrmDoc.InitNew("")
        Return vofrmDoc
    End Function
#End Region

    ' Default Viewer Preference Program
    Private Sub pShowRootElement()
        ' Any earlier root window is closed first, so only one root element window exists at a
        ' time.
        If mfrmRootElement IsNot Nothing Then
            mfrmRootElement.Close()
        End If
        ' The root window shows the sub-elements stored under the key "".
        ' Enabled before the form is made: the MDI menu takes copies of the menus for the child,
        ' and under Mono later changes do not reach the copies.
        pEnableMenus()
        mfrmRootElement = poGetElementForm(moDoc.DocumentElement.SubElements(""))
        mfrmRootElement.WindowState = FormWindowState.Maximized
        mfrmRootElement.Show()
        ' SendTo is stored in the document's custom properties. A project that already has a value
        ' keeps it; an empty value is replaced by the default viewer's display name and a message
        ' is logged.
        If SendTo = "" Then
            Dim voMeth As ProcessResult = poDefaultViewer()
            SendTo = voMeth.DisplayName
            pAddMessageToList("Generated Scripts automatically set to be sent to " & voMeth.DisplayName, Document.DocMessageType.dmtInfo)
        End If
    End Sub

    ''' <summary>
    ''' An item is ticked when its Text equals the current SendTo value; every other item is
    ''' unticked.
    ''' </summary>
    Private Sub pTickCurSendTo(ByVal mnuSendTo As MenuItem)
        Dim vsCurSendTo As String = SendTo
        Dim vomnuSendTo As MenuItem
        For Each vomnuSendTo In mnuSendTo.MenuItems
            vomnuSendTo.Checked = (vomnuSendTo.Text = vsCurSendTo)
        Next
    End Sub

    ''' <summary>
    ''' Reads and writes the "Value" entry of the document's SENDRESULTTO custom property, so moDoc
    ''' must be set before this property is used.
    ''' </summary>
    Private Property SendTo() As String
        Get
            Dim vsSendTo As String
            vsSendTo = moDoc.CustomProperties.SubItem("SENDRESULTTO").Value("Value")
            Return vsSendTo
        End Get
        Set(ByVal vsSendTo As String)
            moDoc.CustomProperties.SubItem("SENDRESULTTO").Value("Value") = vsSendTo
        End Set
    End Property


    ''' <summary>
    ''' vbMain is True only when a document is loaded, and every main command follows it. On Error
    ''' Resume Next lets the remaining items be set even if one assignment fails. tsbUndo is only
    ''' switched off here; when a document exists, its state is left unchanged.
    ''' </summary>
    Private Sub pEnableMenus()
        Dim vbMain As Boolean = Not (moDoc Is Nothing)
        On Error Resume Next
        mnuFileClose.Enabled = vbMain
        mnuFileClose.Enabled = vbMain
        mnuFileSave.Enabled = vbMain
        mnuFileSaveAll.Enabled = vbMain
        mnuGenerate.Enabled = vbMain
        mnuWindow.Enabled = vbMain
        mnuProject.Enabled = vbMain
        mnuFileSaveAs.Enabled = vbMain
        mnuEdit.Enabled = vbMain
        If vbMain = False Then
            tsbUndo.Enabled = False
        End If

        tsbAddLibrary.Enabled = vbMain
        tsbGenerate.Enabled = vbMain
        tsbSave.Enabled = vbMain
        tsbSaveAll.Enabled = vbMain
        tsbProperties.Enabled = vbMain

        pEnableToolbarButtons()
    End Sub

#Region " Element Fomr Handler "
    ''' <summary>
    ''' Element windows are cached in mcolfrmElement under the element key joined to the sub-element
    ''' info key. For example, key "E1" with sub-element key "" gives "E1". A missing key makes
    ''' Collection.Item throw, and that Catch path builds, wires and registers a new window.
    ''' </summary>
    Private Function poGetElementForm(ByVal voElements As Elements) As frmElements

        Dim voElem As Element = voElements.ParentElement
        Dim ofrmNew As frmElements
        Try
            ofrmNew = CType(mcolfrmElement.Item(voElem.Key & voElements.SubElementInfo.Key), frmElements)
        Catch
            ofrmNew = New frmElements
            With ofrmNew
                .MdiParent = Me
                'Add handlers 
                AddHandler .Closed, AddressOf frmElements_Closed
                AddHandler .evNodeSelected, AddressOf frmElements_NodeSelected
                AddHandler .evElementsSelected, AddressOf frmElements_evElementsSelected
                AddHandler .evElementsDeleted, AddressOf frmElements_evElementsDeleted
                AddHandler .evShowElements, AddressOf frmElements_evShowElements
                AddHandler .evGenerateElement, AddressOf frmElements_evGenerate
                AddHandler .evMessage, AddressOf moDoc_StatusMessage
                AddHandler .evElementAdded, AddressOf frmElements_evElemAdded
                AddHandler .evElementNameChanged, AddressOf frmElements_evNamechanged
                AddHandler .evZoomChanged, AddressOf frmElements_evZoomChanged

                Try
                    ' The window is registered only after Init succeeds. On failure it is closed
                    ' instead, so the cache never holds a window that failed to initialise.
                    .Init(voElem, voElements, ucLibList.ImageList)
                    mcolfrmElement.Add(ofrmNew, voElem.Key & voElements.SubElementInfo.Key)

                Catch tex As Exception
                    Try
                        .Close()
                        ofrmNew = Nothing
                    Catch
                        'I don't think I can dispose it, Possible Memory Leak.
                    End Try
                    LogAndThrow(tex)
                End Try
            End With
        End Try
        Return ofrmNew
    End Function

    ''' <summary>
    ''' Detaches exactly the handlers attached in poGetElementForm and removes the cache entry. Both
    ''' lists must be kept in step. An unknown key throws at the lookup, before any handler is
    ''' touched, and the exception is swallowed, so nothing changes.
    ''' </summary>
    Private Sub pCloseElementsForm(ByVal vsKey As String)
        Dim ofrmElem As frmElements = Nothing
        Try
            ofrmElem = mcolfrmElement(vsKey)
            RemoveHandler ofrmElem.Closed, AddressOf frmElements_Closed
            RemoveHandler ofrmElem.evNodeSelected, AddressOf frmElements_NodeSelected
            RemoveHandler ofrmElem.evElementsSelected, AddressOf frmElements_evElementsSelected
            RemoveHandler ofrmElem.evElementsDeleted, AddressOf frmElements_evElementsDeleted
            RemoveHandler ofrmElem.evShowElements, AddressOf frmElements_evShowElements
            RemoveHandler ofrmElem.evGenerateElement, AddressOf frmElements_evGenerate
            RemoveHandler ofrmElem.evMessage, AddressOf moDoc_StatusMessage
            RemoveHandler ofrmElem.evElementAdded, AddressOf frmElements_evElemAdded
            RemoveHandler ofrmElem.evElementNameChanged, AddressOf frmElements_evNamechanged
            RemoveHandler ofrmElem.evZoomChanged, AddressOf frmElements_evZoomChanged

            mcolfrmElement.Remove(vsKey)
        Catch voem As Exception


        End Try

    End Sub


#End Region

#Region " Template Form Handler"
    ''' <summary>
    ''' Looks for an open editor by reference identity of the template object. If found, it is
    ''' restored from minimised and activated. With vbExistingOnly True and no open editor, the
    ''' function returns Nothing. Otherwise a new MDI editor is created; if Init fails it is closed
    ''' and detached, and the error is passed on.
    ''' </summary>
    Private Function poGetEditTemplateForm(ByVal voTemplate As ScriptTemplate, Optional ByVal vbExistingOnly As Boolean = False) As frmEditTemplate
        'frmEditTemplate form for use when opening a library.
        Dim voForm As Form

        'See if its already open.
        Dim vofrmTemplate As frmEditTemplate = Nothing
        For Each voForm In Me.MdiChildren
            If TypeOf voForm Is frmEditTemplate Then
                If CType(voForm, frmEditTemplate).oScriptTemplate Is voTemplate Then
                    vofrmTemplate = voForm
                    Exit For
                End If
            End If
        Next
        'Raise and/or activate the form
        If vofrmTemplate IsNot Nothing Then
            If CType(vofrmTemplate, Form).WindowState = FormWindowState.Minimized Then
                CType(vofrmTemplate, Form).WindowState = FormWindowState.Normal
            End If
            CType(vofrmTemplate, Form).Activate()
        End If

        'If its not already open then add a new one if we are allowed
        If vofrmTemplate Is Nothing And vbExistingOnly = False Then
            vofrmTemplate = New frmEditTemplate
            CType(vofrmTemplate, Form).MdiParent = Me
            Try
                vofrmTemplate.Init(voTemplate, ucLibList.ImageList(), moUndo)
                AddHandler CType(vofrmTemplate, Form).Closed, AddressOf frmEditTemplate_Closed
                AddHandler vofrmTemplate.TemplateNameChanged, AddressOf frmEditTemplate_TemplateNameChanged
            Catch ex As Exception
                CType(vofrmTemplate, Form).Close()
                CType(vofrmTemplate, Form).MdiParent = Nothing
                vofrmTemplate = Nothing
                LogAndThrow(ex)
            End Try

        End If

        Return vofrmTemplate

    End Function

    ''' <summary>
    ''' Supplies the shared undo tracker only when no earlier handler has already set one on the
    ''' event arguments.
    ''' </summary>
    Private Sub frmAny_GetUndo(ByVal sender As Object, ByVal e As GetUndoEventArgs)
        If e.UndoObject Is Nothing Then
            e.UndoObject = moUndo
        End If
    End Sub

    ''' <summary>
    ''' Clears moCurUndoForm when the closing editor is the one it points to, so no reference to a
    ''' closed form is kept there.
    ''' </summary>
    Private Sub frmEditTemplate_Closed(ByVal sender As Object, ByVal e As EventArgs)
        Dim ofrm As frmEditTemplate = sender
        On Error Resume Next
        If Me.moCurUndoForm Is sender Then
            moCurUndoForm = Nothing

        End If
    End Sub


    ''' <summary>
    ''' After a rename, the library tree branch for this template's library and key is refreshed,
    ''' along with the property grid.
    ''' </summary>
    Private Sub frmEditTemplate_TemplateNameChanged(ByVal sender As Object)
        Dim ofrmLib As frmEditTemplate = CType(sender, frmEditTemplate)
        Try
            ucLibList.RefreshBranch(NodeType.Template, ofrmLib.oScriptTemplate.Templates.Library.Name, ofrmLib.oScriptTemplate.Key)
            prgNode.Refresh()
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

#End Region



#Region " Form Load "

    ''' <summary>
    ''' Status bar images are added in a fixed order: error icon, the library list's image 11, then
    ''' information. Their positions in imlStatusBar are therefore 0, 1 and 2. pEnableMenus runs
    ''' after pInitForm so the menus match whether a document is loaded.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            imlStatusBar.Images.Add(SystemIcons.Error)
            imlStatusBar.Images.Add(ucLibList.ImageList.Images(11))
            imlStatusBar.Images.Add(SystemIcons.Information)


            pInitForm()
            pEnableMenus()


        Catch ex As Exception
            pAddMessageToList(ex.Message, Document.DocMessageType.dmtError)
            ShowError(ex, "")


        End Try
    End Sub
#End Region

#Region "Save Handling"
    ''' <summary>
    ''' A BadLicenceException leads to the purchase prompt instead of an error dialog.
    ''' </summary>
    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        Try
            pbFileSaveAs(moDoc)

        Catch bex As BadLicenceException
            pPromptForBuy()

        Catch ex As Exception
            ShowError(ex, "")


        End Try


    End Sub

    ''' <summary>
    ''' Returns True when nothing was saved (dialog cancelled or empty name) and False after a
    ''' successful save. The filter and title follow the object's type. An unsaved object starts in
    ''' the settings' project path as "doc1"; a saved one starts at its own file. For example,
    ''' C:\p\a.vslib opens in C:\p with a.vslib filled in.
    ''' </summary>
    Private Function pbFileSaveAs(ByVal voFileObj As FileObject) As Boolean
        Dim lbNotSaved As Boolean = True
        Try
            Select Case True
                Case TypeOf (voFileObj) Is Document
                    dlgSave.Filter = moProductIdentity.ProductName & " Project files|*.vsdoc|All files|*.*"
                    dlgSave.Title = "Save Project As"
                Case TypeOf (voFileObj) Is Library
                    dlgSave.Filter = moProductIdentity.ProductName & " Library Libraries|*.vslib|All files|*.*"
                    dlgSave.Title = "Save Library '" & CType(voFileObj, Library).Name & "' as"
            End Select

            If voFileObj.FileName = "" Then
                dlgSave.InitialDirectory = moAppSettings.ProjectPath
                dlgSave.FileName = "doc1"
            Else
                dlgSave.InitialDirectory = System.IO.Path.GetDirectoryName(voFileObj.FileName)
                dlgSave.FileName = System.IO.Path.GetFileName(voFileObj.FileName)
            End If

            If dlgSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim vsFile As String
                vsFile = dlgSave.FileName
                If vsFile <> "" Then
                    'Make sure scripts are saved to vard 
                    pSaveScripts()

                    ' Undo history is cleared only after Save returns. For a document, the title
                    ' is set to the bare file name and the folder is stored as the new project
                    ' path and saved to settings.
                    voFileObj.Save(vsFile)
                    moUndo.Clear()
                    If TypeOf voFileObj Is Document Then
                        Me.Text = System.IO.Path.GetFileName(vsFile)
                        moAppSettings.ProjectPath = IO.Path.GetDirectoryName(vsFile)

                        clsSettingsManager.Save(moAppSettings)
                    End If
                    lbNotSaved = False
                End If
            End If

        Catch _ex As Exception
            LogAndThrow(_ex)

        End Try
        Return lbNotSaved

    End Function

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Try
            pSaveClick()

        Catch ex As Exception
            ShowError(ex, "")

        End Try
    End Sub


    ''' <summary>
    ''' Editor scripts are pushed into the model and the undo history is cleared before pbSaveFile
    ''' writes the document.
    ''' </summary>
    Private Sub pSaveClick()
        pSaveScripts()
        moUndo.Clear()
        pbSaveFile(moDoc)
    End Sub

    ''' <summary>
    ''' Only template editor windows hold scripts that need saving; other MDI children are skipped.
    ''' </summary>
    Private Sub pSaveScripts()
        Dim ofrm As Form
        For Each ofrm In Me.MdiChildren
            If TypeOf ofrm Is frmEditTemplate Then
                CType(ofrm, frmEditTemplate).SaveScripts()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the existing editor for this template if one is open, otherwise a newly created one.
    ''' </summary>
    Private Sub pEditTemplate(ByVal voTemplate As ScriptTemplate)
        Dim vofrm As frmEditTemplate = poGetEditTemplateForm(voTemplate)
        CType(vofrm, Form).Show()
    End Sub

    Private Sub mnuFileSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAll.Click
        pSaveAllClick()

    End Sub
    ''' <summary>
    ''' Libraries are saved first, using 1-based indexes, and the document last. A True result from
    ''' pbSaveFile for any library ends the method before the remaining libraries and the document
    ''' are saved.
    ''' </summary>
    Private Sub pSaveAllClick()
        Try
            pSaveScripts()
            moUndo.Clear()
            Dim volib As Library
            For vnLib As Short = 1 To moDoc.Libraries.Count
                volib = moDoc.Libraries.Item(vnLib)
                If pbSaveFile(volib) Then
                    Exit Sub
                End If
            Next
            pbSaveFile(moDoc)

        Catch ex As Exception
            ShowError(ex, "")

        End Try

    End Sub

#End Region
End Class
