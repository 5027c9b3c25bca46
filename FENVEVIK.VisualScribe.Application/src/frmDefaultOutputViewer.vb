' Shows the outputs of one generation run as editor tabs, with a tree of warnings and errors and a
' call-stack tree that highlights where each message arose. SetupResults must be called first: it
' stores the document, result and save settings, builds one tab per generated output (auto-saving
' where allowed), then fills the warning tree and sets the caption. Output indices run from 1 and
' are kept as strings in tab Tags and collection keys, so tabs, editors, saves and tree items can
' find one another. Saving goes through pSave and pSaveScript, which write to the per-output file
' name held in the generation settings and raise StatusMessage.
Imports FENVEVIK.VisualScribe.Engine
Imports System.IO

Friend Class frmDefaultOutputViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Document whose OutputMap supplies the number of outputs and their display names.
    ''' </summary>
    Private moDoc As Document
    Private moRes As GenerateResult
    ''' <summary>
    ''' Editor controls keyed by output index as a string, e.g. output 3 under "3"; read by
    ''' pSaveScript and trvWarnings_AfterSelect.
    ''' </summary>
    Private mcolTabControl As Collection

    ''' <summary>
    ''' Source viewer that a call-stack selection fills; replaced by a fresh instance whenever it
    ''' closes.
    ''' </summary>
    Private WithEvents mfrmSource As New frmShowSource

    ''' <summary>
    ''' Running total of warning nodes, added to by pPopulateWarnings and used for the caption.
    ''' </summary>
    Private mnWarningsCount As Integer
    ''' <summary>
    ''' First set from the overall result only, for auto-save checks, then recomputed by
    ''' pPopulateWarnings to include per-output errors.
    ''' </summary>
    Private mbGotError As Boolean = False
    Private mbAutoSave As Boolean
    Private mbSaveIfWarnings As Boolean
    Private moGenSettings As CustomProperty
    Private mbTrialMode As Boolean
    Private moProductIdentity As Overlay.IProductIdentity

    'One statusmessage is passed for every saved file
    Public Event StatusMessage(ByVal sender As Object, ByVal e As Engine.StatusMessageEventArgs)

    ''' <summary>
    ''' The call order matters: tabs (and auto-saves) are built while mbGotError reflects only the
    ''' overall error, and the caption is built after pPopulateWarnings has recounted. With an error
    ''' and 2 warnings the caption ends "1 Error, 2 warnings"; with 2 warnings alone it ends "2
    ''' warnings"; with neither it ends "Successful".
    ''' </summary>
    Public Sub SetupResults(ByVal voResult As GenerateResult, ByVal voDoc As Document, ByVal vbTrialMode As Boolean, _
                            ByVal vbAutoSave As Boolean, ByVal vbSaveIfWarnings As Boolean, ByVal voGenSettings As CustomProperty, ByVal voProductIdentity As Overlay.IProductIdentity)
        moDoc = voDoc
        moRes = voResult
        Me.mbAutoSave = vbAutoSave
        Me.mbSaveIfWarnings = vbSaveIfWarnings
        mbGotError = Not (moRes.ScriptError Is Nothing)
        moGenSettings = voGenSettings
        mbTrialMode = vbTrialMode
        moProductIdentity = voProductIdentity

        Call pCreateTabs(Not vbTrialMode)
        Call pPopulateWarnings()

        Dim sTitle As String = ""

        If mbGotError Then
            sTitle = sTitle & "1 Error"
        End If

        If mnWarningsCount > 0 Then
            sTitle += IIf(sTitle = "", "", ", ") + CStr(mnWarningsCount) + " warnings"
        End If

        ' Opens the warnings panel whenever there is anything to show.
        chkShowWarnings.Checked = mnWarningsCount > 0 Or mbGotError
        If sTitle = "" Then sTitle = "Successful"

        sTitle = "Generation Result at " & Format(Now, "Medium Time") & " - " & sTitle
        Text = sTitle

    End Sub

    Private Sub pnlWarnings_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWarnings.VisibleChanged
        ' Failures while resyncing the splitter are ignored.
        On Error Resume Next

        ' The warnings Splitter will not show itself properly unless we 
        ' explicitly ask it to - so we have defined our own 'visibility'
        ' to replace the (overriden off reference) .Visible property.
        splitWarnings.Visible = pnlWarnings.Visible
        ' Changes the z-order, which Windows Forms uses to lay out docked controls, so the
        ' splitter and scripts panel are placed relative to the warnings panel.
        splitWarnings.BringToFront()
        pnlScripts.BringToFront()

    End Sub

    ''' <summary>
    ''' Adds a tab only for outputs the result generated; skipped indices leave gaps, so tabs are
    ''' found by Tag, not by position. The caller passes Not trial mode, so each editor's TrialMode
    ''' equals the form's trial flag.
    ''' </summary>
    Private Sub pCreateTabs(ByVal vbAllowCutCopy As Boolean)
        Dim lnScript As Integer
        Dim lnCount As Integer = 0
        Dim loTab As TabPage
        Dim hwnd As IntPtr
        Dim loEditTab As ucOutputViewerTab

        mcolTabControl = New Collection

        With moDoc.OutputMap
            For lnScript = 1 To .Outputs
                If Not moRes.Script(lnScript) Is Nothing Then
                    lnCount += 1
                    loTab = New TabPage
                    tabScripts.TabPages.Add(loTab)
                    loEditTab = New ucOutputViewerTab
                    ' The same index string is used as editor Tag, tab Tag and collection key.
                    loEditTab.Tag = CStr(lnScript)
                    loEditTab.TrialMode = Not vbAllowCutCopy
                    loEditTab.ProductIdentity = moProductIdentity
                    mcolTabControl.Add(loEditTab, CStr(lnScript))
                    ' Put the script into the texbox.
                    loEditTab.Script = moRes.Script(lnScript).ScriptXML
                    AddHandler loEditTab.SaveClick, AddressOf Save_Click
                    AddHandler loEditTab.SaveAsClick, AddressOf SaveAs_Click
                    AddHandler loEditTab.SaveAllClick, AddressOf mnuSaveAllGen_Click
                    loTab.Text = .OutputName(lnScript)
                    loTab.Tag = CStr(lnScript)
                    loTab.Controls.AddRange(New System.Windows.Forms.Control() {loEditTab})
                    loEditTab.Dock = DockStyle.Fill
                    ' Runs after the editor is in the collection, because pSaveScript looks it up
                    ' there to set its status.
                    Call pInitSaveScript(lnScript, loEditTab)
                End If
            Next
        End With

        ' With one tab the per-tab buttons suffice; with none the menu item stays visible.
        If lnCount = 1 Then
            mnuSaveAllGen.Visible = False
        End If

        ' Horrible redrawing hack needed to re-show the menu-item.
        hwnd = Me.mnuFile.Handle

    End Sub

    ''' <summary>
    ''' The sender is the editor whose Tag holds its output index, e.g. "2" gives 2.
    ''' </summary>
    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lnScript As Integer

        Try
            lnScript = CInt(Val(CType(sender, ucOutputViewerTab).Tag))
            Call pSave(lnScript)


        Catch ex As BadLicenceException
            pPromptForBuy()
        Catch ex As System.Exception
            ShowError(ex, "Script Saving Error")
        End Try

    End Sub


    ''' <summary>
    ''' Saves to the stored file name; if none is set, it falls back to the Save As dialog. All
    ''' exceptions are handled here, so callers such as Save All keep going to the next output.
    ''' </summary>
    Private Sub pSave(ByVal vnOutput As Integer)
        Try
            Call pSaveScript(vnOutput)
        Catch ex As FileNameNotSetException
            Try
                Call pSaveAs(vnOutput)
            Catch bl As BadLicenceException
                pPromptForBuy()
            Catch ex2 As System.Exception
                ShowError(ex2, "")
            End Try
        Catch ex As BadLicenceException
            pPromptForBuy()
        Catch ex As System.Exception
            ShowError(ex, "Script Saving Error")
        End Try
    End Sub

    Private Sub SaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lnScript As Integer

        Try
            lnScript = CInt(Val(CType(sender, ucOutputViewerTab).Tag))
            Call pSaveAs(lnScript)


        Catch ex As BadLicenceException
            pPromptForBuy()
        Catch ex As System.Exception
            ShowError(ex, "Script Saving Error")
        End Try
    End Sub

    ''' <summary>
    ''' Trial-licence message used whenever a save throws BadLicenceException.
    ''' </summary>
    Private Sub pPromptForBuy()
        pPromptForBuy("The evaluation version of " & moProductIdentity.ProductName & " does not allow Output Script saving.", _
            "to purchase your fully licenced copy of " & moProductIdentity.ProductName & ".")
    End Sub

    Private Sub pPromptForBuy(ByVal vsMainMessage As String, ByVal vsClickMessage As String)
        Dim loPrompt As New frmPurchasePrompt
        loPrompt.MainMessage = vsMainMessage
        loPrompt.ClickHereMessage = vsClickMessage
        loPrompt.ShowForm(moProductIdentity.OrderWebSite, Me.ParentForm)
    End Sub


    ''' <summary>
    ''' Checks are made in order: whole generation, auto-save on, no error, no warnings in this
    ''' output unless saving with warnings is allowed, a file name set. Only when all pass is the
    ''' file written. A partial generation without auto-save leaves the status unchanged. Any
    ''' failure, such as the licence exception in trial mode, is shown as an error status on the tab
    ''' rather than raised.
    ''' </summary>
    Private Sub pInitSaveScript(ByVal vnScript As Integer, ByVal voTab As ucOutputViewerTab)
        Dim lsSaveFileName As String
        Try
            lsSaveFileName = ScriptFileName(vnScript).Value()

            If moRes.WholeScriptGenerated Then
                If mbAutoSave Then
                    If mbGotError Then
                        voTab.Status = "Unable to Auto Save " & moDoc.OutputMap.OutputName(vnScript) & " - Errors present"
                        RaiseEvent StatusMessage(Me, New Engine.StatusMessageEventArgs(voTab.Status, Document.DocMessageType.dmtError))

                    ElseIf (moRes.Script(vnScript).Warnings.Count > 0) And (Not mbSaveIfWarnings) Then
                        voTab.Status = "Unable to Auto Save the Script - Warnings are present"
                        RaiseEvent StatusMessage(Me, New Engine.StatusMessageEventArgs(voTab.Status, Document.DocMessageType.dmtError))

                    ElseIf lsSaveFileName = "" Then
                        voTab.Status = "Unable to Auto Save " & moDoc.OutputMap.OutputName(vnScript) & " - Filename not yet specified"
                        RaiseEvent StatusMessage(Me, New Engine.StatusMessageEventArgs(voTab.Status, Document.DocMessageType.dmtError))

                    Else
                        Call pSaveScript(vnScript)
                        ' Replaces the "Saved to" status that pSaveScript has just set.
                        voTab.Status = moDoc.OutputMap.OutputName(vnScript) & " Auto Saved to " & lsSaveFileName
                        RaiseEvent StatusMessage(Me, New Engine.StatusMessageEventArgs(voTab.Status, Document.DocMessageType.dmtInfo))
                    End If
                Else
                    voTab.Status = "Choose the Save button to the left to save this " & moDoc.OutputMap.OutputName(vnScript)
                End If

            ElseIf mbAutoSave Then
                voTab.Status = "Auto Save is not performed on partial Generations"
            End If
        Catch ex As Exception
            voTab.StatusIsError = True
            voTab.Status = "Error Saving File: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the dialog saves nothing; on OK the chosen name is stored in the settings first,
    ''' so later plain saves reuse it.
    ''' </summary>
    Private Sub pSaveAs(ByVal vnScript As Integer)
        dlgSave.Title = "Save " & moDoc.OutputMap.OutputName(vnScript) & " as"

        If dlgSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ScriptFileName(vnScript).Value = dlgSave.FileName
            pSaveScript(vnScript)
        End If

    End Sub

    ''' <summary>
    ''' The licence check comes before the file-name check, so in trial mode Save never opens the
    ''' dialog. Writes the Script text of the result, not the ScriptXML shown in the editor, and
    ''' replaces any existing file.
    ''' </summary>
    Private Sub pSaveScript(ByVal vnScript As Integer)

        ' (Saving must be frozen for a Trial version)
        If mbTrialMode Then
            Throw New Engine.BadLicenceException("Unable to Save Scripts with a Trial Licence")
        End If

        Dim sFileName As String

        Dim textWriter As StreamWriter
        Dim oThisEditor As ucOutputViewerTab

        sFileName = ScriptFileName(vnScript).Value()
        If sFileName = "" Then
            Throw New Engine.FileNameNotSetException("Filename has not yet been specified")
        End If

        ' Create a file to write to.
        textWriter = File.CreateText(sFileName)

        Try
            textWriter.Write(moRes.Script(vnScript).Script)
        Finally
            ' Closes the writer even if writing fails, so the file is not left open.
            textWriter.Close()
        End Try

        ' Status and event failures are swallowed so that a completed write is not reported as a
        ' failed save.
        Try
            oThisEditor = CType(mcolTabControl.Item(CStr(vnScript)), ucOutputViewerTab)
            oThisEditor.Status = "Saved to " & sFileName
            RaiseEvent StatusMessage(Me, New Engine.StatusMessageEventArgs("Saved " & moDoc.OutputMap.OutputName(vnScript) & " to " & sFileName, Document.DocMessageType.dmtInfo))
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Per-output save location in the settings, under SAVETO and LOCATION, keyed by the output
    ''' index as a string.
    ''' </summary>
    Private Function ScriptFileName(ByVal vnScript As Integer) As CustomProperty
        ScriptFileName = moGenSettings.SubItem("SAVETO").SubItem("LOCATION", CStr(vnScript))
    End Function

    ''' <summary>
    ''' Image indices for the tree nodes; warning nodes pass 0 directly.
    ''' </summary>
    Private Enum IconsList
        Warning = 0
        [ErrorIcon] = 1
    End Enum

    ''' <summary>
    ''' Tree payload for one warning or error. The message-only constructor is for an error with no
    ''' placeholder, so Warning returns Nothing and OutputIndex returns 0.
    ''' </summary>
    Private Class WarningItem
        Private moWarn As Engine.DualScriptPlaceHolder
        Private mnOutput As Integer
        Private msMessage As String

        Friend Sub New(ByVal vsMessage As String)
            msMessage = vsMessage & " (no script context available)"
        End Sub

        Friend Sub New(ByVal vnOutIndex As Integer, ByVal oWarn As Engine.DualScriptPlaceHolder)
            moWarn = oWarn
            mnOutput = vnOutIndex
            msMessage = oWarn.Output.Message
        End Sub

        Public Function Warning() As Engine.DualScriptPlaceHolder
            Warning = moWarn
        End Function

        Public Function OutputIndex() As Integer
            OutputIndex = mnOutput
        End Function

        Public Overrides Function ToString() As String
            ToString = msMessage
        End Function

    End Class

    ''' <summary>
    ''' One level of a placeholder chain, paired with the editor that shows its output; ToString
    ''' gives the call-stack label.
    ''' </summary>
    Private Class StackItem

        Private moWarn As Engine.DualScriptPlaceHolder
        Private moEditTab As ucOutputViewerTab

        Friend Sub New(ByVal voWarn As Engine.DualScriptPlaceHolder, ByVal voInTab As ucOutputViewerTab)
            moWarn = voWarn
            moEditTab = voInTab
        End Sub

        ReadOnly Property Tab() As ucOutputViewerTab
            Get
                Return moEditTab
            End Get
        End Property

        Public Overrides Function ToString() As String
            With moWarn
                If .InElement Is Nothing Then
                    ToString = " (no Element)"
                Else
                    ToString = "Element '" & .InElement.Name & "'"
                End If
            End With

        End Function

        ReadOnly Property Warning() As Engine.DualScriptPlaceHolder
            Get
                Return moWarn
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Adds one node per warning for each generated output, then at most one error node for the
    ''' whole tree: the first output with an error wins, and the overall error is added only if no
    ''' output had one. The check box and Show Source button are shown only if at least one node was
    ''' added.
    ''' </summary>
    Private Sub pPopulateWarnings()
        Dim lnScript As Integer
        Dim loRes As Engine.ScriptResult
        Dim loWarn As Engine.DualScriptPlaceHolder
        Dim loItem As WarningItem
        Dim loNode As TreeNode = Nothing

        trvWarnings.Nodes.Clear()
        mbGotError = False

        For lnScript = 1 To moDoc.OutputMap.Outputs
            loRes = moRes.Script(lnScript)
            If Not loRes Is Nothing Then
                For Each loWarn In loRes.Warnings

                    loItem = New WarningItem(lnScript, loWarn)
                    loNode = New TreeNode(loItem.ToString, 0, 0)
                    loNode.Tag = loItem
                    trvWarnings.Nodes.Add(loNode)
                    mnWarningsCount += 1

                Next

                ' Not applies to each comparison before And, so both conditions must hold.
                If Not loRes.ScriptError Is Nothing And Not mbGotError Then
                    mbGotError = True
                    loItem = New WarningItem(lnScript, loRes.ScriptError.ScriptLocation)
                    loNode = New TreeNode(loItem.ToString, [IconsList].ErrorIcon, [IconsList].ErrorIcon)
                    loNode.Tag = loItem
                    trvWarnings.Nodes.Add(loNode)
                    ' only use the first error from any relevant Script Result.
                End If
            End If
        Next

        If Not moRes.ScriptError Is Nothing And Not mbGotError Then
            mbGotError = True
            loItem = New WarningItem(moRes.ScriptError.ErrorString)
            loNode = New TreeNode(loItem.ToString, [IconsList].ErrorIcon, [IconsList].ErrorIcon)
            loNode.Tag = loItem
            trvWarnings.Nodes.Add(loNode)
        End If


        chkShowWarnings.Visible = Not loNode Is Nothing
        cmdShowSource.Visible = Not loNode Is Nothing

    End Sub

    Private Sub chkShowWarnings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowWarnings.CheckedChanged
        pnlWarnings.Visible = chkShowWarnings.Checked
    End Sub

    ''' <summary>
    ''' Builds the call stack for the chosen message: each SubPlace becomes a child of the previous
    ''' level, e.g. a chain A then B then C gives A containing B containing C. Selecting the deepest
    ''' node runs trvCallStack_AfterSelect, and the matching tab is brought forward. An error with
    ''' no placeholder just clears the stack.
    ''' </summary>
    Private Sub trvWarnings_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvWarnings.AfterSelect
        Dim lnOutput As Integer
        Dim loItem As WarningItem
        Dim loTab As TabPage = Nothing
        Dim loTreeNode As TreeNode = Nothing
        Dim loPrevTreeNode As TreeNode = Nothing
        Dim loStackItem As StackItem
        Dim loWarn As Engine.DualScriptPlaceHolder
        Dim loEditTab As ucOutputViewerTab

        If TypeOf e.Node.Tag Is WarningItem Then

            loItem = CType(e.Node.Tag, WarningItem)
            loWarn = loItem.Warning

            trvCallStack.Nodes.Clear()

            If Not loWarn Is Nothing Then
                lnOutput = loItem.OutputIndex
                loEditTab = CType(mcolTabControl.Item(CStr(lnOutput)), ucOutputViewerTab)

                ' Finds the tab page for this output by the Tag set in pCreateTabs.
                For Each loTab In tabScripts.TabPages
                    If loTab.Tag = CStr(lnOutput) Then Exit For
                Next

                While Not loWarn Is Nothing
                    loStackItem = New StackItem(loWarn, loEditTab)
                    loTreeNode = New TreeNode(loStackItem.ToString)
                    loTreeNode.Tag = loStackItem

                    If loPrevTreeNode Is Nothing Then
                        trvCallStack.Nodes.Add(loTreeNode)
                    Else
                        loPrevTreeNode.Nodes.Add(loTreeNode)
                    End If

                    ' Each stack node takes the warning or error icon of the chosen message.
                    loTreeNode.ImageIndex = e.Node.ImageIndex
                    loTreeNode.SelectedImageIndex = e.Node.ImageIndex

                    loPrevTreeNode = loTreeNode
                    loWarn = loWarn.SubPlace
                End While

                trvCallStack.SelectedNode = loTreeNode
                tabScripts.SelectedTab = loTab
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the output script of the chosen level into its editor and highlights the node there,
    ''' and gives the source viewer the matching source script and node, which Show Source then
    ''' displays.
    ''' </summary>
    Private Sub trvCallStack_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvCallStack.AfterSelect
        Dim loStackItem As StackItem

        loStackItem = Nothing

        Try
            If TypeOf e.Node.Tag Is StackItem Then
                loStackItem = CType(e.Node.Tag, StackItem)

                With loStackItem.Tab

                    .Script = (loStackItem.Warning.Output.Script())
                    .HighlightScriptNode = loStackItem.Warning.Output.Node
                    mfrmSource.oText = loStackItem.Warning.Source.Script
                    mfrmSource.oHighlight = loStackItem.Warning.Source.Node

                    ' An owned form stays above this form and is minimised and closed with it.
                    Me.AddOwnedForm(mfrmSource)

                    cmdShowSource.Enabled = True

                    'set focus back to tree, so tab followed by enter will work
                    trvCallStack.Focus()

                End With
            End If

        Catch ex As System.Exception
            loStackItem.Tab.Visible = True
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the viewer as filled by the last call-stack selection; the button stays disabled until
    ''' such a selection.
    ''' </summary>
    Private Sub cmdShowSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowSource.Click
        Try
            mfrmSource.Show()
        Catch ex As System.Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' A closed form cannot be shown again, so a new instance is made; assigning the WithEvents
    ''' field rewires this handler to it. The button waits for the next selection to fill the new
    ''' viewer.
    ''' </summary>
    Private Sub mfrmSource_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSource.Closed
        mfrmSource = New frmShowSource
        cmdShowSource.Enabled = False
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also wired to each editor's Save All button. Outputs without a stored file name each open
    ''' their own Save As dialog.
    ''' </summary>
    Private Sub mnuSaveAllGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAllGen.Click
        Dim lnScript As Integer

        Try
            For lnScript = 1 To moDoc.OutputMap.Outputs
                If Not moRes.Script(lnScript) Is Nothing Then
                    pSave(lnScript)
                End If
            Next
        Catch ex As System.Exception
            ShowError(ex, "Script Saving Error")
        End Try

    End Sub

    Private Sub frmDefaultOutputViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = VsGUIHelpFile()
    End Sub

End Class
