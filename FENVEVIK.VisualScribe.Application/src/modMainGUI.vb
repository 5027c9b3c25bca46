' Helpers for the main GUI. They build help-file and template-help paths, and find the editor Type
' for a template variable through its document's parser. They also fill a TreeView with registered
' libraries, flagging ones that are loaded or unreachable, and set up script editors, numbered
' variable definitions, form icons and wait cursors. MsgBox gives every prompt the title held in
' modError unless the caller gives a non-empty one.
Option Strict Off
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Imports System.IO
Imports IxreVio
Imports FENVEVIK.VisualScribe.RegLib

Friend Module modMainGUI

    Friend Function VsGUIHelpFile() As String
        ' Help file sits in the same folder as this assembly.
        Return Path.GetDirectoryName(GetType(modMainGUI).Assembly.Location) & "\VisualScribe.chm"
    End Function

    ' This is to ensure the Message Box title is consistent
    '  across all error messages and message boxes
    Friend Function MsgBox(ByVal MsgPrompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, _
            Optional ByVal Title As Object = Nothing) As MsgBoxResult

        Dim vsTmp As String

        ' Title falls back to the modError title when it is Nothing or converts to an empty
        ' string.
        vsTmp = modError.MessageBoxTitle()
        If Not Title Is Nothing Then
            If Title.ToString <> "" Then vsTmp = Title.ToString()
        End If

        Return Microsoft.VisualBasic.MsgBox(MsgPrompt, Buttons, vsTmp)

    End Function

    Friend Function TemplateHelpFile(ByVal voTemplate As ScriptTemplate) As String

        ' Example: library D:\Libs\Core.lib and template "A/B" give
        ' D:\Libs\LibraryHelp\Core.lib.help\A_B.htm.
        Return Path.GetDirectoryName(voTemplate.Templates.Library.FileName) & "\LibraryHelp\" _
                & Path.GetFileName(voTemplate.Templates.Library.FileName) & _
                ".help\" & psFixFileName(voTemplate.Name) & ".htm"

    End Function

    Private Function psFixFileName(ByVal vsFileName As String) As String

        ' Only these five characters become underscores, so "a:b*c" maps to "a_b_c"; any other
        ' character passes through.
        Dim vsTmp As String = vsFileName.Replace("*", "_")
        vsTmp = vsTmp.Replace("?", "_")
        vsTmp = vsTmp.Replace("/", "_")
        vsTmp = vsTmp.Replace("\", "_")
        vsTmp = vsTmp.Replace(":", "_")

        Return vsTmp

    End Function

    Friend Function oGetUserPropType(ByVal voVar As VarDefinition) As Type

        Dim voBaseClass As ParserBaseClass

        ' The parser is found by the variable's DataType through the owning library's document
        ' finder.
        voBaseClass = voVar.VarDefinitions.Template.Templates.Library.Document().Finder().Item(FindObjectType.fotParser, voVar.DataType)

        If voBaseClass Is Nothing Then
            ' No parser for the data type and a parser with no edit type name each raise an error,
            ' so a Type is returned only for properties that have an editor.
            Err.Raise(-2147221502, _
                    , "Invalid data type for this Property (" & voVar.Name & ").")
        End If

        If voBaseClass.EditDataTypeName() = "" Then
            Err.Raise(-2147221501, , "'" & voVar.Name & "' (" & voBaseClass.DisplayName() & ") requires no User Interface")
        End If

        oGetUserPropType = oGetType(voBaseClass.EditDataTypeName())

    End Function

    Friend Function oGetType(ByVal vsCodedID As String) As Type

        Dim voType As Type = Nothing

        If vsCodedID <> "" Then
            ' Lookup ignores case and raises on an unknown name instead of returning Nothing; only
            ' an empty name yields Nothing.
            voType = Type.GetType(vsCodedID, True, True)
        End If

        Return voType

    End Function

    Friend Function GetHelpFilePath(ByVal vsHelpCHM As String, ByVal vsHTMFile As String) As String

        ' Example: ("x.chm", "a.htm") gives "mk:@MSITStore:x.chm::/a.htm".
        Return "mk:@MSITStore:" & vsHelpCHM & "::/" & vsHTMFile

    End Function

    ''' <summary>
    ''' Builds one node per registered library. rcolRowInfo is replaced by a new Collection holding
    ''' the error text, keyed by library name, for every library whose check fails. Libraries
    ''' already loaded in voDoc are greyed, and they are left out when vbIncludeLoadedLibs is False.
    ''' </summary>
    Friend Sub PopulateLibList(ByVal voDoc As Document, ByRef rcolRowInfo As Collection, _
            ByVal vtrvList As TreeView, _
            Optional ByVal vsSelectedLibName As String = "", Optional ByVal vbIncludeLoadedLibs As Boolean = True, _
            Optional ByVal vbClearFirst As Boolean = True)

        Dim vbIsLoadedLib As Boolean
        Dim voLibList As Collection
        Dim vnLoop As Integer
        Dim voLibFile As LibRegItem
        Dim voNode As TreeNode

        Dim voReg As New Register()

        If vbClearFirst Then
            vtrvList.Nodes.Clear()
        End If

        rcolRowInfo = New Collection

        voLibList = voReg.GetLibraries()
        For vnLoop = 1 To voLibList.Count
            vbIsLoadedLib = False

            voLibFile = CType(voLibList.Item(vnLoop), LibRegItem)
            voNode = AddLibToList(vtrvList, voLibFile.Path, voLibFile.LibraryName)

            Try
                ' GetAttr raises when the path cannot be reached, so such libraries go to the
                ' Catch; an error from the Libraries lookup lands there too.
                GetAttr(voLibFile.Path)
                If voDoc.Libraries.Item(voLibFile.LibraryName) IsNot Nothing Then
                    vbIsLoadedLib = True
                    voNode.ForeColor = SystemColors.GrayText
                    voNode.Text = voNode.Text
                End If

            Catch
                voNode.ImageIndex = 6
                voNode.SelectedImageIndex = 6
                ' Adding a second entry under the same library name raises from inside this Catch.
                rcolRowInfo.Add("Path: " & voLibFile.Path & vbNewLine & Err.Description, voLibFile.LibraryName)

            End Try

            ' A node is selected only when its display text equals vsSelectedLibName.
            If vbIncludeLoadedLibs Or Not vbIsLoadedLib Then
                vtrvList.Nodes.Add(voNode)
                If voNode.Text = vsSelectedLibName Then
                    vtrvList.SelectedNode = voNode
                    voNode.EnsureVisible()
                End If
            End If

        Next

    End Sub
    Friend Sub RemoveControlFromParent(ByVal voControl As Control, Optional ByVal vbAndDispose As Boolean = True)

        Utility.Utility.RemoveControlAndLoseFocus(voControl)
        ' Pass False when the removed control is to be reused.
        If vbAndDispose Then voControl.Dispose()

    End Sub

    Friend Function AddLibToList(ByVal vtrvList As TreeView, ByVal vsPath As String, ByVal vsDescription As String) As TreeNode

        Dim voNode As New TreeNode()

        voNode.Text = vsDescription
        ' The node is returned unattached; the caller decides whether to add it, and Tag carries
        ' the library path.
        voNode.Tag = vsPath
        voNode.ImageIndex = 1
        voNode.SelectedImageIndex = 4

        Return voNode

    End Function

    Friend Function foCreateScriptEditControl(ByVal vnIndex As Integer) As ScriptEditor.ScriptEditControl
        Dim voNew As New ScriptEditor.ScriptEditControl()
        voNew.Enabled = True ' so line numbers can properly respond to mouse click
        voNew.CutCopyAllowed = True
        ' The index suffix keeps names distinct when several editors exist.
        voNew.Name = "oScriptEdit" & vnIndex

        Return voNew
    End Function

    ''' <summary>
    ''' Adds a definition named vsPrefix and the first free number above the count (PREDEF1,
    ''' PREDEF2 ...) and gives it vsDescription.
    ''' </summary>
    Friend Function AddNewVarDef(ByVal voVarDefs As VarDefinitions, ByVal vsPrefix As String, ByVal vsDescription As String) As VarDefinition
        ' Tries Count+1 upward until Add stops throwing DuplicateNameException. Example: with
        ' PREDEF1 and PREDEF3 present, PREDEF3 fails and PREDEF4 is added. Other exceptions
        ' propagate.
        Dim lnNumber As Integer = voVarDefs.Count

        Do
            lnNumber += 1
            Try
                AddNewVarDef = voVarDefs.Add(vsPrefix & lnNumber)
                Exit Do
            Catch ex As System.Data.DuplicateNameException
            End Try
        Loop
        AddNewVarDef.Description = vsDescription
    End Function

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Friend Sub SetFormIcon(ByVal vfrmIcon As Form, ByVal vimlIcons As ImageList, ByVal vnIndex As Integer)
        ' GetHicon creates an unmanaged handle that Icon.FromHandle does not own. The form gets a
        ' clone, so the handle can be destroyed in Finally.
        Dim lhIcon As IntPtr = CType(vimlIcons.Images.Item(vnIndex), System.Drawing.Bitmap).GetHicon()
        Try
            Using loTmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(lhIcon)
                vfrmIcon.Icon = CType(loTmpIcon.Clone(), System.Drawing.Icon)
            End Using
        Finally
            Try
                DestroyIcon(lhIcon)
            Catch ex As EntryPointNotFoundException
                ' Mono's user32 has no DestroyIcon: the handle is then left to Mono.
            End Try
        End Try
    End Sub

    Friend Sub HourGlassCursor(ByRef roCursor As Cursor, ByVal vfrmFor As Form)
        ' Pair with RestoreCursor, passing the same variable to get the saved cursor back.
        roCursor = vfrmFor.Cursor
        vfrmFor.Cursor = Cursors.WaitCursor
    End Sub
    Friend Sub RestoreCursor(ByRef roCursor As Cursor, ByVal vfrmFor As Form)
        vfrmFor.Cursor = roCursor
    End Sub

End Module
