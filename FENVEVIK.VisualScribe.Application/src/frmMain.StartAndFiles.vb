' Runs the main window's startup and project lifecycle: ShowMainForm records the product identity
' and start-up file, loads settings and shows the form modally, and pInitForm builds the 'send to'
' and settings menus, handles the trial screen and loads a project. pAutoLoadDoc, FileOpen and
' pFileNew open or create a Document, with its ProjectUndo and root element, and rebuild the help
' menu from the document's parser assemblies. FileClose and pFileClose drop those shared fields
' and reset the menus. Undoable menu actions take a ProjectSnapShot before changing state and
' validate it afterwards.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Overlay

Partial Friend Class frmMain
    Inherits VisualScribe.Utility.PositionSavableForm

#Region "Member Variables"
    ''' <summary>
    ''' Declared WithEvents, so handlers with Handles clauses on these fields follow whatever object
    ''' is assigned, and setting a field to Nothing detaches them.
    ''' </summary>
    Private WithEvents moDoc As Document
    Private WithEvents moUndo As ProjectUndo

    Private WithEvents mfrmLibraries As frmReferences
    Private WithEvents moElemProperties As Engine.Element
    Private WithEvents moSnapShotElemName As ProjectSnapShot
    Private WithEvents moLibraries As Engine.Libraries
    Private WithEvents momnuUndoNew As MenuItem

    Private WithEvents moRootElement As RootElement

