Imports System.Reflection
Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The main program's jobs (libraries, script templates, elements, properties, generate,
''' undo), each used through the program's own windows, menus and tree actions in a running
''' main window; then the engine rules those jobs rest on.
''' </summary>
Public Class ProgramJobsTests

    <Fact>
    Public Sub Libraries_RegisteredAddedSelectedMappedSavedAndRemoved()
        Expect("available: True|added: True|selected: clsLibraryPropertiesRW|map inputs: Text|Saving Disabled|removed: True", "Libraries")
    End Sub

    <Fact>
    Public Sub Templates_NewRenamedCopiedDeleted_AndCopiedAndMovedBetweenLibraries()
        Expect("named: True|output design: ucStdTemplateOutputCalc|copied: True|deleted: True|editors: Template 'Writer'|copied: Copy of Hello|moved: True|project: Copy of Hello,Showcase", "Templates")
    End Sub

    <Fact>
    Public Sub Elements_AddedLinkedRenamedZoomedPastedUnlinkedDeleted()
        Expect("elements: 2|lines: 1|input to input: 1|renamed: Producer|zoom: ezZoom150|pasted: 3|lines: 0|elements: 2", "Elements")
    End Sub

    <Fact>
    Public Sub Properties_ProjectPropertyDefinedPlacedOnTheToolbarMenuSetAndShown_PredefinedPropertyAdded()
        Expect("PROJECTPROP1:StdBoolean|&Undo Edit Menu Position for Property 'PROJECTPROP1'|menu: Flags|value: True|data: ucBooleanDisplay|" & _
               "Property 'PREDEF1'|predefined: True", "Properties")
    End Sub

    <Fact>
    Public Sub Generate_ShowsEachOutput_RefusesTrialSaving_ShowsTheErrorSource_AndConfiguresSendTo()
        Expect("progress: 100|cancel pressed|Text: Hello from Hello|Purchase your copy today !|1 Error: Token 'NOPE' not found|" & _
               "source: Source Script|autosave: 1", "Generate")
    End Sub

    <Fact>
    Public Sub Undo_FromTheEditMenu_TheToolbar_AndItsDropDownList()
        Expect("&Undo Editing of Element Name|name: Hello|elements: 0|elements: 1|renamed: True|popup: 2|back: True|elements: 0", "Undo")
    End Sub

    <Fact>
    Public Sub Elements_DraggedByTheMouseMove_AndARightPressOpensTheirMenu()
        Expect("moved: True|Help on 'Hello' renaming: True|renamed: Dragged", "Mouse")
    End Sub

    <Fact>
    Public Sub MergedMenu_EditUndoFollowsTheSteps_AndViewZoomZooms()
        Expect("&Undo Adding new Elements in (Untitled) True|elements: 0|(Can't Undo) False|zoom: ezZoom150 ticked: 150 %", "MergedMenu")
    End Sub

    <Fact>
    Public Sub Windows_ClosingTheResultBringsThePanesBack_AndTheWindowBarSwitchesWindows()
        Expect("panes: False|bar: frmElements|bar: frmDefaultOutputViewer|panes: True", "Windows")
    End Sub

    <Fact>
    Public Sub TemplateEditor_OffersAPropertyAddedOrRenamedInIt()
        Expect("offered: True|offered: True", "EditorProperties")
    End Sub

    <Fact>
    Public Sub Properties_ALabelPropertyShowsItsCaptionInTheDialog()
        Expect("caption drawn: True", "LabelCaption")
    End Sub

    Private Sub Expect(ByVal vsExpected As String, ByVal vsJob As String)
        Dim lsSeen As String = ProgramSession.Run(vsJob)
        Assert.True(lsSeen = vsExpected, "seen: " & lsSeen)
    End Sub

    ' ---- the rules beneath ----

    Private Function poDocWithSample() As Document
        TrialInstall.EnsureTrialInstalled()
        Dim loDoc As New Document
        loDoc.InitNew("")
        loDoc.Libraries.Add("Sample")
        Return loDoc
    End Function

    <Fact>
    Public Sub OutputMap_ChangesOnlyWhileNoTemplateIsLoaded()
        TrialInstall.EnsureTrialInstalled()
        Dim loEmpty As New Document
        loEmpty.InitNew("")
        Dim loMap As OutputMap = loEmpty.Libraries.InternalLibrary.OutputMap
        Dim lnInputs As Integer = loMap.Inputs
        loMap.AddInput()
        Assert.Equal(lnInputs + 1, CInt(loMap.Inputs))
        Assert.Throws(Of MapReadOnlyException)(Sub() poDocWithSample().Libraries.Item("Sample").OutputMap.AddInput())
    End Sub

    <Fact>
    Public Sub Templates_CopyKeepsTheSource_MoveTakesIt_AReferencedOneStays()
        Dim loDoc As Document = poDocWithSample()
        Dim loSample As ScriptTemplates = loDoc.Libraries.Item("Sample").Templates
        Dim loProject As ScriptTemplates = loDoc.Libraries.InternalLibrary.Templates
        Dim loHello As ScriptTemplate = loSample.Item("6f0d2f4e-5b1a-4c3e-9a57-1d2b3c4e5f60")

        Dim loCopy As ScriptTemplate = loProject.CopyTemplate(loHello)
        Assert.Equal("Copy of Hello", loCopy.Name)
        Assert.NotEqual(loHello.Key, loCopy.Key)
        Assert.Equal("Copy (2) of Hello", loProject.CopyTemplate(loHello).Name)
        Assert.Same(loHello, loSample.Item(loHello.Key))

        loDoc.DocumentElement.SubElements("").Add(loHello.Key)
        Assert.Throws(Of ApplicationException)(Function() loProject.MoveFrom(loHello))
        Dim loMoved As ScriptTemplate = loProject.MoveFrom(loSample.Item("4eb19403-cf51-49da-b710-41dfbab3d402"))
        Assert.Equal("4eb19403-cf51-49da-b710-41dfbab3d402", loMoved.Key)
        Assert.Null(loSample.Item(loMoved.Key))
    End Sub

    ''' <summary>
    ''' A source's output feeds a container's input, which an element inside the container reads
    ''' through its own input linked to the container's.
    ''' </summary>
    <Fact>
    Public Sub InputLinking_AcrossWorkAreas_CarriesTheSourceValueIntoTheContainer()
        Dim loDoc As Document = poDocWithSample()
        Dim loTemplates As ScriptTemplates = loDoc.Libraries.Item("Sample").Templates
        Dim loSource As ScriptTemplate = loTemplates.Add("Standard Template")
        loSource.Properties.Add("P").DataType = "SimpleText"
        loSource.Outputs.Add("O")
        loSource.OutputConfiguration("O").XMLNode.InnerXml = "<TYPE Value=""SimpleText""/><COMBOITEMS><COMBOITEM Order=""1"" Item=""" & loSource.Properties.Item("P").Key & """/></COMBOITEMS>"
        Dim loBox As ScriptTemplate = loTemplates.Add("Standard Container")
        loBox.Inputs.Add("BI")
        loBox.InputConfiguration("BI").SubItem("TYPE").Value("Value") = "SimpleText"
        loBox.Script(1) = poScript("<TOKEN Name=""ME.SUBSCRIPT""/>")
        Dim loInner As ScriptTemplate = loTemplates.Add("Standard Template")
        loInner.Inputs.Add("I")
        loInner.InputConfiguration("I").SubItem("TYPE").Value("Value") = "SimpleText"
        loInner.Script(1) = poScript("<T>in: </T><TOKEN Name=""I""/>")

        Dim loTop As Elements = loDoc.DocumentElement.SubElements("")
        Dim loSourceElem As Element = loTop.Add(loSource.Key)
        Dim loValue As Object = loSourceElem.PropertyNode("P").ValueObject("")
        loValue.TextValue = "carried"
        loValue.Save()
        Dim loBoxElem As Element = loTop.Add(loBox.Key)
        loBoxElem.InputNode("BI") = loSourceElem.OutputNode("O")
        Dim loInnerElem As Element = loBoxElem.SubElements("").Add(loInner.Key)
        loInnerElem.LinkInputToParent("I", "BI")

        Dim lcolElements As New Collection
        lcolElements.Add(loBoxElem)
        Assert.Equal("in: carried", loDoc.Generate(lcolElements).Script(1).Script)
    End Sub

    Private Function poScript(ByVal vsScript As String) As Xml.XmlElement
        Dim loXML As New Xml.XmlDocument
        loXML.LoadXml("<SCRIPT>" & vsScript & "</SCRIPT>")
        Return loXML.DocumentElement
    End Function

    ''' <summary>
    ''' Each kind of snapshot, once validated after a change, brings the change back on undo.
    ''' </summary>
    <Fact>
    Public Sub Undo_RestoresEachKindOfSnapshot()
        Dim loDoc As Document = poDocWithSample()
        Dim loUndo As New ProjectUndo(loDoc)
        Dim loLib As Library = loDoc.Libraries.Item("Sample")
        Dim loHello As ScriptTemplate = loLib.Templates.Item("6f0d2f4e-5b1a-4c3e-9a57-1d2b3c4e5f60")
        Dim loArea As Elements = loDoc.DocumentElement.SubElements("")
        Dim loSnap As ProjectSnapShot
        Dim lnSample As Integer = loLib.Templates.Count
        Dim lnInternal As Integer = loDoc.Libraries.InternalLibrary.Templates.Count

        loSnap = loUndo.GetSnapShot(loArea)
        Dim loElem As Element = loArea.Add(loHello.Key)
        loSnap.Validate("add")
        loSnap = loUndo.GetSnapShot(loElem, ProjectUndo.ElementSnapShotType.Name)
        loElem.Name = "Renamed"
        loSnap.Validate("rename")
        loSnap = loUndo.GetSnapShot(loHello)
        loHello.Name = "Hi"
        loSnap.Validate("template")
        loSnap = loUndo.GetSnapShot(loLib)
        loLib.Templates.Add("Standard Template").Name = "Extra"
        loSnap.Validate("library")
        loSnap = loUndo.GetSnapShot(loDoc)
        loDoc.Libraries.InternalLibrary.Templates.CopyTemplate(loHello)
        loSnap.Validate("document")

        Dim lsSeen As New List(Of String)
        For lnStep As Integer = 1 To 5
            loUndo.Undo(loUndo.DefaultUndo)
            Dim loNow As Library = loDoc.Libraries.Item("Sample")
            Dim loNowArea As Elements = loDoc.DocumentElement.SubElements("")
            lsSeen.Add(loDoc.Libraries.InternalLibrary.Templates.Count - lnInternal & "," & loNow.Templates.Count - lnSample & "," & _
                       loNow.Templates.Item(loHello.Key).Name & "," & loNowArea.Count & If(loNowArea.Count > 0, "," & loNowArea.Item(1).Name, ""))
        Next
        Assert.Equal({"0,1,Hi,1,Renamed", "0,0,Hi,1,Renamed", "0,0,Hello,1,Renamed", "0,0,Hello,1,Hello", "0,0,Hello,0"}, lsSeen)
    End Sub

