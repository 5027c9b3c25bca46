' A modal dialog edits the input scripts of a script selector. It has one tab for each entry in
' the selectable static list and a final default-script tab keyed ".". Each tab holds a
' ucScriptSelectorInputTab with intellisense data built from the variable's template. bEdit builds
' the tabs through poAddTab, which records each editor in mcolEditors. After the dialog closes, OK
' (tracked by mbOKPressed) makes every editor save its text, and then the settings are saved.
' Cancel or closing the window leaves everything unsaved. bEdit returns an Object holding True
' only when OK was pressed and at least one editor changed.
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Friend Class frmEditScriptSelectorScripts
	Inherits PositionSavableForm

       ''' <summary>
       ''' Only cmdOK_Click sets this to True, and bEdit reads it after ShowDialog returns in place
       ''' of the dialog result.
       ''' </summary>
       Dim mbOKPressed As Boolean = False
       ''' <summary>
       ''' Holds every editor made by poAddTab, the default tab included; bEdit goes through it to
       ''' save.
       ''' </summary>
       Private mcolEditors As Collection
       ''' <summary>
       ''' The default-script editor, which is also in mcolEditors, so it is saved with the others.
       ''' </summary>
       Private moOther As ucScriptSelectorInputTab
       ''' <summary>
       ''' Must be set before any tab is built, because poAddTab passes it to each editor's Init.
       ''' </summary>
       Private moInfo As ScriptSelectorDesignTimeSettings

       '// Open the corresponding dialog
       Public Function bEdit(ByVal vfrmParent As System.Windows.Forms.Form, _
                               ByVal voInfo As ScriptSelectorDesignTimeSettings, _
                               ByVal voForVar As VarDefinition) As Object

           Dim lbChanged As Boolean
           Dim lctlEdit As ucScriptSelectorInputTab
           Dim lobjNode As ListItem
           Dim lxmlNode As System.Xml.XmlNode

           moInfo = voInfo

           ' A new collection is made on every call, before any tab is added, because poAddTab
           ' appends to it.
           mcolEditors = New Collection

           For Each lobjNode In moInfo.SelectableList.StaticList
               ' Each static list item gives one tab, titled by its display value and keyed by its
               ' item value.
               lctlEdit = poAddTab(lobjNode.DisplayValue, lobjNode.ItemValue, voForVar.VarDefinitions.Template)
               '// Connect this information

               lctlEdit.Tag = lobjNode
           Next

           lxmlNode = moInfo.DefaultScript

           ' Added last, so the default tab comes after all the list tabs.
           moOther = poAddTab("(Default Script)", ".", voForVar.VarDefinitions.Template)

           '//////////////
           '//  show it
           '//////////////
           Me.Text = "Input Scripts for '" & voForVar.Name & "'"
           ' ShowDialog blocks until the form closes; its result is ignored, and mbOKPressed
           ' decides what happens next.
           Me.ShowDialog(vfrmParent)

           lbChanged = False
           If mbOKPressed Then
               '// Save all (dirty) tabs
               For Each lctlEdit In mcolEditors
                   lctlEdit.SaveText()
                   ' The Or adds up the flags: if only the second of three tabs was edited,
                   ' lbChanged ends up True.
                   lbChanged = lbChanged Or lctlEdit.Changed
               Next

               ' Save runs after every OK, even when no tab changed.
               moInfo.Save()
           End If

           '////////////////////////////////
           '// Return the OK Pressed value
           '////////////////////////////////
           bEdit = mbOKPressed And lbChanged

       End Function
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Function poAddTab(ByVal vsTabName As String, _
                                   ByVal vsKey As String, _
                                   ByVal voTemplate As ScriptTemplate) As ucScriptSelectorInputTab

           Dim lctlEdit As ucScriptSelectorInputTab
           Dim lcolBIFs As IxreVio.ScriptEditor.BuiltInFunctions
           Dim lpnlTab As New TabPage

           lpnlTab.Dock = DockStyle.Fill

           lpnlTab.Text = vsTabName
           lctlEdit = New ucScriptSelectorInputTab
           lctlEdit.Dock = DockStyle.Fill
           ' Every tab gets built-ins and dropdowns from the same template passed in by bEdit.
           lcolBIFs = Intellisense.colBuiltIns(voTemplate)

           lctlEdit.BuiltIns = lcolBIFs '// Needed for intellisense
           lctlEdit.DropDowns = Intellisense.IntellisenseMenu(voTemplate)

           lpnlTab.Controls.Add(lctlEdit)

           '// Remember it...
           mcolEditors.Add(lctlEdit)
           ' Init runs only after the editor is in mcolEditors and on its tab page, and gets the
           ' shared settings and this tab's key.
           lctlEdit.Init(moInfo, vsKey)

           ' Tabs appear in the order poAddTab is called.
           tabMain.Controls.Add(lpnlTab)

           Return lctlEdit
       End Function
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
           mbOKPressed = True
           ' Closing the form ends ShowDialog, so control returns to bEdit.
           Me.Close()
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
           ' Cancel only closes the form; mbOKPressed stays False, so bEdit neither saves nor
           ' reports a change.
           Me.Close()
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub frmEditScriptSelectorScripts_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           HelpProvider1.HelpNamespace = modBasic.ElmeLiaHelpFile
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
   End Class