#End Region

    Public Sub ShowMainForm(ByVal voOverlay As Overlay.IProductIdentity, Optional ByVal vsOpenFile As String = "")
        moProductIdentity = voOverlay
        modError.SetMessageBoxTitle(moProductIdentity.ProductName)

        msOpenFile = vsOpenFile
        ' Quotes are stripped only when the argument both starts and ends with one, so
        ' "proj.vsdoc" becomes proj.vsdoc. A lone quote character passes both tests and trims to
        ' empty, which makes pAutoLoadDoc create a new project.
        If msOpenFile.StartsWith("""") AndAlso _
            msOpenFile.EndsWith("""") Then
            msOpenFile = msOpenFile.TrimEnd(""""c)
            msOpenFile = msOpenFile.TrimStart(""""c)
        End If

        Me.HelpProvider1.HelpNamespace = modMainGUI.VsGUIHelpFile

        ' Settings are loaded here, before the form is shown, so moAppSettings is already set when
        ' startup code reads it.
        pDoAppSettings()

        ' Modal, so this call does not return until the main window closes.
        Me.ShowDialog()
    End Sub

    Friend ReadOnly Property ProductIdentity() As Overlay.IProductIdentity
        Get
            Return moProductIdentity
        End Get
    End Property

    Private Sub pInitForm()
        Try
            Dim frmAV As frmAskVideo
            Dim colProcessResult As New Collection
            Dim oProcessResult As Utility.ProcessResult


            pDoSplash()
            Me.Text = moProductIdentity.ProductName()

            pSetStatusBarColor()

            ' The default viewer is the only 'send to' destination added here, keyed by its
            ' DisplayName. mcolSendto holds the same collection so later clicks can find a
            ' destination by menu text.
            oProcessResult = poDefaultViewer()
            colProcessResult.Add(oProcessResult, oProcessResult.DisplayName)

            mcolSendto = colProcessResult

            pPopulateSendToMenuItems(colProcessResult) ' add menu items for each 'send to' destination, at start so they appear in order
            pPopulateConfigSendToMenuItems(colProcessResult)

            ucWindowList.Init(Me)
            ' Under Mono closing a child window makes the next one active without MdiChildActivate.
            For Each loClient As Control In Me.Controls
                If TypeOf loClient Is MdiClient Then AddHandler loClient.ControlRemoved, AddressOf MdiClient_ControlRemoved
            Next

            ' The trial screen comes before the project loads, and the video prompt comes after
            ' it.
            pDoTrialSplash()
            pAutoLoadDoc()

            frmAV = New frmAskVideo
            If moAppSettings.ShowVideoPromptOnStartup Then
                ' A False result from the prompt turns it off for later starts and saves that
                ' choice at once.
                If frmAV.ShowForm(moProductIdentity.ProductName) = False Then
                    moAppSettings.ShowVideoPromptOnStartup = False
                    clsSettingsManager.Save(moAppSettings)
                End If
            End If

        Catch oEx As Exception
            pAddMessageToList(oEx.Message, Document.DocMessageType.dmtError)
            ShowError(oEx, "")
            Try
                ' Any project left half-loaded by the failure is released. A failure while closing
                ' goes to LogAndThrow.
                FileClose()
            Catch ex As Exception
                LogAndThrow(ex)
            End Try
        End Try
    End Sub

    Private Sub mnuHelpRegtrial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRegtrial.Click
        Try
            Dim frm As New frmTrialSplash
            frm.ShowTheForm(Me, moProductIdentity, moAppSettings)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pDoTrialSplash()
        Try
            ' Licensed copies hide the register/trial menu item. Trial copies show the trial
            ' screen only while the setting allows it. Any exception here is caught and ignored,
            ' so startup carries on.
            If Document.GetLicense.IsTrial Then
                If moAppSettings.ShowRegTrialScreen Then
                    Dim frm As New frmTrialSplash
                    frm.ShowTheForm(Me, moProductIdentity, moAppSettings)
                End If
            Else
                mnuHelpRegtrial.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pDoSplash()
        moProductIdentity.SplashScreen()
    End Sub

    Private Sub pDoAppSettings()
        moAppSettings = clsSettingsManager.Load()
        mnuHelpShowGettingStarted.Checked = moAppSettings.ShowGettingStarted
    End Sub

    Private Sub pPopulateSendToMenuItems(ByVal colSendToInstances As Collection)
        'This sub creates the menu items that allow a user to select where the output is sent.
        Dim oProcess As Utility.ProcessResult
        Dim omnuItem As MenuItem

        ' One item per destination, with its DisplayName as the text. SelectSendTo_Click relies on
        ' that text matching the key in mcolSendto.
        For Each oProcess In colSendToInstances
            omnuItem = New MenuItem()
            omnuItem.Text = oProcess.DisplayName
            AddHandler omnuItem.Click, AddressOf SelectSendTo_Click
            mnuGenSendTo.MenuItems.Add(omnuItem)
        Next

        Dim n As IntPtr = Me.mnuGenSendTo.Handle
    End Sub

    Private Sub pPopulateHelpMenus(ByVal voDoc As Document)
        Dim sPath As String

        Dim omnuItem As MenuItem
        Dim sFile As String = ""
        Dim sHelpFiles As String() = System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(Me.GetType.Assembly.Location), "*.chm")

        ' need to remove old - incase we load a new document
        Dim mlItemIndex As Integer = 0
        With mnuHelp.MenuItems
            Do While mlItemIndex <= .Count - 1
                omnuItem = Me.mnuHelp.MenuItems(mlItemIndex)
                sFile = ""
                Try
                    sFile = mcolHelpMenu.Item(omnuItem.Text)
                Catch ex As Exception
                    'Do nothing
                End Try
                If sFile <> "" Then
                    RemoveHandler omnuItem.Click, AddressOf mnuCHMHelp_Click
                    mnuHelp.MenuItems.Remove(omnuItem)
                Else
                    mlItemIndex += 1
                End If
            Loop
        End With

        mcolHelpMenu = New Collection

        Dim mcolHelpAssemblies As New Collection
        ' Assemblies are keyed by file location. A second parser from the same assembly makes
        ' Collection.Add throw on the duplicate key, which is ignored, so each assembly is listed
        ' once.
        For I As Integer = 1 To voDoc.Finder.Count(FindObjectType.fotParser)
            Dim mc As ParserBaseClass = voDoc.Finder.Item(FindObjectType.fotParser, I)
            Try
                mcolHelpAssemblies.Add(mc.GetType.Assembly, mc.GetType.Assembly.Location)
            Catch
            End Try
        Next

        For Each mAssembly As System.Reflection.Assembly In mcolHelpAssemblies

            ' The help file must sit beside the assembly with the same base name, e.g. Parser.dll
            ' looks for Parser.chm in that folder.
            sPath = System.IO.Path.GetDirectoryName(mAssembly.Location) & "\" & System.IO.Path.GetFileNameWithoutExtension(mAssembly.Location) & ".chm"
            If System.IO.File.Exists(sPath) Then
                omnuItem = New MenuItem()
                Dim ct = DirectCast(mAssembly.GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), True)(0), System.Reflection.AssemblyTitleAttribute)

                omnuItem.Text = ct.Title & " Help"
                Try
                    mcolHelpMenu.Add(sPath, omnuItem.Text)
                Catch
                End Try
                AddHandler omnuItem.Click, AddressOf mnuCHMHelp_Click
                ' Inserted at position 1, so each new entry lands directly below the first Help
                ' item, above any help entries added before it.
                mnuHelp.MenuItems.Add(1, omnuItem)
            End If
        Next

        Dim n As IntPtr = Me.mnuHelp.Handle

        ' Find the undo menu item
        momnuUndoNew = Me.Menu.MenuItems(mnuEdit.Index).MenuItems(mnuEditUndo.Index)

    End Sub

    Private Sub pPopulateConfigSendToMenuItems(ByVal colSendToInstances As Collection)
        'This sub creates the 'menu' config items for each sendto target in the application.
        Dim oProcess As Utility.ProcessResult
        Dim omnuItem As MenuItem

        ' Keys are DisplayName plus " Settings", the same text as the menu item, which is how
        ' ConfigSendTo_Click finds the destination.
        mcolSendToOptions = New Collection

        For Each oProcess In colSendToInstances
            omnuItem = New MenuItem()
            omnuItem.Text = oProcess.DisplayName & " Settings"
            ' MergeOrder 100 places these items late when this menu is merged with another.
            omnuItem.MergeOrder = 100
            AddHandler omnuItem.Click, AddressOf ConfigSendTo_Click
            mnuGenerate.MenuItems.Add(omnuItem)
            mcolSendToOptions.Add(oProcess, omnuItem.Text)
        Next

        Dim n As IntPtr = Me.mnuGenerate.Handle

    End Sub

    Private Function poGetCurSendTo() As Utility.ProcessResult
        ' If SendTo is not a key in mcolSendto, the lookup error is skipped and the function
        ' returns Nothing.
        On Error Resume Next
        Return mcolSendto.Item(SendTo)
    End Function

    Private Sub SelectSendTo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Respond to user selecting a 'send to' option
        Try
            If TypeOf sender Is MenuItem Then
                Dim omnuItem As MenuItem = CType(sender, MenuItem)
                ' Choosing the destination that is already selected does nothing, so it adds no
                ' undo step.
                If Me.SendTo <> omnuItem.Text Then
                    ' The lookup throws if the text is not a registered destination, before SendTo
                    ' or the snapshot is touched.
                    Dim oProcess As Utility.ProcessResult = mcolSendto.Item(omnuItem.Text)
                    ' The snapshot is taken before SendTo changes and validated afterwards, so the
                    ' change is captured against the earlier state.
                    Dim osnapshot As ProjectSnapShot = moUndo.GetSnapShot(moDoc)
                    SendTo = omnuItem.Text
                    osnapshot.Validate("Selecting a 'Send To' option", False)
                End If
            End If
        Catch oEx As Exception
            ShowError(oEx, "")
        End Try
    End Sub

    Private Sub ConfigSendTo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is MenuItem Then
                Dim omnuItem As MenuItem = CType(sender, MenuItem)
                Dim oProcess As Utility.ProcessResult = mcolSendToOptions.Item(omnuItem.Text)

                ' Taken before Configure runs. It is validated only when Configure returns True,
                ' so cancelled or unchanged dialogs add no undo step.
                Dim osnapshot As ProjectSnapShot = moUndo.GetSnapShot(moDoc)
                Dim lbWasChanged As Boolean
                lbWasChanged = oProcess.Configure(Me, poProcessResultItemConfig(oProcess), poProcessResultGeneralConfig)

                If lbWasChanged Then
                    osnapshot.Validate("Editing of Configuration of '" & oProcess.DisplayName & "'", False)
                End If
            End If
        Catch oEx As Exception
            ShowError(oEx, "")
        End Try

    End Sub

    Private Sub pFormInit()
        modMainGUI.SetFormIcon(Me, ucLibList.ImageList(), IconType.Program_Large)

        Call pSynchroniseToolstripColor()
    End Sub

    Private Sub pShowGettingStarted()
        ' Errors such as a missing help file are skipped, so the command silently does nothing.
        On Error Resume Next

        Dim po As System.Diagnostics.ProcessStartInfo

        Dim psCHMFileName As String = System.IO.Path.GetDirectoryName(Me.GetType.Assembly.Location) & "\GettingStarted\GettingStarted.chm"

        po = New System.Diagnostics.ProcessStartInfo(psCHMFileName)
        ' Runs the help viewer from the root of the current drive.
        po.WorkingDirectory = "\"
        System.Diagnostics.Process.Start(po)
    End Sub

