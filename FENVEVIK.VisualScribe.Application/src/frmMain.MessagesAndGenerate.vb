' Handles the main window's side of saving, status messages, element and node selection, script
' generation and library/template management, mostly as event handlers for child element forms,
' the library tree and the document. Element forms raise events that are routed through
' pSelectElements and pDisplaySelectedNode into the shared property grid prgNode, while template
' and data-type help share the pnlDataDisplay panel with pShowData. Generation runs through
' pGenerate, which runs moDoc.Generate behind a cancel form and then hands the result to the
' chosen result processor. Document status messages, and messages from that processor, flow into
' pAddMessageToList, which feeds both the message history tree and the status bar.
Option Strict On
Option Explicit On

Partial Friend Class frmMain
    Inherits Utility.PositionSavableForm

#Region "Document Access"
#End Region

#Region "Locals" 'Locals and things related to non-document-specific state
#End Region

#Region " Saving "
    ''' <summary>
    ''' Returns False once the save has succeeded or nothing had changed, and True when saving did
    ''' not finish. A missing file name goes to Save As. A licence failure shows the purchase
    ''' prompt. Any other failure is reported and Save As is tried once more.
    ''' </summary>
    Private Function pbSaveFile(ByVal voFileObj As Engine.FileObject) As Boolean
        ' Starts as True so that any path that leaves the Try early reports that the save did not
        ' complete.
        pbSaveFile = True
        Try
            If voFileObj.Changed Then voFileObj.Save()
            pbSaveFile = False
        Catch loNoName As Engine.FileNameNotSetException
            pbSaveFile = pbFileSaveAs(voFileObj)
        Catch loLic As Engine.BadLicenceException
            pPromptForBuy()
            pbSaveFile = True
        Catch loEx As Exception
            ShowError(loEx)
            'Maybe there was no filename, this could occur if the template does not want a file name 
            'provided ahead of time.  So try again
            Try
                pbSaveFile = pbFileSaveAs(voFileObj)
            Catch loLic As Engine.BadLicenceException
                pPromptForBuy()
                pbSaveFile = True
            Catch loEx1 As Exception
                ShowError(loEx1)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Uses the standard wording for a trial licence that blocks saving, built around the product
    ''' name.
    ''' </summary>
    Private Sub pPromptForBuy()
        pPromptForBuy("This evaluation version does not allow saving.  To enable saving you need a licenced version of " _
                                      & moProductIdentity.ProductName() & ".", "to purchase " & moProductIdentity.ProductName() & " and receive your licence key.", "Saving Disabled")
    End Sub

    ''' <summary>
    ''' Shows the purchase form with the caller's texts, pointing it at the product's order web
    ''' site, with this form as owner.
    ''' </summary>
    Private Sub pPromptForBuy(ByVal vsMainMessage As String, ByVal vsClickMessage As String, ByVal vsHeader As String)
        Dim lfrmBuy As New frmPurchasePrompt

        lfrmBuy.MainMessage = vsMainMessage
        lfrmBuy.ClickHereMessage = vsClickMessage
        lfrmBuy.Text = vsHeader
        lfrmBuy.ShowForm(moProductIdentity.OrderWebSite(), Me)
    End Sub

#End Region


#Region "Message View"

    ''' <summary>
    ''' Any failure while adding the message is shown to the user rather than passed back to the
    ''' document that raised the event.
    ''' </summary>
    Private Sub moDoc_StatusMessage(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.StatusMessageEventArgs) Handles moDoc.StatusMessage
        Try
            pAddMessageToList(e.Message, e.MessageType)
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the message in the status label and appends it to the history tree with an icon for
    ''' its type. Warnings and errors can start the status icon flashing. A type that matches none
    ''' of the three cases keeps icon index 0.
    ''' </summary>
    Private Sub pAddMessageToList(ByVal vsMessage As String, ByVal vnType As Engine.Document.DocMessageType)
        Dim lnIconIndex As Integer
        Dim loNewNode As TreeNode
        lblStatus.Caption = vsMessage
        ' BeginUpdate/EndUpdate keep the tree from repainting between the add, the trim and the
        ' scroll.
        trvMessages.BeginUpdate()
        loNewNode = trvMessages.Nodes.Add(vsMessage)
        Select Case vnType
            Case Engine.Document.DocMessageType.dmtError
                lnIconIndex = 3
            Case Engine.Document.DocMessageType.dmtInfo
                lnIconIndex = 1
            Case Engine.Document.DocMessageType.dmtWarning
                lnIconIndex = 2
        End Select
        loNewNode.ImageIndex = lnIconIndex
        picStatus.Image = imlStatusBar.Images(lnIconIndex)
        ' Flashing restarts only for a non-info message whose type ranks above the one already
        ' flashing, by the enum's underlying value, so a lower-ranked message cannot replace a
        ' higher-ranked one while it flashes.
        If vnType <> Engine.Document.DocMessageType.dmtInfo AndAlso mnFlashImage < vnType Then
            mnFlashImage = vnType
            ' Sets the number of ticks the timer uses for the flash.
            mnFlashCount = 10
            tmrFlash.Enabled = True
            imgFlash.Image = picStatus.Image
        End If

        ' Keeps the same icon when the node is selected, instead of the tree's default selected
        ' image.
        loNewNode.SelectedImageIndex = loNewNode.ImageIndex
        ' Caps the history. When the new node lands at index 1001, the tree holds 1002 nodes, and
        ' removing the oldest brings it back to 1001.
        If loNewNode.Index > 1000 Then
            trvMessages.Nodes.RemoveAt(0)
        End If
        loNewNode.EnsureVisible()
        trvMessages.EndUpdate()
        ' Lets the status bar and tree repaint at once, even when messages arrive during a long
        ' operation on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Maps a message type to a 16x16 system icon; any other type gives Nothing.
    ''' </summary>
    Private Function oGetMessageStatusIcon(ByVal vnType As Engine.Document.DocMessageType) As Icon
        Select Case vnType
            Case Engine.Document.DocMessageType.dmtError
                Return New Icon(SystemIcons.Error, 16, 16)
            Case Engine.Document.DocMessageType.dmtInfo
                Return New Icon(SystemIcons.Information, 16, 16)
            Case Engine.Document.DocMessageType.dmtWarning
                Return New Icon(SystemIcons.Warning, 16, 16)
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

#Region " Show / Hide Message History Pane "

    Private Sub cmdShowMessageHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowMessageHistory.Click
        pnlMessageHistory.Visible = True
    End Sub

    Private Sub cmdHideMessageHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHideMessageHistory.Click
        pnlMessageHistory.Visible = False
    End Sub

    ''' <summary>
    ''' Keeps the splitter and the "show" button in step with the pane: the splitter shows only with
    ''' the pane, and the show button and panel show only when it is hidden.
    ''' </summary>
    Private Sub pnlMessageHistory_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMessageHistory.VisibleChanged
        splitMessageHistory.Visible = pnlMessageHistory.Visible
        cmdShowMessageHistory.Visible = Not pnlMessageHistory.Visible
        pnlShowMessageHistory.Visible = Not pnlMessageHistory.Visible
        splitMessageHistory.BringToFront()
    End Sub

#End Region

#Region " forms "

    ''' <summary>
    ''' Only the active child's zoom change refreshes the toolbar, so background element forms
    ''' cannot overwrite the zoom combo.
    ''' </summary>
    Private Sub frmElements_evZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'hack to keep the zoom combo on frmmain (changes correctly when frmElements are activated)
        If sender Is Me.ActiveMdiChild Then pEnableToolbarButtons()
    End Sub

    Private Sub frmElements_evNamechanged(ByVal sender As Object, ByVal e As Engine.ElementEventArgs)
        pSelectElements(New String() {e.ElementKey})
    End Sub


    ''' <summary>
    ''' On Error Resume Next lets the undo-form reference still be cleared even if closing the
    ''' container fails.
    ''' </summary>
    Private Sub frmElements_Closed(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next
        Dim loElemForm As frmElements
        loElemForm = CType(sender, frmElements)
        pCloseElementsForm(loElemForm.ContainerKey)
        ' Drops the undo target if it was the form being closed.
        If moCurUndoForm Is sender Then moCurUndoForm = Nothing
    End Sub

#End Region

#Region " Element Form Events "

    Private Sub frmElements_evElementsDeleted(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
        Try
            pRemoveDeletedSubElementForms()
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    Private Sub frmElements_evElementsSelected(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
        pSelectElements(e.ElementKeys)
    End Sub

    ''' <summary>
    ''' Builds one property object for each key that resolves to an element, and shows them together
    ''' in the grid; unknown keys are skipped. The first resolved element's template decides the
    ''' help shown. If no key resolves, both the grid and the data panel are hidden.
    ''' </summary>
    Private Sub pSelectElements(ByVal vsKeys() As String)
        On Error Resume Next
        Dim loCol As New ArrayList
        Dim loScriptTemplate As Engine.ScriptTemplate = Nothing
        Dim lsKey As String
        Dim loElement As Engine.Element

        For Each lsKey In vsKeys
            loElement = CType(moDoc.Finder(Engine.FindObjectType.fotElement, lsKey), Engine.Element)
            If Not loElement Is Nothing Then
                loCol.Add(New clsElementProperties(loElement))
                If loScriptTemplate Is Nothing Then loScriptTemplate = loElement.Template
            End If
        Next

        If loCol.Count = 0 Then
            prgNode.Visible = False
        Else
            ' ArrayList.ToArray with the element type, then cast to Object(), gives the array type
            ' that SelectedObjects expects for multi-selection.
            prgNode.SelectedObjects = CType(loCol.ToArray(GetType(clsElementProperties)), Object())
            prgNode.Visible = True
        End If

        If loScriptTemplate Is Nothing Then
            pnlDataDisplay.Visible = False
        Else
            pShowTemplateHelp(loScriptTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Detaches itself from the form's node-selected event while it runs, because
    ''' pDisplaySelectedNode calls DoEvents and a queued selection could otherwise re-enter. With On
    ''' Error Resume Next, a failed lookup still reaches the re-attach and cursor restore lines.
    ''' </summary>
    Private Sub frmElements_NodeSelected(ByVal sender As Object, ByVal e As Application.ElementNodeEventArgs)
        On Error Resume Next
        Dim loCursor As Cursor
        Dim loElement As Engine.Element
        Dim loForm As frmElements

        loForm = CType(sender, frmElements)

        RemoveHandler loForm.evNodeSelected, AddressOf frmElements_NodeSelected

        ' The form's cursor is kept so it can be put back after the AppStarting cursor.
        loCursor = loForm.Cursor
        CType(sender, Form).Cursor = System.Windows.Forms.Cursors.AppStarting
        loElement = CType(moDoc.Finder(Engine.FindObjectType.fotElement, e.ElementKey), Engine.Element)
        ' The node is looked up by the selected variable definition's name and definition type on
        ' the element.
        pDisplaySelectedNode(loElement.Node(e.SelectedVarDef.Name, e.SelectedVarDef.DefType))
        loForm.Cursor = loCursor

        AddHandler loForm.evNodeSelected, AddressOf frmElements_NodeSelected
        loForm = Nothing

    End Sub


    Private Sub pDisplaySelectedNode(ByVal voNode As Engine.Node)
        ' Processes pending UI messages before the grid is rebuilt for the new node.
        System.Windows.Forms.Application.DoEvents()
        'Set the property grid to display the selected node's values
        prgNode.SelectedObject = New clsNodeProperties(voNode)
        prgNode.Visible = True
    End Sub

    ''' <summary>
    ''' Tells each open template editor whose template is the new element's template that an element
    ''' using it is now loaded. The match is by object identity.
    ''' </summary>
    Private Sub frmElements_evElemAdded(ByVal sender As Object, ByVal e As Engine.ElementEventArgs)
        Try
            Dim loElement As Engine.Element
            loElement = CType(moDoc.Finder(Engine.FindObjectType.fotElement, e.ElementKey), Engine.Element)

            Dim frm As Form
            Dim frmTmpl As frmEditTemplate
            For Each frm In MdiChildren
                If TypeOf frm Is frmEditTemplate Then
                    frmTmpl = CType(frm, frmEditTemplate)
                    If frmTmpl.oScriptTemplate Is loElement.Template Then
                        frmTmpl.ElementOfThisTemplateIsNowLoaded()
                    End If
                End If
            Next
        Catch ex As Exception
            ShowError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every key must resolve to an element; the first one that does not aborts before anything is
    ''' saved or generated.
    ''' </summary>
    Private Sub frmElements_evGenerate(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
        Dim voElements As Collection = New Collection

        Try
            For Each lsKey As String In e.ElementKeys
                Dim loElement As Engine.Element = CType(Me.moDoc.Finder(FENVEVIK.VisualScribe.Engine.FindObjectType.fotElement, lsKey), Engine.Element)

                If loElement Is Nothing Then
                    Throw New System.ApplicationException("Select an element before attempting to Generate Script")
                End If

                voElements.Add(loElement)
            Next

            ' Scripts are saved before generating, so the generation sees the saved scripts.
            Me.pSaveScripts()
            Me.pGenerate(voElements)
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try

    End Sub

#End Region

#Region " Generate "

    ''' <summary>
    ''' Raised by the cancel form; asks the document to stop the generation in progress.
    ''' </summary>
    Private Sub frmCancel_Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
        moDoc.CancelGeneration()
    End Sub

    ''' <summary>
    ''' Generates for the given elements (Nothing passes no collection to Generate), then sends the
    ''' result to the chosen processor. Falls back to the default viewer when the result has errors
    ''' or warnings the processor does not declare it can handle. The form stays disabled, with the
    ''' cancel form up, only while generating.
    ''' </summary>
    Private Sub pGenerate(Optional ByVal colElems As Collection = Nothing)
        Dim loGenerateResults As Engine.GenerateResult = Nothing
        Dim loCursor As Cursor = Nothing
        Dim loCancel As frmCancel
        Dim proc As Utility.ProcessResult = poGetCurSendTo()

        ' Checked before any UI changes, so a missing target leaves the form untouched.
        If proc Is Nothing Then
            Throw New ApplicationException("You must choose where to send the Generated Script, from the Generate menu")
        End If

        loCancel = New frmCancel
        AddHandler loCancel.Cancel, AddressOf frmCancel_Cancel
        HourGlassCursor(loCursor, Me)

        Try
            loCancel.Start(moDoc)

            Me.Enabled = False
            prgGen.Value = 0
            pnlProgressBar.Visible = True
            Try
                loGenerateResults = moDoc.Generate(colElems)
                ' The bar is only set to 0 before and 100 after; it is not moved during the
                ' Generate call.
                prgGen.Value = 100
            Catch ex As System.Exception
                LogAndThrow(ex)
            Finally
                ' The progress panel is hidden whether Generate succeeded or failed.
                pnlProgressBar.Visible = False
            End Try

            If Not loGenerateResults.ScriptError Is Nothing Then
                'First check if there is an error (cannot guarantee it is handled correctly)
                'Force use of default non-saving proc.
                If Not proc.CanHandleErrors Then
                    proc = poDefaultViewer()
                End If
            End If

            'Next check if there are warnings (cannot guarantee it is handled correctly)
            'Force use of default non-saving proc.
            Dim lbWarnings As Boolean = False
            ' Outputs are numbered from 1 to OutputMap.Outputs and indexed as Short. The scan
            ' stops at the first script that has any warnings; outputs with no script are skipped.
            For I As Integer = 1 To moDoc.OutputMap.Outputs
                If loGenerateResults.Script(CType(I, Short)) IsNot Nothing AndAlso loGenerateResults.Script(CType(I, Short)).Warnings().Count > 0 Then
                    lbWarnings = True
                    Exit For
                End If
            Next
            If lbWarnings AndAlso Not proc.CanHandleWarnings Then
                proc = poDefaultViewer()
            End If

            ' Removing before adding leaves exactly one subscription, even when the same processor
            ' object is reused across generations, so its messages are not listed twice.
            RemoveHandler proc.StatusMessage, AddressOf moDoc_StatusMessage
            AddHandler proc.StatusMessage, AddressOf moDoc_StatusMessage
            Me.Enabled = True
            ' Closing here, before ExecuteResult, lets the processor's own UI appear without the
            ' cancel form. Because the form reference is cleared ByRef, the second close in
            ' Finally does nothing.
            pCloseCancelForm(loCancel)

            System.Windows.Forms.Application.DoEvents()
            Me.Focus()
            Try
                ' Re-activating the current MDI child puts focus back on the document view after
                ' the disabled period.
                Me.ActivateMdiChild(Me.ActiveMdiChild)
            Catch
                'Does not happen often enough to be an issue, just ignore
            End Try
            System.Windows.Forms.Application.DoEvents()

            proc.ExecuteResult(loGenerateResults, _
                               moDoc, _
                               poProcessResultItemConfig(proc), _
                               poProcessResultGeneralConfig(), _
                               Me)

        Catch ex As System.Exception
            LogAndThrow(ex)
        Finally
            ' Runs on every path, so a failure still re-enables the form, closes the cancel form,
            ' refreshes the document and restores the cursor.
            Me.Enabled = True
            pCloseCancelForm(loCancel)
            moDoc.Refresh()
            RestoreCursor(loCursor, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the cancel handler, closes the form and clears the caller's variable, so later
    ''' calls with the same variable exit at the first line.
    ''' </summary>
    Private Sub pCloseCancelForm(ByRef rfCancel As frmCancel)
        If rfCancel Is Nothing Then Exit Sub

        RemoveHandler rfCancel.Cancel, AddressOf frmCancel_Cancel
        rfCancel.CloseForm()
        rfCancel.MdiParent = Nothing
        rfCancel = Nothing
    End Sub

    ''' <summary>
    ''' Chooses the no-save viewer when no licence can be read or the licence is a trial, and the
    ''' full viewer only for a non-trial licence. Errors while reading the licence are ignored and
    ''' treated as no licence. With no document, the licence comes from the Document class itself.
    ''' </summary>
    Private Function poDefaultViewer() As Utility.ProcessResult
        Dim loLicence As Engine.LicenceInfo = Nothing
        Try
            If moDoc Is Nothing Then
                loLicence = FENVEVIK.VisualScribe.Engine.Document.GetLicense
            Else
                loLicence = moDoc.LicenceInfo
            End If
        Catch
        End Try
        If loLicence Is Nothing OrElse loLicence.IsTrial Then
            Return New clsDefaultOutputViewerNoSave()
        Else
            Return New clsDefaultOutputViewer()
        End If
    End Function

    ''' <summary>
    ''' Settings for one processor are kept under POSTPROCESSORSCONFIG / POSTPROCESSOR, keyed by the
    ''' processor's DisplayName, so renaming a processor leaves its saved settings under the old
    ''' key.
    ''' </summary>
    Private Function poProcessResultItemConfig(ByVal voProcRes As Utility.ProcessResult) As Engine.CustomProperty
        Return moDoc.CustomProperties.SubItem("POSTPROCESSORSCONFIG").SubItem("POSTPROCESSOR", voProcRes.DisplayName)
    End Function

    ''' <summary>
    ''' Settings shared by all processors sit under POSTPROCESSORSCONFIG / COMMON.
    ''' </summary>
    Private Function poProcessResultGeneralConfig() As Engine.CustomProperty
        Return moDoc.CustomProperties.SubItem("POSTPROCESSORSCONFIG").SubItem("COMMON")
    End Function
#End Region

#Region " Elements & Nodes "

    Private Sub frmElements_evShowElements(ByVal sender As Object, ByVal e As SubElementEventArgs)
        Try
            ' poGetElementForm provides the form for these sub-elements, which is then shown and
            ' focused.
            Dim loForm As frmElements = poGetElementForm(e.SubElements)

            loForm.Show()
            loForm.Focus()
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' A missing help file is passed on as an error text, so the panel shows the message instead of
    ''' an empty browser.
    ''' </summary>
    Private Sub pShowTemplateHelp(ByVal voSelTemplate As Engine.ScriptTemplate)
        Dim lsHelpFile As String = TemplateHelpFile(voSelTemplate)
        Dim lsError As String = ""

        If Not System.IO.File.Exists(lsHelpFile) Then lsError = "No help file was found for the Template '" & voSelTemplate.Name & "'"
        pDisplayURLHelp(lsHelpFile, "Template Help", lsError)
    End Sub

    ''' <summary>
    ''' Shows either the browser at vsURL or, when vsError is set or navigation throws, a text
    ''' control with the message. The panel stays hidden with layout suspended until the chosen
    ''' control is added and docked.
    ''' </summary>
    Private Sub pDisplayURLHelp(ByVal vsURL As String, ByVal vsHeading As String, ByVal vsError As String)
        pnlDataDisplay.SuspendLayout()
        pnlDataDisplay.Visible = False
        Dim loControl As Control = wbbHelp
        Try
            Try
                pClearDisplayPanel()
                lblData.Caption = vsHeading
                wbbHelp.Visible = False
                ' Throwing here sends the given error down the same catch path as a real failure,
                ' so both end in the text control.
                If vsError <> "" Then Throw New ApplicationException(vsError)
                wbbHelp.Dock = DockStyle.Fill
                wbbHelp.Navigate(vsURL)
                wbbHelp.Visible = True
            Catch ex As Exception
                vsError = ex.Message()
                mucDataView = New ucNullUserProperty()
                loControl = mucDataView
                CType(mucDataView, ucNullUserProperty).Text = vsError
            End Try
            ' The browser was detached by pClearDisplayPanel, so it is added back here each time,
            ' along with the text control when that is used.
            loControl.Visible = False
            pnlDataDisplay.Controls.AddRange(New Control() {loControl})
            loControl.Dock = DockStyle.Fill
        Catch loEx As Exception
        Finally
            loControl.Visible = True
            pnlDataDisplay.Visible = True
            pnlDataDisplay.ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the parser for the property's data type; with no parser, nothing is shown. The help
    ''' path is only built with the overview context when the parser names a help file that exists.
    ''' </summary>
    Private Sub pShowDataTypeHelp(ByVal voElement As Engine.Element, ByVal voPropDef As Engine.VarDefinition)
        Dim loMenu As New clsCustomMenu()
        Dim loParserBase As Engine.ParserBaseClass

        loParserBase = CType(moDoc.Finder(Engine.FindObjectType.fotParser, voPropDef.DataType), Engine.ParserBaseClass)

        If loParserBase Is Nothing Then Exit Sub
        Dim lsError As String = ""

        With loParserBase
            Dim lsHelpFile As String = .HelpFile()

            If lsHelpFile <> "" AndAlso System.IO.File.Exists(lsHelpFile) Then
                lsHelpFile = GetHelpFilePath(.HelpFile(), .HelpOverviewContext())
            Else
                lsError = "Help file '" & lsHelpFile & "' not found."
            End If

            pDisplayURLHelp(lsHelpFile, "Data Type Help", lsError)
        End With

    End Sub

    ''' <summary>
    ''' Resets the heading and removes whatever the panel shows. The data view is removed and the
    ''' field cleared, while wbbHelp is only detached, so the same browser is used again.
    ''' </summary>
    Private Sub pClearDisplayPanel()
        lblData.Caption = "Data"
        If Not mucDataView Is Nothing Then
            RemoveControlFromParent(mucDataView, True)
            mucDataView = Nothing
        End If

        If Not wbbHelp.Parent Is Nothing Then
            RemoveControlFromParent(wbbHelp, False)
        End If
    End Sub

    ''' <summary>
    ''' Creates the display control that the node's parser names and lets it show the node. Any
    ''' failure is turned into an error control, so the panel always ends up holding mucDataView.
    ''' </summary>
    Private Sub pShowData(ByVal voElement As Engine.Element, ByVal voSelectedNode As Engine.VarDefinition)
        pnlDataDisplay.SuspendLayout()
        pnlDataDisplay.Visible = False
        Try
            Try
                pClearDisplayPanel()

                Dim loNode As Engine.Node
                loNode = voElement.Node(voSelectedNode.Name, voSelectedNode.DefType)
                If loNode Is Nothing Then
                    ' Raised errors reach the general catch below, where their description is
                    ' shown as text.
                    Err.Raise(-2147221504, , "Input '" & voSelectedNode.Name & "' is not connected")
                End If

                'Get the parser object from the node
                Dim loParserObj As Engine.ParserValueObject = loNode.ValueObject
                ' The parser is looked up by the node's data type through the element's own
                ' document.
                Dim loParserBase As Engine.ParserBaseClass = _
                    CType(voElement.Document.Finder(Engine.FindObjectType.fotParser, loNode.DataType), Engine.ParserBaseClass)

                If loParserBase Is Nothing Then
                    Err.Raise(-2147221504, , "Invalid Data type")
                End If


                'Then create instance of UI_DataDisplay from the parser object
                If loParserBase.DisplayDataTypeName = "" Then
                    Throw New ApplicationException("Displaying the data for '" & loParserBase.DisplayName() & "' nodes is not supported.")
                Else
                    ' The control type is found by name, then created with its parameterless
                    ' constructor; it must also implement IDataDisplay, or it is discarded.
                    mucDataView = CType(System.Activator.CreateInstance(oGetType(loParserBase.DisplayDataTypeName)), Windows.Forms.Control)
                    If Not TypeOf mucDataView Is Utility.IDataDisplay Then
                        mucDataView = Nothing
                        Err.Raise(-2147221504, , "Incompatible Data Display component")
                    End If
                    'display the parseobj in the UI_DataDisplay
                    CType(mucDataView, Utility.IDataDisplay).DisplayData(loNode)
                End If
            Catch loEx As Engine.ElementNodeException
                ' Node errors get a dedicated control that receives the exception itself, not just
                ' its message.
                mucDataView = New ucElementNodeErrorDisplay()
                CType(mucDataView, ucElementNodeErrorDisplay).Exception = CType(loEx, Engine.ElementNodeException)
            Catch ex As Exception
                Dim lsError As String = ex.Message()
                mucDataView = New ucNullUserProperty()
                CType(mucDataView, ucNullUserProperty).Text = lsError
            End Try
            'this must be called after the data display is created
            'so the control code can determine things like if the area supports multiple documents..
            mucDataView.Visible = False
            pnlDataDisplay.Controls.AddRange(New Control() {mucDataView})
            mucDataView.Dock = DockStyle.Fill
        Catch
        Finally
            mucDataView.Visible = True
            pnlDataDisplay.Visible = True
            pnlDataDisplay.ResumeLayout(True)
        End Try

    End Sub

#End Region

#Region " Libs "
    Private Sub mnuFileAddLib_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileAddLib.Click
        Try
            pAddRemoveLib()
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' A new libraries dialog is created on each call and given the document, the list's image list
    ''' and the undo manager. The Libraries branch is refreshed after ShowLibraries returns.
    ''' </summary>
    Private Sub pAddRemoveLib()
        mfrmLibraries = New frmReferences

        mfrmLibraries.ShowLibraries(moDoc, Me, ucLibList.ImageList, moUndo)
        ucLibList.RefreshBranch(Utility.TreeNodeTag.NodeType.Libraries, "", "")
    End Sub

    ''' <summary>
    ''' The property grid is shown only for library, template and property definition nodes, and
    ''' hidden for every other node type.
    ''' </summary>
    Private Sub ucLibList_evItemSelected(ByVal sender As Object, ByVal vnNodeType As Utility.TreeNodeTag.NodeType) Handles ucLibList.evItemSelected
        Select Case vnNodeType
            Case Utility.TreeNodeTag.NodeType.Library, _
                 Utility.TreeNodeTag.NodeType.Template, _
                 Utility.TreeNodeTag.NodeType.PropertyDef
                prgNode.Visible = True
            Case Else
                prgNode.Visible = False
        End Select
    End Sub

    Private Sub ucLibList_evEditTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs) Handles ucLibList.evEditTemplate
        Dim loCursor As Cursor = Nothing
        Try
            HourGlassCursor(loCursor, Me)
            pEditTemplate(e.Template)
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
        ' Runs after the Try/Catch, so the cursor is restored after both success and failure.
        RestoreCursor(loCursor, Me)
    End Sub

    Private Sub ucLibList_evNewTemplate(ByVal sender As Object, ByVal voLibrary As Engine.Library, ByVal vsType As String) Handles ucLibList.evNewTemplate
        Dim loCursor As Cursor = Nothing
        Try
            HourGlassCursor(loCursor, Me)
            ' The snapshot is taken before the template is added, so undo can return the library
            ' to its state without it; Validate records it under the given description.
            Dim loUndoSnap As Engine.ProjectSnapShot = moUndo.GetSnapShot(voLibrary)
            loUndoSnap.Validate("Creating new Template in Library '" & voLibrary.Name & "'")
            Dim loScriptTemplate As Engine.ScriptTemplate
            ' The new template starts with placeholder name and description texts and opens
            ' straight in the editor.
            loScriptTemplate = voLibrary.Templates.Add(vsType)
            loScriptTemplate.Name = "Enter Name here"
            loScriptTemplate.Description = "Enter Description here"
            pEditTemplate(loScriptTemplate)
        Catch loEx As Engine.BadOutputMapException
            MsgBox(loEx.Message & vbCrLf & vbCrLf & "The Output map must be correctly configured before creating any Script Templates", vbOKOnly, "Unable to Create Script Template")
        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
        RestoreCursor(loCursor, Me)
    End Sub

    Private Sub ucLibList_evDeleteTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs) Handles ucLibList.evDeleteTemplate
        Try
            Dim lsMsgText As String
            Dim loSnap As Engine.ProjectSnapShot
            Dim lsLib As String
            Dim lsUndoText As String
            lsUndoText = "Deleting of Template '" & e.Template.Name & "'"
            lsMsgText = "Are you sure you want to delete the Template '" & e.Template.Name & "' ?"

            If MsgBox(lsMsgText, vbYesNo, "Delete Template") = vbYes Then
                ' The library name is kept before removal, so the branch can still be refreshed by
                ' name afterwards.
                lsLib = e.Template.Templates.Library.Name
                ' Snapshot first, remove, then Validate, so the undo entry holds the library as it
                ' was before the delete.
                loSnap = moUndo.GetSnapShot(e.Template.Templates.Library)
                e.Template.Templates().Remove(e.Template.Key)
                loSnap.Validate(lsUndoText)
                ucLibList.RefreshBranch(Utility.TreeNodeTag.NodeType.Library, lsLib, "")
            End If

        Catch loEx As System.Exception
            ShowError(loEx)
        End Try
    End Sub

    Private Sub ucLibList_evTemplateSelected(ByVal sender As Object, ByVal e As TemplateEventArgs) Handles ucLibList.evTemplateSelected
        ' On Error Resume Next lets help still be shown if building the grid object fails.
        On Error Resume Next
        prgNode.SelectedObject = New clsTemplateProperties(e.Template)
        pShowTemplateHelp(e.Template)
    End Sub


#End Region

End Class
