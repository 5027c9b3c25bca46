' Shows registered extensions in a tree under two category nodes, "Parsers" and "Template Types",
' and lets the user add, remove, clear and save them. Extensions are added by reflecting over a
' chosen assembly. On load, command-line options can drop entries whose instance cannot be
' created, add a file, and in auto mode save and close the form. The ExtensionLoader in moExts
' holds all shared state, and pPopulateExts rebuilds the tree from it. Each node's Tag keeps its
' Extension so the selection handlers and the property grid can reach it. Option Compare Text
' makes string comparisons here case-insensitive.
Option Compare Text
Option Explicit On 
Option Strict On

Imports FENVEVIK.VisualScribe.Engine


Public Class frmMain

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Members "
    ''' <summary>
    ''' The tree is only a view of this loader, and handlers change the loader and then rebuild the
    ''' tree.
    ''' </summary>
    Dim moExts As ExtensionLoader
    ''' <summary>
    ''' Set by the mouse-down handler and read by mnuRemove_Click; it is Nothing when the click hits
    ''' empty space or a category node.
    ''' </summary>
    Dim moSelectedExt As Extension
    ''' <summary>
    ''' Both category nodes are recreated on every pPopulateExts call, so these references are
    ''' replaced each time.
    ''' </summary>
    Dim moParserNode As TreeNode
    Dim moTemplateNode As TreeNode
    Dim moCommand As clsCommandLine

#End Region

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Adds the components subfolder to the domain's probing path so assemblies referenced
            ' from there can be resolved; it is the same folder cmdBrowse_Click points the dialog
            ' at.
            AppDomain.CurrentDomain.AppendPrivatePath("Visual Scribe Components")
            moExts = New ExtensionLoader("")
            pPopulateExts()
            ' Options are read after the first fill, so the later steps repopulate to show their
            ' own changes.
            pGetCommandLineArgs()
            If moCommand.ClearInvalid Then
                pAutoRemoveBadItems()
            End If
            If moCommand.File <> "" Then
                pAddFile(moCommand.File)
                pPopulateExts()
            End If

            If moCommand.AutoMode Then
                moExts.Save()
                pPopulateExts()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If moCommand Is Nothing Then pGetCommandLineArgs()
            If moCommand.AutoMode Then
                Me.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The index only advances when an item is kept, because Remove shifts later items down. For
    ''' three items where item 0 fails, the old item 1 moves to index 0 and is checked next.
    ''' </summary>
    Private Sub pAutoRemoveBadItems()
        Dim i As Int32 = 0
        While i < moExts.Count
            Dim oExt As Extension = moExts.Item(i)
            If oExt.GetInstance() Is Nothing Then
                moExts.Remove(oExt)
            Else
                i = i + 1
            End If
        End While
    End Sub

    Private Sub pGetCommandLineArgs()
        moCommand = New clsCommandLine(Command())
    End Sub