#Region "Opening and Closing"

    Private Sub pAutoLoadDoc()
        Dim org As Cursor
        Try
            ' The form is disabled while loading. DoEvents before and after the message lets the
            ' list repaint before the load blocks the UI.
            Me.Enabled = False
            If msOpenFile <> "" Then
                System.Windows.Forms.Application.DoEvents()
                pAddMessageToList("Loading " & msOpenFile & "...", Document.DocMessageType.dmtInfo)
                System.Windows.Forms.Application.DoEvents()
                org = Me.Cursor
                Me.Cursor = Cursors.WaitCursor
                Try
                    pOpenFile(msOpenFile)
                Catch ex As System.Exception
                    LogAndThrow(ex)
                Finally
                    ' The cursor is restored in Finally, so a failed load does not leave the wait
                    ' cursor showing.
                    Me.Cursor = org
                End Try
            Else
                pFileNew()
            End If
        Catch ex As Exception
            Try
                FileClose()
                ' After closing the half-opened project, an ItemMissingException is not passed to
                ' LogAndThrow. Any other error is.
                If Not TypeOf (ex) Is ItemMissingException Then
                    LogAndThrow(ex)
                End If
            Catch ex2 As Exception
                LogAndThrow(ex2)
            End Try
        Finally
            ' Cleared so a later call creates a new project instead of reopening the start-up
            ' file.
            msOpenFile = ""
            Me.Enabled = True
        End Try

        ' bring main form (if open) to foreground
        Dim frm As Form
        ' Only the first MDI child is activated. The loop exits after one pass.
        For Each frm In Me.MdiChildren
            frm.Activate()
            Exit For
        Next

    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        pFileOpenClick()
    End Sub

    Private Sub pFileOpenClick()
        Try
            FileOpen()
        Catch ex As System.Exception
            Try
                FileClose()
                If Not TypeOf ex Is ItemMissingException Then
                    ShowError(ex, "")
                End If
            Catch ex2 As Exception
                ShowError(ex2, "")
            End Try
        End Try

    End Sub

    Private Function FileClose() As Boolean
        ' Closing the root element form closes the others. The result is True only if
        ' mfrmRootElement has become Nothing during Close, and pFileNew goes ahead only on True.
        If mfrmRootElement IsNot Nothing Then 'If there is a root element form, close it and it will close everything else.
            mfrmRootElement.Close()
            Return mfrmRootElement Is Nothing
        Else
            moDoc = Nothing
            moRootElement = Nothing
            moElemProperties = Nothing
            Me.prgNode.SelectedObject = Nothing
            Return True
        End If
    End Function

    Private Sub pFileClose()
        ' The children are first copied into a separate collection and then closed from that copy.
        Dim colForms As New Collection
        Dim frm As Form

        For Each frm In Me.MdiChildren
            colForms.Add(frm)
        Next

        For Each frm In colForms
            ' Make an exception for the root element form -
            ' it will close all the other MDI's
            If frm IsNot mfrmRootElement Then
                frm.Close()
            End If
        Next

        ' Clears the library list, hides the side panels, drops the document fields, restores the
        ' main menu and title, and empties the message tree.
        Me.ucLibList.Clear()

        Me.pnlRight.Visible = False
        Me.prgNode.Visible = False
        Me.pnlDataDisplay.Visible = False

        moLibraries = Nothing
        moDoc = Nothing
        moRootElement = Nothing

        moElemProperties = Nothing
        Me.prgNode.SelectedObject = Nothing
        Me.Menu = mmnuMain
        momnuUndoNew = Me.mnuEditUndo
        pEnableMenus()
        Me.Text = moProductIdentity.ProductName

        Me.trvMessages.Nodes.Clear()
    End Sub

    Private Sub FileOpen()
        GC.Collect()

        dlgOpen.Filter = moProductIdentity.ProductName() & " projects (*.vsdoc)|*.vsdoc"

        dlgOpen.InitialDirectory = moAppSettings.ProjectPath
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The chosen folder is saved before the project is opened, so it is remembered even if
            ' the open fails.
            moAppSettings.ProjectPath = System.IO.Path.GetDirectoryName(dlgOpen.FileName)
            clsSettingsManager.Save(moAppSettings)
            pOpenFile(dlgOpen.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when FileClose reports that the previous project is gone. Help menus are built
    ''' after the document is initialised and the auto-load libraries are added.
    ''' </summary>
    Private Sub pFileNew()
        If FileClose() Then
            GC.Collect()
            moDoc = poCreateDocWithLicCheck()
            Me.trvMessages.Nodes.Clear()
            moLibraries = moDoc.Libraries()
            moUndo = New ProjectUndo(moDoc)
            moDoc.InitNew("")
            moRootElement = moDoc.DocumentElement
            pAddAutoLoadLibraries(moDoc)
            pPopulateHelpMenus(moDoc)
            pShowRootElement()
            Me.Text = "Untitled - " & moProductIdentity.ProductName
            pInitListsAndMenus()
        End If
    End Sub

    Private Sub pAddAutoLoadLibraries(ByVal voDoc As Document)
        Dim sLibToLoad As String
        Dim oLib As Library

        ' Each library is added on its own. A failure logs an error message and the loop moves on,
        ' so one bad entry does not stop the rest.
        For Each sLibToLoad In moAppSettings.AutoLoadLibsOnNew
            Try
                oLib = voDoc.Libraries().Add(sLibToLoad, False)
                pAddMessageToList _
                ("Library '" & oLib.Name & "' automatically added to the new project.", _
                Document.DocMessageType.dmtInfo)
            Catch ex As Exception
                pAddMessageToList _
                        ("Error attempting to add library '" & sLibToLoad & "': " & ex.Message, _
                        Document.DocMessageType.dmtError)
            End Try
        Next
    End Sub

    Private Function poCreateDocWithLicCheck() As Document
        Dim oDoc As Document = Nothing

        Try
            oDoc = New Document()
        Catch ex As BadLicenceException
            Try
                Dim oLicInf As LicenceInfo = Document.GetLicense()
                If oLicInf.IsTrial Then
                    ' For a trial licence, expiry is DateCreated plus DaysValid days. Created 40
                    ' days ago with DaysValid 30, expiry was 10 days ago, so the order website is
                    ' opened. Errors in this check are ignored, and the licence exception still
                    ' goes to LogAndThrow.
                    If DateAdd(DateInterval.Day, oLicInf.DaysValid, oLicInf.DateCreated) < Now() Then
                        Process.Start("IExplore.exe", moProductIdentity.OrderWebSite)
                    End If
                End If
            Catch ex2 As Exception
            End Try
            LogAndThrow(ex)
        Catch ex As Exception
            LogAndThrow(ex)
        End Try

        Return oDoc
    End Function

#End Region
End Class
