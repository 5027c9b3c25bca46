Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The main window's menu commands that nothing else handles: Exit, the Help menu, template
''' management, the Send To ticks and the status bar flash.
''' </summary>
Partial Friend Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    ''' <summary>
    ''' Closing the window first raises Closing on its MDI children, so the project window asks to
    ''' save (mfrmRootElement_Closing) and its Cancel keeps the main window open.
    ''' </summary>
    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Try
            moProductIdentity.ShowAboutBox(Me, Me.GetType.Assembly)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuHelpRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpRegister.Click
        Try
            Call New frmEditLicence().EditLicence(Me, moProductIdentity)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuHelpVisualScribe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpVisualScribe.Click
        Try
            Help.ShowHelp(Me, modMainGUI.VsGUIHelpFile)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuHelpGettingStarted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpGettingStarted.Click
        pShowGettingStarted()
    End Sub

    Private Sub mnuHelpShowGettingStarted_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpShowGettingStarted.Click
        Try
            ' The tick goes on the item clicked too: under Mono the menu shown is a copy (see mnuGenSendTo_Popup).
            mnuHelpShowGettingStarted.Checked = Not mnuHelpShowGettingStarted.Checked
            CType(sender, MenuItem).Checked = mnuHelpShowGettingStarted.Checked
            moAppSettings.ShowGettingStarted = mnuHelpShowGettingStarted.Checked
            clsSettingsManager.Save(moAppSettings)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuProjectTemplateManage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProjectTemplateManage.Click
        Try
            If New frmManageTemplates().ShowForm(Me, moDoc) Then
                ucLibList.RefreshBranch(Utility.TreeNodeTag.NodeType.Libraries, "", "")
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The sender is the menu being opened (under Mono a copy merged into the MDI menu), so the
    ''' ticks go on the items the user sees.
    ''' </summary>
    Private Sub mnuGenSendTo_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGenSendTo.Popup
        On Error Resume Next
        pTickCurSendTo(CType(sender, MenuItem))
    End Sub

    ''' <summary>
    ''' Blinks the icon of the last warning or error for mnFlashCount ticks; then the next message
    ''' of any level may start a flash again.
    ''' </summary>
    Private Sub tmrFlash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrFlash.Tick
        mnFlashCount -= 1
        imgFlash.Visible = (mnFlashCount Mod 2 = 0) AndAlso mnFlashCount > 0
        If mnFlashCount <= 0 Then
            tmrFlash.Enabled = False
            mnFlashImage = Nothing
        End If
    End Sub

    Private Sub ucLibList_evCopyTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs) Handles ucLibList.evCopyTemplate
        Try
            Dim loSnap As ProjectSnapShot = moUndo.GetSnapShot(e.Template.Templates.Library)
            Dim loCopy As ScriptTemplate = e.Template.Templates.CopyTemplate(e.Template)
            loSnap.Validate("Copying of Template '" & e.Template.Name & "'", False)
            ucLibList.RefreshBranch(Utility.TreeNodeTag.NodeType.Library, loCopy.Templates.Library.Name, "")
            pEditTemplate(loCopy)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucLibList_evHelpTemplate(ByVal sender As Object, ByVal e As TemplateHelpEventArgs) Handles ucLibList.evHelpTemplate
        pDisplayURLHelp(e.HelpFile, "Template Help", "")
    End Sub

    ''' <summary>
    ''' A predefined property definition: selecting shows its data type's help; Edit and Delete act
    ''' on the definition as undo steps.
    ''' </summary>
    Private Sub ucLibList_evPropDefEvent(ByVal sender As Object, ByVal voPropDef As VarDefinition, ByVal vnEventType As ucLibraryList.LibListEventType) Handles ucLibList.evPropDefEvent
        Try
            Select Case vnEventType
                Case ucLibraryList.LibListEventType.Selected
                    pShowDataTypeHelp(moDoc.DocumentElement, voPropDef)
                Case ucLibraryList.LibListEventType.Edit
                    Call New frmEditSingleProperty().ShowForm(Me, voPropDef, moUndo, ucLibList.ImageList)
                Case ucLibraryList.LibListEventType.Delete
                    If modMainGUI.MsgBox("Are you sure you wish to delete the Property '" & voPropDef.Name & "'", MsgBoxStyle.OkCancel, "Delete Property") = MsgBoxResult.Ok Then
                        Dim loSnap As ProjectSnapShot = moUndo.GetSnapShot(moDoc)
                        voPropDef.VarDefinitions.Remove(voPropDef.Name)
                        loSnap.Validate("Deleting Property '" & voPropDef.Name & "'", False)
                    End If
            End Select
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucLibList_evNewPredefProperty(ByVal sender As Object, ByVal voLibrary As Library) Handles ucLibList.evNewPredefProperty
        Try
            Dim loSnap As ProjectSnapShot = moUndo.GetSnapShot(voLibrary)
            Dim loDef As VarDefinition = AddNewVarDef(voLibrary.PreDefinedProjectProperties, "PREDEF", "Predefined Property")
            loSnap.Validate("Creating Predefined Property in Library '" & voLibrary.Name & "'", False)
            Call New frmEditSingleProperty().ShowForm(Me, loDef, moUndo, ucLibList.ImageList)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucLibList_evProjectPropertiesEvent(ByVal sender As Object, ByVal vnEventType As ucLibraryList.LibListEventType) Handles ucLibList.evProjectPropertiesEvent
        Try
            If vnEventType = ucLibraryList.LibListEventType.New Then
                Call New frmEditRootProperties().ShowForm(moDoc.DocumentElement.Template, Me, moUndo, ucLibList.ImageList)
            Else
                pEditProjectProperties()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' A project property row (its tag holds the property's node): its value goes to the property
    ''' grid and data pane; the right button offers the property's menu.
    ''' </summary>
    Private Sub ucLibList_evNodeItemSelected(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ucLibList.evNodeItemSelected
        On Error Resume Next
        pDisplaySelectedNode(CType(CType(e.Node.Tag, Utility.TreeNodeTag).Value, Node))
    End Sub

    Private Sub ucLibList_evNodeItemRightClick(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ucLibList.evNodeItemRightClick
        Try
            Dim loNode As Node = CType(CType(e.Node.Tag, Utility.TreeNodeTag).Value, Node)
            poProjectPropertyRightclickMenu(loNode.NodeOfVarDef).Show(ucLibList, ucLibList.PointToClient(Cursor.Position))
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Getting Started opens once, when the window is first shown and the setting asks for it
    ''' (Shown too: Mono drops the activation that comes while the start-up load disables the window).
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        If mbFirstActivation Then
            mbFirstActivation = False
            If moAppSettings.ShowGettingStarted Then pShowGettingStarted()
        End If
    End Sub

    ''' <summary>
    ''' Only the generation of chosen elements reports its progress; the bar is painted at once, as
    ''' generating holds the window.
    ''' </summary>
    Private Sub moDoc_PercentGenerated(ByVal sender As Object, ByVal e As PercentDoneArgs) Handles moDoc.PercentGenerated
        On Error Resume Next
        prgGen.Value = e.PercentDone
        prgGen.Refresh()
    End Sub

    ''' <summary>
    ''' A project property's new value shows in the property grid, and in the data pane when it is
    ''' the property shown there.
    ''' </summary>
    Private Sub moRootElement_PropertyNodeValueChanged(ByVal sender As Object, ByVal e As Element.NodeEventArgs) Handles moRootElement.PropertyNodeValueChanged
        On Error Resume Next
        Dim loShown As clsNodeProperties = TryCast(prgNode.SelectedObject, clsNodeProperties)
        prgNode.Refresh()
        If loShown IsNot Nothing AndAlso loShown.Node.NodeOfElement Is moRootElement AndAlso loShown.Node.NodeOfVarDef.Name = e.PropertyName Then
            pShowData(moRootElement, loShown.Node.NodeOfVarDef)
        End If
    End Sub

    Private Sub lblStatus_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.BackColorChanged
        pSetStatusBarColor()
    End Sub

    Private Sub frmLibraries_evLibraryAdded(ByVal vsLibraryName As String)
        pAddMessageToList("Library '" & vsLibraryName & "' registered", Document.DocMessageType.dmtInfo)
    End Sub

End Class