End Class

''' <summary>
''' Runs the main window (in its own application domain on an installed copy of the run folder) and works
''' through one job's steps on it, one at a time as its timer finds the window ready: a step that
''' opens a dialog is followed by the step that answers it. Returns what the steps saw.
''' </summary>
Public Class ProgramSession
    Inherits MarshalByRefObject

    Private Const ANY As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
    Private moSteps As New Queue(Of Action)
    Private moBusy As New Stack(Of Form())
    Private moSeen As New List(Of String)
    Private moMain As Form
    Private mdtEnd As Date
    Private mbStarted As Boolean

    Private Shared msFolder As String

    ''' <summary>
    ''' The jobs run in a copy of the run folder of their own, installed once by the installer's
    ''' trial path, so what they register and set stays out of the run folder.
    ''' </summary>
    Public Shared Function Run(ByVal vsJob As String) As String
        If msFolder Is Nothing Then
            Dim lsDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "vs-jobs-" & Guid.NewGuid.ToString("N"))
            For Each lsFile As String In IO.Directory.GetFiles(RunFolder, "*", IO.SearchOption.AllDirectories)
                Dim lsTo As String = lsDir & lsFile.Substring(RunFolder.Length)
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(lsTo))
                IO.File.Copy(lsFile, lsTo)
            Next
            For Each lsMade As String In {"VisualScribe.lic", "Libraries.xml", "Extensions.xml"}
                IO.File.Delete(IO.Path.Combine(lsDir, lsMade))
            Next
            RunFolderCopy.Run(lsDir, "InstItems.exe", "/AUTO /FILE:Install.xml")
            msFolder = lsDir
        End If
        IO.File.WriteAllText(IO.Path.Combine(msFolder, "VisualScribeConfig.xml"), "<clsAppSettings><ShowRegTrialScreen>false</ShowRegTrialScreen><ShowVideoPromptOnStartup>false</ShowVideoPromptOnStartup>" & _
                             If(vsJob = "Libraries", "", "<AutoLoadLibsOnNew><string>Sample</string></AutoLoadLibsOnNew>") & "</clsAppSettings>")
        Dim loSetup As New AppDomainSetup
        loSetup.ApplicationBase = msFolder
        Dim loDomain As AppDomain = AppDomain.CreateDomain(vsJob, Nothing, loSetup)
        Return CType(loDomain.CreateInstanceAndUnwrap(GetType(ProgramSession).Assembly.FullName, GetType(ProgramSession).FullName), ProgramSession).RunJob(vsJob)
    End Function

    Public Function RunJob(ByVal vsJob As String) As String
        Dim loIdentity As Object = Activator.CreateInstance(Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VisualScribe.exe")).GetType("VisualScribe.VisualScribe"))
        Dim loApp As Assembly = Assembly.Load("FENVEVIK.VisualScribe.Application")
        Activator.CreateInstance(loApp.GetType("FENVEVIK.VisualScribe.Application.StartUp"), loIdentity)
        Do_(Sub() C(W("frmElements"), "CreateSnapshot", G(moMain, "moUndo")))
        CallByName(Me, "p" & vsJob, CallType.Method)
        Do_(Sub() moMain.Close())
        Do_(Sub() Answer("No"))
        Dim loTimer As New Timer
        loTimer.Interval = 200
        AddHandler loTimer.Tick, AddressOf pTick
        mdtEnd = Now.AddSeconds(60)
        loTimer.Start()
        moMain = CType(Activator.CreateInstance(loApp.GetType("FENVEVIK.VisualScribe.Application.frmMain"), True), Form)
        C(moMain, "ShowMainForm", loIdentity, "")
        loTimer.Stop()
        Return String.Join("|", moSeen)
    End Function

    ''' <summary>
    ''' The next step starts once the previous one has returned, or waits on a window (not a work area
    ''' or editor) it opened.
    ''' Past the time limit the job has failed: its dialogs are closed and the main window ended.
    ''' </summary>
    Private Sub pTick(ByVal sender As Object, ByVal e As EventArgs)
        If moMain Is Nothing OrElse Not moMain.Visible Then Return
        If Not mbStarted Then
            ' The first step waits until the new project is loaded and shown.
            If Not moMain.Enabled OrElse G(moMain, "mfrmRootElement") Is Nothing Then Return
            mbStarted = True
        End If
        Dim loOpen As Form() = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.DialogResult = DialogResult.None AndAlso f.MdiParent Is Nothing).ToArray()
        If Now > mdtEnd Then
            If moSteps IsNot Nothing Then moSeen.Add("timed out")
            moSteps = Nothing
            Dim loDialog As Form = loOpen.LastOrDefault(Function(f) f.Modal AndAlso f IsNot moMain)
            If loDialog Is Nothing Then
                moMain.DialogResult = DialogResult.Cancel
            ElseIf loDialog.GetType.Name = "frmSaveAll" Then
                pFind(loDialog, "No").PerformClick()
            Else
                loDialog.Close()
            End If
            Return
        End If
        If moSteps.Count = 0 OrElse (moBusy.Count > 0 AndAlso loOpen.All(Function(f) moBusy.Peek.Contains(f))) Then Return
        Dim loStep As Action = moSteps.Dequeue()
        moBusy.Push(loOpen)
        moMain.BeginInvoke(New MethodInvoker(Sub()
                                                 Try
                                                     loStep()
                                                 Catch ex As Exception
                                                     See("ERR " & ex.Message & ex.StackTrace)
                                                 End Try
                                                 moBusy.Pop()
                                             End Sub))
    End Sub

    ' ---- helpers: steps, members by name, windows, dialogs ----

    Private Sub Do_(ByVal voStep As Action)
        moSteps.Enqueue(voStep)
    End Sub

    Private Sub See(ByVal vsWhat As String)
        moSeen.Add(vsWhat)
    End Sub

    ''' <summary>A field, property or argument-less function, down a dotted path.</summary>
    Private Function G(ByVal voFrom As Object, ByVal vsPath As String) As Object
        For Each lsName As String In vsPath.Split("."c)
            Dim loType As Type = voFrom.GetType
            Do
                Dim loProp As PropertyInfo = loType.GetProperty(lsName, ANY Or BindingFlags.DeclaredOnly, Nothing, Nothing, Type.EmptyTypes, Nothing)
                Dim loField As FieldInfo = loType.GetField(lsName, ANY Or BindingFlags.DeclaredOnly)
                Dim loMethod As MethodInfo = loType.GetMethod(lsName, ANY Or BindingFlags.DeclaredOnly, Nothing, Type.EmptyTypes, Nothing)
                If loProp IsNot Nothing Then voFrom = loProp.GetValue(voFrom) : Exit Do
                If loField IsNot Nothing Then voFrom = loField.GetValue(voFrom) : Exit Do
                If loMethod IsNot Nothing Then voFrom = loMethod.Invoke(voFrom, Nothing) : Exit Do
                loType = loType.BaseType
            Loop
        Next
        Return voFrom
    End Function

    ''' <summary>Calls a method by name with these arguments (optional ones left out).</summary>
    Private Function C(ByVal voOn As Object, ByVal vsName As String, ByVal ParamArray voArgs() As Object) As Object
        Dim loType As Type = voOn.GetType
        Do
            For Each loMethod As MethodInfo In loType.GetMethods(ANY Or BindingFlags.DeclaredOnly)
                Dim loParams As ParameterInfo() = loMethod.GetParameters
                If loMethod.Name = vsName AndAlso loParams.Length >= voArgs.Length AndAlso loParams.Skip(voArgs.Length).All(Function(p) p.IsOptional) Then
                    Try
                        Return loMethod.Invoke(voOn, loParams.Select(Function(p, i) If(i < voArgs.Length, voArgs(i), p.DefaultValue)).ToArray)
                    Catch ex As TargetInvocationException
                        Throw ex.InnerException
                    End Try
                End If
            Next
            loType = loType.BaseType
        Loop
    End Function

    Private Function W(ByVal vsType As String) As Form
        For Each loForm As Form In Application.OpenForms
            If loForm.GetType.Name = vsType Then Return loForm
        Next
        Return moMain.MdiChildren.FirstOrDefault(Function(f) f.GetType.Name = vsType)
    End Function

    ''' <summary>Clicks the button of that text on the dialog opened last.</summary>
    Private Sub Answer(ByVal vsButton As String)
        Dim loDialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f IsNot moMain AndAlso f.DialogResult = DialogResult.None)
        If loDialog IsNot Nothing Then pFind(loDialog, vsButton).PerformClick()
    End Sub

    Private Function pFind(ByVal voIn As Control, ByVal vsText As String) As Button
        For Each loControl As Control In voIn.Controls
            If TypeOf loControl Is Button AndAlso loControl.Text.Replace("&", "") = vsText Then Return CType(loControl, Button)
            Dim loFound As Button = pFind(loControl, vsText)
            If loFound IsNot Nothing Then Return loFound
        Next
        Return Nothing
    End Function

    Private Function Doc() As Document
        Return CType(G(moMain, "moDoc"), Document)
    End Function

    Private Function Lib_(ByVal vsName As String) As Library
        Return Doc.Libraries.Item(vsName)
    End Function

    Private Function Node(ByVal vsPath As String) As TreeNode
        Dim loNodes As TreeNodeCollection = CType(G(moMain, "ucLibList.trvTempByLib"), TreeView).Nodes
        Dim loNode As TreeNode = Nothing
        For Each lsText As String In vsPath.Split("/"c)
            loNode = loNodes.Cast(Of TreeNode).First(Function(n) n.Text = lsText)
            loNodes = loNode.Nodes
        Next
        Return loNode
    End Function

    Private Function Has(ByVal vsPath As String, ByVal vsText As String) As Boolean
        Return Node(vsPath).Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = vsText)
    End Function

    ''' <summary>Selects the node of the library tree, as a click on it does.</summary>
    Private Sub Pick(ByVal vsPath As String)
        Node(vsPath).TreeView.SelectedNode = Node(vsPath)
    End Sub

    Private Function Texts(ByVal voItems As IEnumerable) As String
        Return String.Join(",", voItems.Cast(Of Object).Select(Function(n) If(TypeOf n Is TreeNode, CType(n, TreeNode).Text, CType(n, ListViewItem).Text)))
    End Function

    Private Sub Click(ByVal voOn As Object, ByVal vsPath As String)
        Dim loItem As Object = G(voOn, vsPath)
        If TypeOf loItem Is MenuItem Then CType(loItem, MenuItem).PerformClick() Else CType(loItem, Button).PerformClick()
    End Sub

    Private Function Area() As Elements
        Return CType(G(W("frmElements"), "moElements"), Elements)
    End Function

    ''' <summary>Drops a template onto the work area, as dragging it there from the tree does.</summary>
    Private Function Drop(ByVal voTemplate As ScriptTemplate, ByVal vnY As Integer) As Element
        Dim loAt As Point = CType(G(W("frmElements"), "uWorkArea"), Control).PointToScreen(New Point(200, vnY))
        C(W("frmElements"), "uWorkArea_DragDrop", Nothing, New DragEventArgs(New DataObject(DataFormats.Text, "NEW_ELEM:" & voTemplate.Key), _
                                                                             0, loAt.X, loAt.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        Return Area.Item(Area.Count)
    End Function

    ''' <summary>Selects the element on the work area, as a click on it does.</summary>
    Private Sub Choose(ByVal voElement As Element)
        C(W("frmElements"), "moElemDisplay_evSelectElement", Nothing, New ElementEventArgs(voElement.Key))
    End Sub

    ''' <summary>Renames the chosen element in its rename box, as its menu's Rename does.</summary>
    Private Sub Rename(ByVal vsName As String)
        C(W("frmElements"), "mnuElemRename_Click", Nothing, EventArgs.Empty)
        CType(G(W("frmElements"), "txtRename"), TextBox).Text = vsName
        C(W("frmElements"), "pHideRenamePanel")
    End Sub

    Private Function Template(ByVal vsType As String, ByVal vsName As String) As ScriptTemplate
        Template = Lib_("Sample").Templates.Add(vsType)
        Template.Name = vsName
    End Function

    Private Function Hello() As ScriptTemplate
        Return Lib_("Sample").Templates.Item("6f0d2f4e-5b1a-4c3e-9a57-1d2b3c4e5f60")
    End Function

    Private Function Lines() As Integer
        Return CType(G(W("frmElements"), "uWorkArea.mcolLines"), Collection).Count
    End Function

    ' ---- the jobs ----

    ''' <summary>File > Manage Libraries registers a library file, Project > Add/Remove Library
    ''' adds it; the library tree selects it, edits its output map, saves it (refused in the trial)
    ''' and removes it.</summary>
    Public Sub pLibraries()
        Dim lsFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "vs-other-" & Guid.NewGuid.ToString("N") & ".vslib")
        IO.File.WriteAllText(lsFile, "<SCRIPTLIBRARY Version=""1"" RegName=""Other"" Display=""Other Library""><OUTPUTMAP Name=""Text""><INPUTS><ITEM Order=""1"" Name=""Text""/></INPUTS>" & _
                             "<OUTPUTS><ITEM Order=""1"" Name=""Text""/></OUTPUTS><MAPS><MAP Output=""1"">1</MAP></MAPS></OUTPUTMAP><TEMPLATES/></SCRIPTLIBRARY>")
        Do_(Sub() Click(moMain, "mnuFileLibs"))
        Do_(Sub() C(W("frmLibraries"), "pGetLibFile", lsFile))
        Do_(Sub() Answer("OK"))
        Do_(Sub()
                See("available: " & CType(G(W("frmLibraries"), "trvAvail"), TreeView).Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "Other"))
                Answer("Close")
            End Sub)
        Do_(Sub() Click(moMain, "mnuFileAddLib"))
        Do_(Sub()
                For Each loNode As TreeNode In CType(G(W("frmReferences"), "trvRefs"), TreeView).Nodes
                    loNode.Checked = True
                Next
                Answer("OK")
            End Sub)
        Do_(Sub()
                See("added: " & Has("Libraries", "Other Library"))
                Pick("Libraries/Other Library")
                Dim loSelected As Object = G(moMain, "prgNode.SelectedObject")
                See("selected: " & loSelected.GetType.Name)
                loSelected.GetType.GetProperty("Description").SetValue(loSelected, "Edited")
                C(moMain, "ucLibList_evLibraryEvent", Nothing, Lib_("Other"), 0)
            End Sub)
        Do_(Sub()
                See("map inputs: " & Texts(CType(G(W("frmEditMap"), "lvInputName"), ListView).Items))
                Answer("Close")
            End Sub)
        Do_(Sub() C(moMain, "ucLibList_evLibraryEvent", Nothing, Lib_("Other"), 4))
        Do_(Sub()
                See(W("frmPurchasePrompt").Text)
                Answer("Close")
            End Sub)
        Do_(Sub() C(moMain, "ucLibList_evLibraryEvent", Nothing, Lib_("Other"), 2))
        Do_(Sub() Answer("OK"))
        Do_(Sub() See("removed: " & Not Has("Libraries", "Other Library")))
    End Sub

    ''' <summary>A new template, renamed and given an output in its editor, copied and the copy
    ''' deleted from the library tree; Project > Manage Script Templates copies and moves between
    ''' libraries.</summary>
    Public Sub pTemplates()
        Do_(Sub()
                Pick("Libraries/Sample Library")
                C(G(moMain, "ucLibList"), "mnuLibNewTemplate_Click", New MenuItem("Standard Template"), EventArgs.Empty)
                Dim loEditor As Form = W("frmEditTemplate")
                CType(G(loEditor, "txtName"), TextBox).Text = "Writer"
                C(loEditor, "txtName_Validated", Nothing, EventArgs.Empty)
                See("named: " & Has("Libraries/Sample Library/Templates", "Writer"))
                Dim loNew As New Button
                loNew.Text = "New"
                loNew.Tag = "Output"
                C(loEditor, "cmdDefinition_Click", loNew, EventArgs.Empty)
                CType(G(loEditor, "lstOutputs"), ListBox).SelectedIndex = 0
                See("output design: " & CType(G(loEditor, "pnlOutputDesign"), Panel).Controls(0).GetType.Name)
                Pick("Libraries/Sample Library/Templates/Writer")
                C(G(moMain, "ucLibList"), "mnuTmpCopy_Click", Nothing, EventArgs.Empty)
                See("copied: " & Has("Libraries/Sample Library/Templates", "Copy of Writer"))
                Pick("Libraries/Sample Library/Templates/Copy of Writer")
                C(G(moMain, "ucLibList"), "mnuTmpDelete_Click", Nothing, EventArgs.Empty)
            End Sub)
        Do_(Sub() Answer("Yes"))
        Do_(Sub()
                See("deleted: " & Not Has("Libraries/Sample Library/Templates", "Copy of Writer"))
                See("editors: " & String.Join(",", moMain.MdiChildren.Where(Function(f) f.GetType.Name = "frmEditTemplate").Select(Function(f) f.Text)))
                Click(moMain, "mnuProjectTemplateManage")
            End Sub)
        Do_(Sub()
                Dim loManage As Form = W("frmManageTemplates")
                Dim loSource As ListView = CType(G(loManage, "lvSource"), ListView)
                CType(G(loManage, "cmbSource"), ComboBox).SelectedIndex = 0
                CType(G(loManage, "cmbDest"), ComboBox).SelectedIndex = 1
                loSource.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Hello").Selected = True
                Click(loManage, "cmdCreate")
                See("copied: " & Texts(CType(G(loManage, "lvDest"), ListView).Items))
                loSource.SelectedItems.Clear()
                loSource.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Showcase").Selected = True
                Click(loManage, "cmdMove")
                See("moved: " & Not loSource.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "Showcase"))
                Answer("Close")
            End Sub)
        Do_(Sub() See("project: " & Texts(Node("Project/Templates").Nodes)))
    End Sub

    ''' <summary>Two elements added from templates, an input linked to the other's output (an
    ''' input to an input is not), renamed, zoomed, copied and pasted (Ctrl+V), the link removed
    ''' from its menu and the copy deleted.</summary>
    Public Sub pElements()
        Dim loLinkArgs As Type = Type.GetType("FENVEVIK.VisualScribe.Utility.NodeLinkEventArgs, FENVEVIK.VisualScribe.Utility")
        Do_(Sub()
                Dim loSourceTemplate As ScriptTemplate = Template("Standard Template", "Source")
                Dim lsOut As String = loSourceTemplate.Outputs.Add("O").Key
                Dim loSinkTemplate As ScriptTemplate = Template("Standard Template", "Sink")
                Dim lsIn As String = loSinkTemplate.Inputs.Add("I").Key
                Dim loArea As Form = W("frmElements")
                Dim loSource As Element = Drop(loSourceTemplate, 60)
                Dim loSink As Element = Drop(loSinkTemplate, 160)
                See("elements: " & Area.Count)
                C(loArea, "moElemEvent_evNodeLink", Nothing, Activator.CreateInstance(loLinkArgs, loSink.Key, True, lsIn, loSource.Key, False, lsOut))
                See("lines: " & Lines())
                C(loArea, "moElemEvent_evNodeLink", Nothing, Activator.CreateInstance(loLinkArgs, loSource.Key, True, lsIn, loSink.Key, True, lsIn))
                See("input to input: " & Lines())
                Choose(loSource)
                Rename("Producer")
                See("renamed: " & loSource.Name)
                C(loArea, "ZoomIn")
                See("zoom: " & G(loArea, "mnZoom").ToString)
                Click(loArea, "mnuEditCopy")
                C(loArea, "frmElements_KeyDown", Nothing, New KeyEventArgs(Keys.Control Or Keys.V))
                See("pasted: " & Area.Count)
                C(loArea, "pSelectNode", loSink.Key, True, lsIn)
                Click(loArea, "mnuLineRemove")
                See("lines: " & Lines())
                Choose(Area.Item(3))
                C(loArea, "pDeleteSelectedElements")
            End Sub)
        Do_(Sub() Answer("OK"))
        Do_(Sub() See("elements: " & Area.Count))
    End Sub

    Private Function Display(ByVal voElement As Element) As Control
        Return CType(G(CType(G(W("frmElements"), "mcolControls"), Collection).Item(voElement.Key), "DisplayControl"), Control)
    End Function

    ''' <summary>By the mouse (real pointer input): dragging an element moves it; a right press
    ''' on it opens its menu, whose Rename renames that element.</summary>
    Public Sub pMouse()
        Do_(Sub()
                Dim lnY As Integer = Drop(Hello, 60).VerticalPosition
                Dim loAt As Point = Display(Area.Item(1)).PointToScreen(New Point(6, 6))
                XInput.Send(Sub() XInput.Press(1, loAt, New Point(loAt.X + 10, loAt.Y + 10), New Point(loAt.X + 20, loAt.Y + 120)))
                See("moved: " & (Area.Item(1).VerticalPosition > lnY))
                loAt = Display(Area.Item(1)).PointToScreen(New Point(6, 6))
                XInput.Send(Sub()
                               XInput.Press(3, loAt)
                               XInput.Press(1, New Point(loAt.X + 40, loAt.Y + 63))
                           End Sub)
                See(CType(G(W("frmElements"), "mnuElemHelp"), MenuItem).Text & " renaming: " & CType(G(W("frmElements"), "pnlRename"), Control).Visible)
                CType(G(W("frmElements"), "txtRename"), TextBox).Text = "Dragged"
                C(W("frmElements"), "pHideRenamePanel")
                See("renamed: " & Area.Item(1).Name)
            End Sub)
    End Sub

    ''' <summary>Through the menu shown beside a work area (the main menu merged with the
    ''' work area's): Edit > Undo offers and takes back an add; View > Zoom zooms and ticks.</summary>
    Public Sub pMergedMenu()
        Do_(Sub()
                Dim loShown As Menu = CType(G(W("frmElements"), "MergedMenu"), Menu)
                Dim loEdit As MenuItem = loShown.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "&Edit")
                Choose(Drop(Hello, 60))
                C(loEdit, "OnPopup", EventArgs.Empty)
                See(loEdit.MenuItems(0).Text & " " & loEdit.MenuItems(0).Enabled)
                loEdit.MenuItems(0).PerformClick()
                See("elements: " & Area.Count)
                C(loEdit, "OnPopup", EventArgs.Empty)
                See(loEdit.MenuItems(0).Text & " " & loEdit.MenuItems(0).Enabled)
                Dim loZoom As MenuItem = loShown.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "&View").MenuItems(0)
                loZoom.MenuItems(3).PerformClick()
                C(loZoom, "OnPopup", EventArgs.Empty)
                See("zoom: " & G(W("frmElements"), "mnZoom").ToString & " ticked: " & String.Join(",", loZoom.MenuItems.Cast(Of MenuItem).Where(Function(m) m.Checked).Select(Function(m) m.Text)))
            End Sub)
    End Sub

    ''' <summary>With several windows: Generate opens the result beside the work area, which hides
    ''' the right-hand panes; the window bar's buttons bring each window forward; closing the result
    ''' brings the panes back.</summary>
    Public Sub pWindows()
        Do_(Sub()
                Choose(Drop(Hello, 60))
                Click(moMain, "mnuGenerateGenerate")
            End Sub)
        Do_(Sub()
                See("panes: " & CType(G(moMain, "pnlRight"), Control).Visible)
                For Each loWindow As Form In {W("frmElements"), W("frmDefaultOutputViewer")}
                    CType(G(moMain, "ucWindowList.sp3D"), Control).Controls.OfType(Of CheckBox).First(Function(b) b.Text.Trim = loWindow.Text).Checked = True
                    See("bar: " & moMain.ActiveMdiChild.GetType.Name)
                Next
                W("frmDefaultOutputViewer").Close()
            End Sub)
        Do_(Sub() See("panes: " & CType(G(moMain, "pnlRight"), Control).Visible))
    End Sub

    ''' <summary>A property added in the template editor, then renamed there, is
    ''' offered by its script editor's Ctrl+Space list in the same session.</summary>
    Public Sub pEditorProperties()
        Do_(Sub()
                Pick("Libraries/Sample Library/Templates/Hello")
                C(G(moMain, "ucLibList"), "mnuTmpEdit_Click", Nothing, EventArgs.Empty)
                Dim loEditor As Form = W("frmEditTemplate")
                Dim loNew As New Button
                loNew.Text = "New"
                loNew.Tag = "Property"
                C(loEditor, "cmdDefinition_Click", loNew, EventArgs.Empty)
                Dim loScript As Object = CType(G(loEditor, "mcolEditors"), Collection).Item(1)
                See("offered: " & (loScript.DropDowns.Item("PROPERTY1") IsNot Nothing))
                CType(G(loEditor, "ucProperties.txtPropertyName"), TextBox).Text = "Colour"
                C(G(loEditor, "ucProperties"), "txtPropertyName_Validating", Nothing, New System.ComponentModel.CancelEventArgs)
                See("offered: " & (loScript.DropDowns.Item("Colour") IsNot Nothing))
            End Sub)
    End Sub

    ''' <summary>An element's Properties dialog (frmEditProperty) sizes the Showcase
    ''' template's Label property Note so that its caption is drawn.</summary>
    Public Sub pLabelCaption()
        Do_(Sub()
                Choose(Drop(Lib_("Sample").Templates.Item("4eb19403-cf51-49da-b710-41dfbab3d402"), 60))
                C(W("frmElements"), "pEditProperties")
            End Sub)
        Do_(Sub()
                Dim loNote As Control = CType(G(W("frmEditProperty"), "pnlPropertiesControls"), Control).Controls.Cast(Of Control).First(Function(c) c.GetType.Name = "ucLabel")
                Dim loCaption As Control = CType(G(loNote, "lblCaption"), Control)
                Dim loDrawn As New Bitmap(loCaption.Width, loCaption.Height)
                loCaption.DrawToBitmap(loDrawn, New Rectangle(Point.Empty, loDrawn.Size))
                See("caption drawn: " & Enumerable.Range(0, loDrawn.Width * loDrawn.Height).Any(Function(i) loDrawn.GetPixel(i Mod loDrawn.Width, i \ loDrawn.Width).GetBrightness < 0.3))
                Answer("Cancel")
            End Sub)
    End Sub

    ''' <summary>Project > Property Settings adds a project property (frmEditRootProperties),
    ''' gives it a type and a place on the toolbar's Properties menu (frmMenuPosition); that menu
    ''' sets it and the data pane shows it; a library gets a predefined property
    ''' (frmEditSingleProperty).</summary>
    Public Sub pProperties()
        Do_(Sub() Click(moMain, "mnuProjectProperties"))
        Do_(Sub() Click(W("frmEditProperty"), "cmdAdd"))
        Do_(Sub()
                Dim loRoot As Form = W("frmEditRootProperties")
                Click(loRoot, "cmdNew")
                Dim loDef As VarDefinition = Doc.DocumentElement.Template.Properties.Item("PROJECTPROP1")
                loDef.DataType = "StdBoolean"
                C(loRoot, "pRefreshProperties", "PROJECTPROP1")
                See(loDef.Name & ":" & loDef.DataType)
                CType(G(loRoot, "ucEditProp.chkOnMenu"), CheckBox).Checked = True
                Click(loRoot, "ucEditProp.cmdOnMenu")
            End Sub)
        Do_(Sub()
                Dim loPosition As Form = W("frmMenuPosition")
                Click(loPosition, "cmdAdd")
                Dim loTree As TreeView = CType(G(loPosition, "trvMenu"), TreeView)
                loTree.SelectedNode = loTree.Nodes(0)
                CType(G(loPosition, "txtMenuText"), TextBox).Text = "Flags"
                Answer("OK")
            End Sub)
        Do_(Sub() Answer("Close"))
        Do_(Sub() Answer("OK"))
        Do_(Sub()
                See(CType(G(moMain, "mnuEditUndo"), MenuItem).Text)
                C(moMain, "pShowCustomMenuItems")
                Dim loFlags As MenuItem = CType(G(moMain, "moCustomMenu"), ContextMenu).MenuItems(0)
                See("menu: " & loFlags.Text)
                loFlags.MenuItems(0).MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Yes").PerformClick()
                See("value: " & CStr(CallByName(Doc.DocumentElement.PropertyNode("PROJECTPROP1").ValueObject(""), "Value", CallType.Get)))
                C(G(moMain, "ucLibList"), "RefreshBranch", 5, "", "")
                Pick("Project/Project Properties/Project Property")
                See("data: " & G(moMain, "mucDataView").GetType.Name)
                C(moMain, "ucLibList_evNewPredefProperty", Nothing, Lib_("Sample"))
            End Sub)
        Do_(Sub()
                See(W("frmEditSingleProperty").Text)
                Answer("Close")
            End Sub)
        Do_(Sub() See("predefined: " & Has("Libraries/Sample Library/Predefined Project Properties", "PREDEF1 (Not Defined)")))
    End Sub

    ''' <summary>Progress and cancel (frmCancel); Generate Script shows one tab per output; its
    ''' Save is refused in the trial; a script error shows its source (frmShowSource); the Send To
    ''' settings (frmDefaultOutputConfigure) are kept.</summary>
    Public Sub pGenerate()
        Do_(Sub()
                Dim lcolElements As New Collection
                lcolElements.Add(Drop(Hello, 60))
                Dim loCancel As Form = CType(Activator.CreateInstance(moMain.GetType.Assembly.GetType("FENVEVIK.VisualScribe.Application.frmCancel"), True), Form)
                C(loCancel, "Start", Doc)
                Doc.Generate(lcolElements)
                See("progress: " & CType(G(loCancel, "prgStatus"), ProgressBar).Value)
                Dim loCancelled As EventHandler = Sub(o, a) See("cancel pressed")
                Dim loEvent As EventInfo = loCancel.GetType.GetEvent("Cancel")
                loEvent.AddEventHandler(loCancel, [Delegate].CreateDelegate(loEvent.EventHandlerType, loCancelled.Target, loCancelled.Method))
                C(loCancel, "Button1_Click", Nothing, EventArgs.Empty)
                C(loCancel, "CloseForm")
                Click(moMain, "mnuGenerateGenerate")
                Dim loViewer As Form = W("frmDefaultOutputViewer")
                Dim loResult As GenerateResult = CType(G(loViewer, "moRes"), GenerateResult)
                See(String.Join(",", CType(G(loViewer, "tabScripts"), TabControl).TabPages.Cast(Of TabPage).Select(Function(t) _
                    t.Text & ": " & loResult.Script(CShort(t.Tag)).Script.Split(ChrW(10))(0).Trim)))
                C(CType(G(loViewer, "tabScripts"), TabControl).TabPages(0).Controls(0), "cmdSave_Click", Nothing, EventArgs.Empty)
            End Sub)
        Do_(Sub()
                See(W("frmPurchasePrompt").Text)
                Answer("Close")
            End Sub)
        Do_(Sub()
                W("frmDefaultOutputViewer").Close()
                Dim loBroken As ScriptTemplate = Template("Standard Template", "Broken")
                CType(loBroken.Script(1), Xml.XmlElement).InnerXml = "<TOKEN Name=""NOPE""/>"
                Drop(loBroken, 160)
                Click(moMain, "mnuGenerateGenerate")
                Dim loViewer As Form = W("frmDefaultOutputViewer")
                Dim loWarnings As TreeView = CType(G(loViewer, "trvWarnings"), TreeView)
                See(loViewer.Text.Substring(loViewer.Text.IndexOf("- ") + 2) & ": " & loWarnings.Nodes(0).Text)
                loWarnings.SelectedNode = loWarnings.Nodes(0)
                Click(loViewer, "cmdShowSource")
                See("source: " & W("frmShowSource").Text)
                W("frmShowSource").Close()
                CType(G(moMain, "mnuGenerate"), MenuItem).MenuItems.Cast(Of MenuItem).Last().PerformClick()
            End Sub)
        Do_(Sub()
                CType(G(W("frmDefaultOutputConfigure"), "chkAutoSave"), CheckBox).Checked = True
                Answer("OK")
            End Sub)
        Do_(Sub() See("autosave: " & Doc.CustomProperties.SubItem("POSTPROCESSORSCONFIG").SubItem("POSTPROCESSOR", "Standard Script Viewer").SubItem("AUTOSAVE").Value("Value")))
    End Sub

    ''' <summary>Edit > Undo takes back a rename, the toolbar Undo an element delete, and the
    ''' Undo drop-down list (frmUndoPopup) a template edit together with the element add before it.</summary>
    Public Sub pUndo()
        Do_(Sub()
                Choose(Drop(Hello, 60))
                Rename("Greeter")
                See(CType(G(moMain, "mnuEditUndo"), MenuItem).Text)
                Click(moMain, "mnuEditUndo")
                See("name: " & Area.Item(1).Name)
                Choose(Area.Item(1))
                C(W("frmElements"), "pDeleteSelectedElements")
            End Sub)
        Do_(Sub() Answer("OK"))
        Do_(Sub()
                See("elements: " & Area.Count)
                CType(G(moMain, "tsbUndo"), ToolStripSplitButton).PerformButtonClick()
                See("elements: " & Area.Count)
                Pick("Libraries/Sample Library/Templates/Hello")
                C(G(moMain, "ucLibList"), "mnuTmpEdit_Click", Nothing, EventArgs.Empty)
                Dim loEditor As Form = W("frmEditTemplate")
                CType(G(loEditor, "txtName"), TextBox).Text = "Writer"
                C(loEditor, "txtName_Validated", Nothing, EventArgs.Empty)
                See("renamed: " & Has("Libraries/Sample Library/Templates", "Writer"))
                C(moMain, "tsbUndo_DropDownOpening", Nothing, EventArgs.Empty)
            End Sub)
        Do_(Sub()
                Dim loPopup As Form = W("frmUndoPopup")
                Dim loList As ListBox = CType(G(loPopup, "lstUndo"), ListBox)
                See("popup: " & loList.Items.Count)
                C(loPopup, "lstUndo_MouseUp", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 2, loList.ItemHeight + 1, 0))
            End Sub)
        Do_(Sub()
                See("back: " & Has("Libraries/Sample Library/Templates", "Hello"))
                See("elements: " & Area.Count)
            End Sub)
    End Sub

End Class
