' Lets the user browse, add, create and unregister libraries in a modal dialog. AddReferences
' stores the document and product identity, sets up icons, file filters and the Create button,
' fills the tree and then shows the form modally. Selecting a tree node shows that library's
' properties in a property grid, or an error text in its place. Property providers are cached in
' mcolLibDocs, keyed by node text. Adding, creating and removing all work through the Register
' class, and each one refreshes the tree through pPopulateLibList.
Imports FENVEVIK.VisualScribe.RegLib

Friend Class frmLibraries


	''' <summary>
	''' Raised only by pGetLibFile, after a library file has been registered, and carries its
	''' registry name.
	''' </summary>
	Public Event evLibraryAdded(ByVal vsLibraryName As String)

	Private moDoc As Engine.Document
	''' <summary>
	''' Cache of property providers keyed by node text. pShowLibProperties builds and stores an
	''' entry when the key is missing.
	''' </summary>
	Private mcolLibDocs As Collection

    Private moIdentity As Overlay.IProductIdentity


	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' All setup happens before ShowDialog, which blocks until the user closes the form, so the
	''' caller regains control only afterwards.
	''' </summary>
	Public Sub AddReferences(ByVal voDoc As Engine.Document, ByVal frmParent As Form, ByVal imlIcons As ImageList, ByVal voIdentity As Overlay.IProductIdentity)
		moDoc = voDoc
        moIdentity = voIdentity

        trvAvail.ImageList = imlIcons
		SetFormIcon( Me, imlIcons, 1)

		' Creating libraries depends on the EditLibraries licence mode; adding and removing do
		' not.
		cmdCreate.Enabled = voDoc.LicenceInfo.IsEnabled(Engine.LicenceInfo.Mode.EditLibraries)

		dlgFileFind.Filter = voIdentity.ProductName & " Libraries (*.vslib)|*.vslib|All files|*.*"
		dlgSave.Filter = dlgFileFind.Filter

		pPopulateLibList()

		Me.ShowDialog(frmParent)
	End Sub

	''' <summary>
	''' After a refill nothing is selected yet, so the grid, the error box and the Remove button
	''' stay hidden or disabled until AfterSelect runs.
	''' </summary>
	Private Sub pPopulateLibList(Optional ByVal vsSelectedLibName As String = "")
		PopulateLibList(moDoc, mcolLibDocs, trvAvail, vsSelectedLibName, True, True)

		prgLib.Visible = False
		txtError.Visible = False
		cmdAvailRemove.Enabled = False
	End Sub

	Private Sub pShowLibProperties(ByVal voNode As TreeNode)
        Dim oDoc As Engine.Document
		Dim oLibPropertiesProvider As Object = Nothing
		Try
			' Collection.Item throws for an unknown key, so the outer Catch is the cache-miss
			' path.
			oLibPropertiesProvider = mcolLibDocs.Item(voNode.Text)
		Catch
			Try
				' Grey nodes wrap the matching library already in moDoc. Other nodes load a
				' library by name into a fresh blank document.
				If pbNodeIsExistingLib(voNode) Then
					oLibPropertiesProvider = New clsLibraryPropertiesRW(moDoc.Libraries.Item(voNode.Text))
				Else
					oDoc = New Engine.Document
					oDoc.InitNew("")
					oLibPropertiesProvider = New clsLibraryProperties(oDoc.Libraries.Add(voNode.Text, False))
				End If

				mcolLibDocs.Add(oLibPropertiesProvider, voNode.Text)
			Catch
				' On failure the error text becomes the value and is not cached, so the branch
				' below shows it in txtError and the next selection tries again.
				oLibPropertiesProvider = Err.Description
			End Try
		End Try

		' Only clsLibraryProperties instances, including derived types, go to the grid; anything
		' else is shown as text.
		If TypeOf oLibPropertiesProvider Is clsLibraryProperties Then
			prgLib.SelectedObject = oLibPropertiesProvider
			prgLib.Dock = DockStyle.Fill
			txtError.Visible = False
			prgLib.Visible = True
		Else
			txtError.Text = CStr(oLibPropertiesProvider)
			txtError.Dock = DockStyle.Fill
			prgLib.Visible = False
			txtError.Visible = True
		End If
	End Sub

	Private Function pbNodeIsExistingLib(ByVal voNode As TreeNode) As Boolean
		' Whether a library is loaded is known only from the node's GrayText colour, which the
		' tree fill sets.
		Return voNode.ForeColor.Equals(SystemColors.GrayText)
	End Function

	Private Sub trvAvail_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvAvail.AfterSelect
		Try
			pShowLibProperties(e.Node)

			Dim blWrite As Boolean = pbNodeIsExistingLib(e.Node)

			' Libraries loaded in the current document cannot be unregistered from here.
			cmdAvailRemove.Enabled = Not blWrite
		Catch ex As Exception
            ShowError(ex, "")
		End Try
	End Sub

	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

	Private Sub cmdAvailAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAvailAdd.Click
		Try
			If dlgFileFind.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				pGetLibFile(dlgFileFind.FileName)
			End If
		Catch ex As Exception
			ShowError(ex, "")
		End Try
	End Sub

	Private Sub pGetLibFile(ByVal vsFile As String)
		Dim oLibReg As LibRegItem
		Dim oReg As New Register
		Dim sRegName As String = Engine.Libraries.GetLibFileRegName(vsFile)

		oLibReg = oReg.GetLibraryInfo(sRegName)

		If Not oLibReg Is Nothing Then
			' Refilling with the clashing name selected lets the check below inspect that
			' library's node.
			pPopulateLibList(oLibReg.LibraryName)

			' Same registry name and same path means the file is already registered.
			If oLibReg.Path = vsFile Then
                Err.Raise(vbObjectError, , "This item is already present in the Available Reference List")
			End If

			If Not trvAvail.SelectedNode Is Nothing Then
				' A grey selected node means the name clashes with a loaded library, and that is
				' refused.
				If pbNodeIsExistingLib(trvAvail.SelectedNode) Then
                    Err.Raise(vbObjectError, , "Unable to Register new library '" & oLibReg.LibraryName & "' - Library conflicts with an existing loaded library")
				End If
			End If


			' Otherwise the user may replace the entry. Choosing No raises an error, which
			' cmdAvailAdd_Click shows via ShowError.
			If MsgBox("The library you have selected conflicts with an existing library with Reference '" & sRegName & "'" & vbCrLf & "Do you wish to replace the existing library with the one you have selected?" & vbCrLf & "Choose Yes to replace, or No to cancel the operation.", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
                Err.Raise(vbObjectError, , "Library selection cancelled")
			End If
		End If

		' Reached when there is no registry entry or the user chose to replace it.
		oReg.AddLibrary(sRegName, vsFile)
		RaiseEvent evLibraryAdded(sRegName)

		MsgBox("Library '" & sRegName & "' successfully registered", MsgBoxStyle.OkOnly, Nothing)

		pPopulateLibList(sRegName)
	End Sub


	Private Sub prgLib_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles prgLib.SelectedObjectsChanged
		Me.prgLib.Visible = True
	End Sub

	Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
		Dim sRegName As String = ""
        Dim oDoc As Engine.Document
		Dim oLibrary As Engine.Library
		Dim oReg As New Register
		Dim oLibReg As LibRegItem

		Try
			' Re-prompts with the previous entry pre-filled until the name is unused. An empty
			' answer, which is also what Cancel returns, leaves the method.
			Do While True
				oLibReg = Nothing
				sRegName = InputBox("Please enter a Reference Name for the new library." & vbCrLf & "This is the name that will appear in the list of Available Libraries", "New Library", sRegName)
				If sRegName = "" Then
					Exit Sub
				End If

				oLibReg = oReg.GetLibraryInfo(sRegName)
				If Not oLibReg Is Nothing Then
					MsgBox("The library Reference name refers to an existing library." & vbCrLf & _
					  "Please Choose another name, or remove the existing '" & oLibReg.LibraryName & "' library before creating a new one with the same name.", MsgBoxStyle.Exclamation, Nothing)
				End If

				If oLibReg Is Nothing Then
					Exit Do
				End If
			Loop

			If Not sRegName = "" Then
			    If dlgSave.ShowDialog = DialogResult.OK Then
				    Dim sPath As String = dlgSave.FileName

				    oDoc = New Engine.Document
				    oDoc.InitNew("")

				    ' The library lives in a throwaway document. Its display name and description
				    ' default to the reference name before it is saved to the chosen path and
				    ' registered.
				    oLibrary = oDoc.Libraries.Add(sRegName, True)

				    oLibrary.DisplayName = oLibrary.Name
				    oLibrary.Description = oLibrary.Name

				    oLibrary.Save(sPath)
				    oLibrary.Register()

				    pPopulateLibList(oLibrary.Name)

				    oDoc = Nothing
			    End If
			End If
		Catch ex As Exception
            ShowError(ex, "")
        End Try
	End Sub

	Private Sub cmdAvailRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAvailRemove.Click
		Dim oReg As Register
		Dim oLibReg As LibRegItem

		oReg = New Register

		Try
			oLibReg = oReg.GetLibraryInfo(trvAvail.SelectedNode.Text)
			If Not oLibReg Is Nothing Then
				If MsgBox("Are you sure you wish to remove the selected Library from the Available References?" & vbCrLf & "(Note: This will not delete any files)", MsgBoxStyle.OkCancel, "Remove Reference") = MsgBoxResult.Ok Then

					' Removes only the registry entry; the library file stays on disk.
					oLibReg.Remove()

					pPopulateLibList()
				End If
			End If
		Catch ex As Exception
            ShowError(ex, "")
		End Try
	End Sub

	Private Sub frmLibraries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Points the form's help provider at the application help file.
		Me.HelpProvider1.HelpNamespace = VsGUIHelpFile()
	End Sub


End Class
