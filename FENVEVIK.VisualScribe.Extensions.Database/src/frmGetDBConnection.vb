' Shows a modal dialog where the user picks, creates, copies, edits, renames or deletes saved
' database connections, and returns a tested connection for a given node. Connect stores the
' DBConnectionInfo and node in fields, shows the form, and returns moInfo.DatabaseConnection only
' if an accepting path set mbOK. The list view mirrors moInfo.ConnectionList: each ListViewItem
' carries its DBConnectionItem in Tag, and each change to the list is followed by
' ConnectionList.Save(). Connection strings come from the OLE DB Data Link dialog and are checked
' by opening and closing a connection before they are handed back.
Imports System.Data.OleDb
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Repository
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.ExtensionsLib

Friend Class frmGetDBConnection
    Inherits Utility.PositionSavableForm

    ''' <summary>
    ''' Holds the saved connection list and receives the chosen connection; Connect sets it before
    ''' ShowDialog, and every handler relies on it.
    ''' </summary>
    Private moInfo As DBConnectionInfo
    ''' <summary>
    ''' Set True only by the OK, double-click/Open and manual paths, after a connection has been
    ''' stored; Connect resets it so a cancelled dialog returns Nothing.
    ''' </summary>
    Private mbOK As Boolean = False
    ''' <summary>
    ''' The node the connection is chosen for; used to preselect its current connection and to
    ''' record the new choice.
    ''' </summary>
    Private moForNode As Node

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Blocks in ShowDialog until the form closes. On Cancel or close, mbOK stays False and the
    ''' function falls through, returning Nothing.
    ''' </summary>
    Public Function Connect(ByVal voInfo As DBConnectionInfo, ByVal voForNode As Engine.Node) As Data.Common.DbConnection
        mbOK = False
        moInfo = voInfo
        moForNode = voForNode
        Me.ShowDialog()

        If mbOK = True Then
            Return moInfo.DatabaseConnection
        End If
    End Function

    Private Sub frmGetDBConnection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            pShowItems()

        Catch ex As Exception
            ' The error is shown rather than rethrown, so the form still opens, possibly with a
            ' partial list.
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pShowItems()
        lvConnection.Items.Clear()

        Dim item As DBConnectionItem
        For Each item In moInfo.ConnectionList
            poAddListItem(item)
        Next
    End Sub

    Private Function poAddListItem(ByVal voItem As DBConnectionItem) As ListViewItem
        ' The first column shows the name and the second the connection string; Tag keeps the
        ' DBConnectionItem so handlers can recover it from a selection.
        Dim newItem As ListViewItem = New ListViewItem(voItem.Name)

        newItem.Tag = voItem
        newItem.SubItems.Add(voItem.ConnectionStr)
        newItem.ImageIndex = 0

        lvConnection.Items.Add(newItem)

        ' A reference comparison against the node's current connection, so only that exact item is
        ' preselected and scrolled into view.
        If voItem Is moInfo.ConnectionList(moForNode) Then
            newItem.Selected = True
            newItem.EnsureVisible()
        End If

        Return newItem
    End Function

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Try
            Dim lsConStr As String
            Dim lsName As String

            lsConStr = psGetConStr()
            ' An empty string means the Data Link dialog was cancelled, and nothing is added.
            If lsConStr <> "" Then

                lsName = InputBox("Please enter the name of the new connection", "Connection Name", "New Connection")

                ' InputBox returns an empty string on Cancel, so this also aborts. The new string
                ' is saved without a test open.
                If lsName <> "" Then
                    Dim loDBItem As DBConnectionItem

                    loDBItem = New DBConnectionItem(lsName, lsConStr)

                    moInfo.ConnectionList.Add(loDBItem)

                    Dim oItem As ListViewItem

                    oItem = poAddListItem(loDBItem)

                    ' Selecting the new item raises SelectedIndexChanged, which enables OK and
                    ' Delete.
                    oItem.Selected = True
                    moInfo.ConnectionList.Save()
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Function poGetPreDefDBCon() As Data.Common.DbConnection
        ' With nothing selected the function returns Nothing, and pSelectConnection stores that as
        ' the database connection.
        If lvConnection.SelectedItems.Count <> 0 Then
            Dim loDBItem As DBConnectionItem

            loDBItem = CType(lvConnection.SelectedItems.Item(0).Tag, DBConnectionItem)

            Dim loCon As Data.Common.DbConnection
            ' The test open comes before the node mapping is saved, so a failing connection leaves
            ' the node's stored choice unchanged.
            loCon = poGetConnectionObject(loDBItem.ConnectionStr)

            moInfo.ConnectionList.ConnectionForNode(moForNode) = loDBItem
            moInfo.ConnectionList.Save()
            poGetPreDefDBCon = loCon

        End If

    End Function

    Private Function poGetConnectionObject(ByVal vsConStr As String) As Data.Common.DbConnection
        Try
            ' The connection is opened and closed only as a test, so it is returned closed.
            poGetConnectionObject = DBConnectionInfo.GetConnection(vsConStr)
            poGetConnectionObject.Open()
            poGetConnectionObject.Close()
        Catch ex As OleDbException
            Dim msg As String
            msg = ex.Message & vbCrLf & vbCrLf & "Note: If you are trying to connect to a Database that requires a user name and password, please ensure that the 'Allow saving password' box is checked to ensure that your login name and password are passed back to this application." & vbCrLf & "If you don't check this box, the database connection may fail even if the 'Test Connection' succeeded."
            Throw New ApplicationException(msg)
        End Try
    End Function

    ''' <summary>
    ''' With no argument the Data Link dialog starts blank; otherwise it is prefilled from the given
    ''' string. Returns an empty string when the user cancels a new prompt.
    ''' </summary>
    Private Function psGetConStr(Optional ByVal vsEditConStr As String = "") As String
        Dim mlink As MSDASC.DataLinks
        Dim lConnect As ADODB.Connection

        mlink = New MSDASC.DataLinks

        ' Parents the COM dialog to this form's window.
        mlink.hWnd = Me.Handle.ToInt32

        If vsEditConStr = "" Then
            ' PromptNew returns Nothing when cancelled, which becomes an empty string below.
            lConnect = mlink.PromptNew
        Else
            lConnect = New ADODB.ConnectionClass
            lConnect.ConnectionString = vsEditConStr
            Try
                ' If editing fails, the error is shown and the unchanged string is still returned,
                ' which mnuDBEdit_Click treats as no change.
                mlink.PromptEdit(lConnect)
            Catch ex As Exception
                ShowError(ex, "Prompt Edit")
            End Try
        End If

        If lConnect IsNot Nothing Then
            psGetConStr = lConnect.ConnectionString
        Else
            psGetConStr = ""
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            ' If pSelectConnection throws, mbOK stays False and the form stays open.
            pSelectConnection()
            mbOK = True

            Me.Close()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pSelectConnection()
        Dim loCursor As System.Windows.Forms.Cursor

        loCursor = Me.Cursor

        ' The wait cursor covers the connection test; Finally restores the previous cursor even
        ' when the test fails.
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim loCon As System.Data.Common.DbConnection

            loCon = poGetPreDefDBCon

            moInfo.DatabaseConnection = loCon

            ' Exit Sub inside Try still runs the Finally block.
            Exit Sub


        Catch ex As Exception
            ' Failures are passed to LogAndThrow; the calling click handlers catch and show them.
            LogAndThrow(ex)
        Finally
            Me.Cursor = loCursor

        End Try
    End Sub

    Private Sub lvConnection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvConnection.SelectedIndexChanged
        Try
            ' OK is enabled only for exactly one selected item that has a Tag;
            ' cmdOK_EnabledChanged copies this state to Delete.
            cmdOK.Enabled = lvConnection.SelectedItems.Count = 1 AndAlso Not lvConnection.SelectedItems(0).Tag Is Nothing

            Select Case True
                ' No selection or several selected items get the general menu; a single tagged
                ' item gets the connection menu.
                Case lvConnection.SelectedItems.Count = 0 Or lvConnection.SelectedItems.Count > 1
                    lvConnection.ContextMenu = cmnRightClick

                Case Not lvConnection.SelectedItems(0).Tag Is Nothing
                    lvConnection.ContextMenu = cmnConRightClick
                Case Else
                    lvConnection.ContextMenu = Nothing

            End Select

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Double-click and the Open menu item share the OK path.
    ''' </summary>
    Private Sub lvConnection_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvConnection.DoubleClick, mnuDBOpen.Click
        Try

            pSelectConnection()
            mbOK = True
            Me.Close()

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Leaves mbOK False, so Connect returns Nothing.
        Me.Close()
    End Sub

    Private Sub lvConnection_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvConnection.AfterLabelEdit
        Try
            Dim item As ListViewItem
            Dim itemObject As DBConnectionItem

            item = lvConnection.Items(e.Item)
            itemObject = CType(item.Tag, DBConnectionItem)

            ' e.Label is Nothing when the edit is cancelled, and then the name is left as it was.
            If e.Label IsNot Nothing Then
                itemObject.Name = e.Label
                moInfo.ConnectionList.Save()
            End If

        Catch ex As Exception
            ShowError(ex, "")
            ' Cancelling the edit puts back the old label when renaming or saving fails.
            e.CancelEdit = True

        End Try
    End Sub

    Private Sub cmdOK_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.EnabledChanged
        ' Delete follows OK, so both need exactly one selected item.
        cmdDelete.Enabled = cmdOK.Enabled
    End Sub

    Private Sub cmdManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdManual.Click
        Try
            Dim lsConStr As String

            lsConStr = psGetConStr()
            If lsConStr <> "" Then

                Dim loDBCon As System.Data.Common.DbConnection

                ' A manual connection is tested and returned, but it is neither added to the saved
                ' list nor linked to the node.
                loDBCon = poGetConnectionObject(lsConStr)

                moInfo.DatabaseConnection = loDBCon
                mbOK = True
                Me.Close()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            pShowHelpWizard()
        Catch ex As Exception
            ShowError(ex, "")

        End Try
    End Sub

    Private Sub pShowHelpWizard()
        Dim sFileToOpen As String
        Dim oStartInfo As ProcessStartInfo

        ' The help file is looked for in the folder of this assembly.
        sFileToOpen = System.IO.Path.GetDirectoryName(Me.GetType.Assembly.Location) & "\DBConnect.chm"

        oStartInfo = New ProcessStartInfo(sFileToOpen)
        oStartInfo.WorkingDirectory = "\"
        Process.Start(oStartInfo)

    End Sub

    Private Function poGetCurrentItem() As DBConnectionItem

        ' Returns Nothing unless exactly one item is selected.
        If lvConnection.SelectedItems.Count = 1 Then
            Dim item As ListViewItem

            item = lvConnection.SelectedItems(0)

            Return CType(item.Tag, DBConnectionItem)

        End If
    End Function

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click, mnuDBDelete.Click
        Try
            Dim item As ListViewItem
            Dim ItemObject As DBConnectionItem
            Dim lsMsg As String

            ' Takes the first selected item; the Delete button is only enabled while one is
            ' selected.
            item = lvConnection.SelectedItems(0)
            ItemObject = CType(item.Tag, DBConnectionItem)

            lsMsg = "Are you sure you wish to delete '" & ItemObject.Name & " ?"

            If MsgBox(lsMsg, MsgBoxStyle.OkCancel, "Delete Connection") = MsgBoxResult.Ok Then

                ' The item is removed from the saved list and saved first; the list view row goes
                ' only after Save succeeds.
                moInfo.ConnectionList.Remove(ItemObject)
                moInfo.ConnectionList.Save()

                lvConnection.Items.Remove(item)
            End If

        Catch ex As Exception
            ShowError(ex, "")

        End Try
    End Sub

    Private Sub mnuDBEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBEdit.Click
        Try
            Dim loDBItem As DBConnectionItem

            loDBItem = poGetCurrentItem()
            If loDBItem Is Nothing = False Then
                Dim lsConStr As String
                lsConStr = psGetConStr(loDBItem.ConnectionStr)

                ' Saves only when the dialog returned a non-empty, changed string; SubItems(1) is
                ' the connection string column.
                If lsConStr <> "" AndAlso lsConStr <> loDBItem.ConnectionStr Then
                    loDBItem.ConnectionStr = lsConStr
                    moInfo.ConnectionList.Save()
                    lvConnection.SelectedItems(0).SubItems(1).Text = lsConStr
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ViewType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSmallIcons.Click, _
            mnuLargeIcons.Click, mnuList.Click, mnuDetails.Click
        Try
            Select Case True
                ' The sender's identity picks the view, so one handler serves all four menu items.
                Case sender Is mnuLargeIcons
                    lvConnection.View = View.LargeIcon
                Case sender Is mnuSmallIcons
                    lvConnection.View = View.SmallIcon
                Case sender Is mnuDetails
                    lvConnection.View = View.Details
                Case sender Is mnuList
                    lvConnection.View = View.List
            End Select
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub mnuDBCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBCopy.Click
        Try
            Dim loDBItem As DBConnectionItem

            loDBItem = poGetCurrentItem()
            If loDBItem Is Nothing = False Then
                Dim itemCopy As DBConnectionItem

                ' The copy keeps the connection string and prefixes the name, e.g. "Sales" becomes
                ' "Copy of Sales".
                itemCopy = New DBConnectionItem("Copy of " & loDBItem.Name, loDBItem.ConnectionStr)
                moInfo.ConnectionList.Add(itemCopy)

                Dim item As Windows.Forms.ListViewItem

                item = poAddListItem(itemCopy)
                item.Selected = True
                moInfo.ConnectionList.Save()
                ' Opens the label for renaming at once; a new name is saved through
                ' lvConnection_AfterLabelEdit.
                item.BeginEdit()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' A second Load handler, run along with frmGetDBConnection_Load; it points the HelpProvider at
    ''' the path DalnoRexHelpFile returns.
    ''' </summary>
    Private Sub frmEditWhereClause_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub


End Class
