' Edits a custom script property either inline, in an embedded script editor, or through a
' button-and-text control, depending on the variable's design-time settings. Each Init stores the
' variable definition before pInit chooses the layout, then always initialises the button control
' as well. In inline mode, every edit is copied into the SCRIPT node of the element's
' CustomScriptInfo, saved, and reported through DataChanged. In button mode, the button's own
' DataChanged is forwarded. ucCustomScriptButton opens frmCustomScript and reports a change only
' when that dialog returns True.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Partial Public Class ucCustomScript
    Implements IUserProperty, IMenuEntry

    Private moButton As IUserProperty
    Private moVar As VarDefinition
    ''' <summary>
    ''' Editor height in text lines, used only in inline mode; a stored value of 0 becomes 1.
    ''' </summary>
    Private mnRequiredLines As Integer
    Private moDesign As CustomScriptDesignTimeSettings
    Private moInfo As CustomScriptInfo

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IUserProperty.DataChanged
    Public Event StatusMessage(ByVal sender As Object, ByVal e As Engine.StatusMessageEventArgs) Implements IMenuEntry.StatusMessage

    Protected Sub OnDataChanged(ByVal e As EventArgs)
        RaiseEvent DataChanged(Me, e)
    End Sub

    Public Sub Init(ByVal voVar As VarDefinition) Implements Utility.IUserProperty.Init
        moVar = voVar
        pInit()
        ' Runs after pInit, because pInit is what assigns moButton.
        moButton.Init(voVar)
    End Sub

    Public Sub Init(ByVal voElement As Engine.Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
        moVar = voElement.Template.Properties.Item(vsPropertyKey)
        moInfo = voElement.PropertyNode(moVar.Name).ValueObject("")

        pInit()
        ' The handler is detached while the stored script is loaded, so that any ContentsChanged
        ' raised by the load is not written back and reported as a user edit.
        If moDesign.Inline = True Then
            RemoveHandler seTest.ContentsChanged, AddressOf seTest_ContentsChanged
            seTest.oText = modXML.AddSingleNode(moInfo.Script, "SCRIPT")
            AddHandler seTest.ContentsChanged, AddressOf seTest_ContentsChanged
            seTest.DropDowns = Intellisense.IntellisenseMenu(voElement)
        End If
        moButton.Init(voElement, vsPropertyKey)
    End Sub

    ''' <summary>
    ''' Requires moVar to be set first, since the mode, toolbar, line count and caption all come
    ''' from its design-time settings and description.
    ''' </summary>
    Private Sub pInit()
        moButton = Me.ucButton
        moDesign = moVar.DesignTimeSettings


        If moDesign.Inline = True Then
            seTest.ButtonsVisible = moDesign.ShowToolbar

            pnlInLine.Dock = DockStyle.Fill
            pnlInLine.Visible = True
            ucButton.Visible = False

            mnRequiredLines = moDesign.Lines
            If mnRequiredLines = 0 Then mnRequiredLines = 1
            lblCaption.Text = moVar.Description
        Else
            ucButton.Dock = DockStyle.Fill
            ucButton.Visible = True
            pnlInLine.Visible = False
        End If

    End Sub

    Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
        If moDesign.Inline = False Then
            Return moButton.PreferredHeight
        Else
            ' For example, 3 lines with the toolbar gives 3*16+40 = 88 pixels, and 68 without it;
            ' a stored 0 lines gives 16+20 = 36.
            Return (mnRequiredLines * 16) + IIf(moDesign.ShowToolbar, 40, 20)
        End If
    End Function

    Public Function PreferredWidth() As Integer Implements Utility.IUserProperty.PreferredWidth
        If moDesign.Inline = False Then
            Return moButton.PreferredWidth
        Else
            ' Never narrower than 230 pixels, and wider only when the caption label is.
            Return IIf(lblCaption.Width < 230, 230, lblCaption.Width)
        End If
    End Function

    Public Sub MenuClick() Implements Utility.IMenuEntry.MenuClick
        Me.ucButton.TEOnButtonClick()
    End Sub

    Private Sub seTest_ContentsChanged(ByVal sender As System.Windows.Forms.Control, ByVal e As System.EventArgs)
        Try
            Dim oNew As Xml.XmlNode = seTest.oText
            With moInfo.Script
                ' The current SCRIPT node is removed and a fresh one is added, so the stored
                ' script holds only the latest edit.
                Dim oNode As Xml.XmlNode = modXML.AddSingleNode(moInfo.Script, "SCRIPT")
                .RemoveChild(oNode)
                ' The editor's node belongs to another XmlDocument, so it must be imported into
                ' the script's owner document before it can be appended.
                oNode = .OwnerDocument.ImportNode(oNew, True)
                modXML.AddNode(moInfo.Script, "SCRIPT").AppendChild(oNode)
            End With
            ' Every edit is saved at once, before listeners are told through DataChanged.
            moInfo.Save()
            OnDataChanged(EventArgs.Empty)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub ucButton_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucButton.DataChanged
        OnDataChanged(e)
    End Sub

    Private Sub ucCustomScript_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = modBasic.ElmeLiaHelpFile
    End Sub
End Class

Public Class ucCustomScriptButton
    Inherits ucButtonAndText

    Public Overrides Sub TEOnButtonClick()
        Dim ofrm As New frmCustomScript
        ' Listeners are notified only when the dialog reports that the script was changed.
        If ofrm.bEditCustom(Me.ParentForm, moElem, msProperty) = True Then OnDataChanged()
    End Sub
End Class