#Region " TreeView "
    Private Sub pPopulateExts()
        ' Repainting is suspended while all nodes are discarded and rebuilt.
        trvExt.BeginUpdate()
        trvExt.Nodes.Clear()
        moParserNode = New TreeNode("Parsers", 4, 4)
        trvExt.Nodes.Add(moParserNode)
        moTemplateNode = New TreeNode("Template Types", 4, 4)
        trvExt.Nodes.Add(moTemplateNode)

        Dim voExt As Extension

        For Each voExt In moExts
            pAddToList(voExt)
        Next
        moParserNode.Expand()
        moTemplateNode.Expand()
        trvExt.EndUpdate()
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            ' The expected folder is derived from this form's own assembly location.
            Dim sBin As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.GetType.Assembly.Location), "Visual Scribe Components")
            Dim bOK As Boolean
            ' Allow VB to confine the filedialog within the specected directory, for convenience
            dlgOpen.InitialDirectory = sBin & "\"
            If (dlgOpen.ShowDialog(Me) = DialogResult.OK) Then
                Dim sFile As String = dlgOpen.FileName
                ' Force the path for the assembly to be within our bin, else 
                'the new instance of the app domain will fail to bind to the dll
                'if the assembly does reference it cleanly
                bOK = True
                ' GetDirectoryName returns no trailing separator, matching sBin, and under Option
                ' Compare Text a difference only in letter case does not trigger the warning.
                If System.IO.Path.GetDirectoryName(sFile) <> sBin Then
                    ' Using Option Text
                    bOK = (MsgBox("The Extension File you have chosen is not in the same directory as the Extension Manager (" & sBin & ")" & vbCrLf & "Only Extension Files in the above path, and Extension files in the Global Assembly Cache will be correctly loaded." & vbCrLf & "Do you still wish to attempt to load this library?", MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, "Invalid Path") = MsgBoxResult.Ok)
                End If
                If bOK Then
                    pAddFile(dlgOpen.FileName)
                    pPopulateExts()
                End If
            End If
        Catch ex As System.Reflection.ReflectionTypeLoadException
            Dim exError As System.Exception
            Dim frmLog As frmLog = New frmLog
            frmLog.AddLog("Error loading Assembly: " & ex.Message)
            frmLog.AddLog("")
            frmLog.AddLog("The following errors occurred:")
            frmLog.AddLog("")
            For Each exError In ex.LoaderExceptions
                frmLog.AddLog(exError.Message)
                frmLog.AddLog("")
            Next
            frmLog.ShowDialog(Me)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub pAddFile(ByVal vsFile As String)

        Dim col As Microsoft.VisualBasic.Collection = pcolLoadDLL(vsFile)
        Dim voExt As Extension
        For Each voExt In col
            moExts.Add(voExt, False)
        Next

    End Sub

    ''' <summary>
    ''' Loads the assembly with LoadFrom and, for each concrete class, walks its base types upward.
    ''' The first ancestor that is ParserBaseClass yields a ParserExtension, and the first that is
    ''' TemplateTypeBaseClass yields a TemplateExtension. Classes matching neither are skipped, so
    ''' the returned collection can be empty.
    ''' </summary>
    Private Function pcolLoadDLL(ByVal vsFile As String) As Microsoft.VisualBasic.Collection
        Dim col As New Microsoft.VisualBasic.Collection
        Dim oAsss As System.Reflection.Assembly = Reflection.Assembly.LoadFrom(vsFile)
        For Each oType As Type In oAsss.GetTypes
            '' lets look for parser extensions
            If oType.IsClass And Not oType.IsAbstract Then
                Dim oBase As Type = oType.BaseType
                While Not oBase Is Nothing
                    If oBase Is GetType(FENVEVIK.VisualScribe.Engine.ParserBaseClass) Then
                        ' instanciate a new parser extension and add it to the collection
                        ' leave parser loading to the engine

                        ' Load a PArser Extension to the Collection
                        Dim oE As ParserExtension
                        oE = New ParserExtension(oType)

                        col.Add(oE)
                        Exit While
                    ElseIf oBase Is GetType(FENVEVIK.VisualScribe.Engine.TemplateTypeBaseClass) Then
                        Dim oE As TemplateExtension
                        oE = New TemplateExtension(oType)

                        col.Add(oE)
                        Exit While
                    End If
                    oBase = oBase.BaseType
                End While

            End If
        Next
        Return col
    End Function

    Private Sub pAddToList(ByVal voExt As FENVEVIK.VisualScribe.Engine.Extension)
        Dim iImage As Int32
        Dim voParent As TreeNode
        Dim sName As String
        sName = voExt.ToString
        ' Any extension that is not a ParserExtension is filed under Template Types.
        If TypeOf voExt Is ParserExtension Then
            voParent = moParserNode
            iImage = 0
        Else
            voParent = moTemplateNode
            iImage = 2 '' TemplateType Icon
        End If
        ' Image scheme: 0 for a parser, 2 for a template type, and 5 when no instance can be
        ' created, each plus 1 when Saved. A saved parser gets 1, a saved template 3, and a saved
        ' broken entry 6.
        If voExt.GetInstance() Is Nothing Then
            '' error image;
            iImage = 5
        End If
        ' create the node and configure it
        Dim oNode As TreeNode = voParent.Nodes.Add(voExt.ToString)
        ' Later handlers read the Extension back from the node's Tag.
        oNode.Tag = voExt
        If voExt.Saved Then iImage += 1
        oNode.ImageIndex = iImage
        oNode.SelectedImageIndex = oNode.ImageIndex

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            moExts.Save()
            pPopulateExts()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        Try
            If Not moSelectedExt Is Nothing Then
                ' The context-menu path uses moSelectedExt captured on mouse-down rather than
                ' SelectedNode.
                If MsgBox("Choose OK to Remove '" & moSelectedExt.ToString & "'", MsgBoxStyle.OkCancel) _
                       = MsgBoxResult.Ok Then
                    moExts.Remove(moSelectedExt)

                    pPopulateExts()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Selects whatever node lies under the pointer on any mouse button, so the context menu acts
    ''' on the node that was clicked. Category nodes carry no Tag, which leaves moSelectedExt as
    ''' Nothing.
    ''' </summary>
    Private Sub trvTemplateType_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvExt.MouseDown
        Try
            Dim oP As New System.Drawing.Point(e.X, e.Y)
            Dim otv As TreeView = CType(sender, TreeView)
            Dim vnC As TreeNode = otv.GetNodeAt(oP)
            If vnC Is Nothing Then
                moSelectedExt = Nothing
            Else

                moSelectedExt = CType(vnC.Tag, Extension)
                otv.SelectedNode = vnC
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub trvExt_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvExt.AfterSelect
        Try
            Dim bVisible As Boolean = False
            ' Category nodes have no Tag, so selecting one hides the grid and disables Remove.
            If Not trvExt.SelectedNode Is Nothing AndAlso Not trvExt.SelectedNode.Tag Is Nothing AndAlso TypeOf trvExt.SelectedNode.Tag Is Extension Then
                Dim oVeExt As Extension
                oVeExt = CType(trvExt.SelectedNode.Tag, Extension)
                ' ExtPropertyFull's Location needs a live instance, so the narrower wrapper is
                ' shown when none can be created.
                If oVeExt.GetInstance() Is Nothing Then
                    prgExtension.SelectedObject = New ExtProperty(CType(trvExt.SelectedNode.Tag, Extension))
                Else
                    prgExtension.SelectedObject = New ExtPropertyFull(CType(trvExt.SelectedNode.Tag, Extension))
                End If
                bVisible = True
            End If
            cmdRemove.Enabled = bVisible
            prgExtension.Visible = bVisible
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Wraps an Extension so the property grid shows only these read-only properties.
    ''' </summary>
    Private Class ExtProperty
        Protected moExt As Extension

        Public Sub New(ByVal voExt As Extension)
            moExt = voExt
        End Sub

        Public ReadOnly Property AssemblyName() As String
            Get
                Return (moExt.AssemblyName)
            End Get
        End Property

    End Class
    Private Class ExtPropertyFull
        Inherits ExtProperty


        Public Sub New(ByVal voExt As Extension)
            MyBase.New(voExt)
        End Sub

        Public ReadOnly Property Location() As String
            Get
                ' Reports the code base of the assembly the live instance's type came from.
                Return (moExt.GetInstance.GetType.Assembly.CodeBase)
            End Get
        End Property


    End Class


#End Region

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            If MsgBox("Are you sure you wish to remove all registered items?", MsgBoxStyle.OkCancel, "Remove Items") = MsgBoxResult.Ok Then
                ' Clear is saved at once, unlike single removals, which persist only when Save is
                ' pressed.
                moExts.Clear()
                moExts.Save()
                pPopulateExts()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            ' The Tag check keeps a selected category node from being treated as an extension.
            If Not trvExt.SelectedNode Is Nothing AndAlso Not trvExt.SelectedNode.Tag Is Nothing Then
                Dim oExt As Extension = CType(trvExt.SelectedNode.Tag, Extension)
                If MsgBox("Are you sure you wish to Remove the '" & oExt.ToString & "' Extension ?", MsgBoxStyle.OkCancel, "Remove Extension") = MsgBoxResult.Ok Then
                    moExts.Remove(oExt)
                    pPopulateExts()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
