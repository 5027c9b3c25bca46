' Modal editor for a script-valued element property. bEditCustom loads the property's
' CustomScriptInfo into the seTest editor, shows the dialog and returns whether the script was
' saved. Edits set mbChanged, and cmdOK_Click writes the script back only when it changed, then
' sets mbUpdated.
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Friend Class frmCustomScript

#Region "Private Members"
    Inherits PositionSavableForm

    Public mbChanged As Boolean
    Public mbUpdated As Boolean = False

#End Region

#Region "Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

#End Region

#Region "Public Functions"

    Private moInfo As CustomScriptInfo

    Public Function bEditCustom(ByVal vfrmParent As Form, ByVal voElement As Element, ByVal vsPropertyKey As String) As Boolean

        ' moInfo has to be set before ShowDialog, because cmdOK_Click writes the edited script
        ' back into it.
        moInfo = voElement.PropertyNode(vsPropertyKey).ValueObject()

        seTest.BuiltIns = Intellisense.colBuiltIns(voElement.Template())
        seTest.oText = moInfo.Script()

        seTest.DropDowns = Intellisense.IntellisenseMenu(voElement)
        ' Reset after loading the editor so that only edits made while the dialog is open mark the
        ' script as changed.
        mbChanged = False

        Me.Text = voElement.Template.Properties().Item(vsPropertyKey).Description

        Me.ShowDialog(vfrmParent)

        Return mbUpdated

    End Function

#End Region

    Private Sub seTest_ContentsChanged(ByVal sender As System.Windows.Forms.Control, ByVal e As System.EventArgs) Handles seTest.ContentsChanged

        mbChanged = True

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            If mbChanged Then

                Dim oNewScriptNode As XmlNode = seTest.oText()

                With moInfo.Script

                    Dim oScriptNode As XmlNode

                    ' Removes the current SCRIPT child so that the node added below replaces it.
                    oScriptNode = AddSingleNode(moInfo.Script(), "SCRIPT")
                    .RemoveChild(oScriptNode)

                    ' ImportNode deep-copies the editor's node into this document, since
                    ' AppendChild rejects a node owned by another document.
                    oScriptNode = .OwnerDocument.ImportNode(oNewScriptNode, True)

                    AddNode(moInfo.Script(), "SCRIPT").AppendChild(oScriptNode)

                End With

                moInfo.Save()

                mbUpdated = True
            End If

            Me.Close()

        Catch oE As Exception

            ' On error, Close is skipped, so the dialog stays open with the edits.
            ShowError(oE)

        End Try

    End Sub

    Private Sub frmCustomScript_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()

    End Sub
End Class
