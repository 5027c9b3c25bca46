' Edits the script stored under one key of a ScriptSelectorDesignTimeSettings, or points that key
' at another script instead. Init must run first: it stores the settings and key, fills the
' redirect combo, loads the script into seEdit, and holds mbInitialising so these steps are not
' counted as edits. A redirect change is written to the settings at once by pSetRedirect. Script
' text is written only when SaveText is called, and Changed reports either kind of change.
#Region "Imports"

Imports System.Xml
Imports IxreVio.ScriptEditor

#End Region

Friend Class ucScriptSelectorInputTab
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Global Variables"

    ''' <summary>
    ''' Set only by editor edits after Init, and the sole gate for SaveText; mbChanged also covers
    ''' redirect changes.
    ''' </summary>
    Private mbTextChanged As Boolean
    Private moInfo As ScriptSelectorDesignTimeSettings
    Private msKey As String
    Private mbInitialising As Boolean
    Private mbChanged As Boolean

#End Region

    Public Property BuiltIns() As BuiltInFunctions
        Get
            BuiltIns = seEdit.BuiltIns
        End Get
        Set(ByVal Value As BuiltInFunctions)
            seEdit.BuiltIns = Value
        End Set
    End Property

    Public Property DropDowns() As DropDownItems
        Get
            DropDowns = seEdit.DropDowns
        End Get
        Set(ByVal Value As DropDownItems)
            seEdit.DropDowns = Value
        End Set
    End Property

    Public Sub Init(ByVal voSettings As ScriptSelectorDesignTimeSettings, ByVal vsKey As String)
        mbTextChanged = False
        mbChanged = False

        ' Held while the list and editor are filled, so events they fire neither write a redirect
        ' back nor mark the tab changed.
        mbInitialising = True

        moInfo = voSettings
        msKey = vsKey
        Call pPopulateList()

        seEdit.oText = moInfo(msKey)
        mbInitialising = False
    End Sub

    Private Sub pPopulateList()
        Dim sOldKey As String

        ' An empty redirect key means no redirect, so the box starts unchecked.
        sOldKey = moInfo.RedirectScriptKey(msKey)
        chkRedirect.Checked = (sOldKey <> "")

		Dim oLI As ListItem

		' The tab's own key is skipped so a script cannot redirect to itself; the entry matching
		' the stored redirect is preselected.
		For Each oLI In moInfo.SelectableList.StaticList
			If oLI.ItemValue <> msKey Then
				cmbSameAs.Items.Add(oLI)
				If oLI.ItemValue = sOldKey Then
					cmbSameAs.SelectedItem = oLI
				End If
			End If
		Next 'oLI
        ' "." is the default script's key, so the default entry is offered to every other key but
        ' not to the default script itself.
        If msKey <> "." Then
            Dim oDefaultScriptsItem As New ListItem("<Default Script>", ".")
            cmbSameAs.Items.Add(oDefaultScriptsItem)
            If oDefaultScriptsItem.ItemValue = sOldKey Then
                cmbSameAs.SelectedItem = oDefaultScriptsItem
            End If
        End If
    End Sub

    Private Sub seEdit_ContentsChanged(ByVal sender As System.Windows.Forms.Control, ByVal e As System.EventArgs) Handles seEdit.ContentsChanged
        If Not mbInitialising Then
            mbTextChanged = True
            mbChanged = True
        End If
    End Sub

	' save the scripts only on OK. Since every time we call,
	' get_Key here, a copy of the script is made.
	Public Sub SaveText()
		' Redirect-only changes are not written here; pSetRedirect has already stored them.
		If mbTextChanged Then
			moInfo(msKey) = poPrePendSCRIPT(seEdit.oText)
		End If
	End Sub

	''' <summary>
	''' ImportNode deep-copies the edited node into a fresh document under a new SCRIPT root, so the
	''' stored node does not belong to the editor's document; for example &lt;X/&gt; becomes
	''' &lt;SCRIPT&gt;&lt;X/&gt;&lt;/SCRIPT&gt;.
	''' </summary>
	Private Function poPrePendSCRIPT(ByVal voScript As XmlNode) As XmlNode
		Dim oTempScriptDoc As New XmlDocument
		Dim oChild As XmlNode
		Dim oNewScript As XmlNode

        oNewScript = oTempScriptDoc.CreateElement("SCRIPT")
        oTempScriptDoc.AppendChild(oNewScript)
        oChild = oTempScriptDoc.ImportNode(voScript, True)
        oNewScript.AppendChild(oChild)

		Return oNewScript
	End Function

	Private Sub chkRedirect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRedirect.CheckedChanged
		Try
			' A redirected key hides the editor and enables the combo; unchecking reverses both.
			seEdit.Visible = Not chkRedirect.Checked
			cmbSameAs.Enabled = chkRedirect.Checked
			Call pSetRedirect()
		Catch ex As Exception
			ShowError(ex, "")
		End Try

	End Sub

    Private Sub pSetRedirect()
        ' moInfo is Nothing until Init runs, so events raised before then are ignored.
        If Not moInfo Is Nothing Then
            If Not mbInitialising Then
                ' Checking the box with nothing selected stores "", which clears the redirect
                ' until an item is picked and this runs again.
                If chkRedirect.Checked AndAlso Not (cmbSameAs.SelectedItem Is Nothing) Then
                    moInfo.RedirectScriptKey(msKey) = CType(cmbSameAs.SelectedItem, ListItem).ItemValue
                Else
                    moInfo.RedirectScriptKey(msKey) = ""
                End If
                mbChanged = True
            End If
        End If
    End Sub

    Public ReadOnly Property Changed() As Boolean
        Get
            Changed = mbChanged
        End Get
    End Property

    Private Sub cmbSameAs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSameAs.SelectedIndexChanged
        Try
            Call pSetRedirect()
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

End Class
