'15-SEP-2006
'   Uses the ScriptEditControl, which now colorizes and adds most of what
'   I had to implement over again here.
'17-SEP-20-6
'   Changed seText to seTest, so that search-and-replace will replace all
'   instances of "seText" with "seGenScript."
Imports FENVEVIK.VisualScribe.Utility

Imports FENVEVIK.VisualScribe.Engine

Imports System.Xml

Friend Class frmGenScript
    Inherits PositionSavableForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private mbChanged As Boolean
    Private mbUpdated As Boolean = False
    Private moGenInfo As GeneratedTextDesignTimeSettings

    ''' <summary>
    ''' Shows the editor modally and returns True only when OK saved a changed script; Cancel, or OK
    ''' with no edits, returns False.
    ''' </summary>
    Public Function bEditGenScript(ByVal vfrmParent As Form, _
                                        ByVal voVarDef As VarDefinition, _
                                        ByVal voGenInfo As GeneratedTextDesignTimeSettings) As Boolean

        moGenInfo = voGenInfo

        seTest.BuiltIns = Utility.Intellisense.colBuiltIns(voVarDef.VarDefinitions.Template)
        seTest.oText = moGenInfo.Script

        seTest.DropDowns = Utility.Intellisense.IntellisenseMenu(voVarDef.VarDefinitions.Template)

        ' Reset after the editor is filled, so only later edits mark the script for saving.
        mbChanged = False

        Text = "Designing Property '" & voVarDef.Name & "'"

        Call ShowDialog(vfrmParent)

        bEditGenScript = mbUpdated

    End Function

    Private Sub seTest_ContentsChanged(ByVal sender As System.Windows.Forms.Control, ByVal e As System.EventArgs) Handles seTest.ContentsChanged
        mbChanged = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim oScript As XmlNode
        Dim oNode As XmlNode

        Try
            If mbChanged Then

                oScript = seTest.oText
                With moGenInfo.Script
                    ' Drops the current SCRIPT child so the replacement below does not sit beside
                    ' it.
                    oNode = AddSingleNode(moGenInfo.Script, "SCRIPT")
                    .RemoveChild(oNode)
                    ' The editor's node belongs to another document and must be imported deeply
                    ' before it can be appended.
                    oNode = .OwnerDocument.ImportNode(oScript, True)
                    AddNode(moGenInfo.Script, "SCRIPT").AppendChild(oNode)
                End With

                moGenInfo.Save()
                mbUpdated = True

            End If
            Close()

        Catch ex As Exception
            ' On failure the dialog stays open, because Close is skipped.
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub frmGenScript_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub
End Class
