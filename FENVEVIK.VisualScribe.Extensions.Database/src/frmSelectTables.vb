' Shows a modal dialog that lists the tables and views of each connected database list in a tree,
' lets the user check the ones to import, and returns them as one merged DataSet. GetTables stores
' the lists and preselected names, builds the tree through pShowTables, then blocks in ShowDialog.
' On OK, one TableItemLoop walks the tree, gathers checked names per database, and imports each
' batch when the loop reaches a new database or finishes. A second TableItemLoop rewrites node
' captions whenever the rule for showing database names changes, and mbAnswerAfterCheck keeps
' check handling from reacting while code sets check boxes itself.
Imports FENVEVIK.VisualScribe.Utility

Friend Class frmSelectTables
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

#Region " Member Variables "

    ''' <summary>
    ''' Tag object on each table or view node; its Name is the key matched against the preselected
    ''' items and collected on OK.
    ''' </summary>
    Public Class TableAddItem
        Public IsTable As Boolean = True
        Public Name As DBTable.DataTableName
        Public ShowDBName As Boolean = True

        ''' <summary>
        ''' With ShowDBName off, an owner "dbo" and table "Orders" give "dbo.Orders", and an empty
        ''' owner gives just "Orders"; with it on, the full Name.ToString is used.
        ''' </summary>
        Public Function DBDisplayName() As String
            If ShowDBName Then
                Return Name.ToString
            Else
                Return IIf(Name.Owner = "", "", Name.Owner & ".") & Name.TableName
            End If
        End Function

        Public Overrides Function ToString() As String
            Return DBDisplayName()
        End Function

    End Class


    Private moTableItems As ImportTableList

    ''' <summary>
    ''' Each ImportTableList here becomes one "Tables" or "Views" node under its database node in
    ''' pShowTables.
    ''' </summary>
    Private mcolAllLists As Microsoft.VisualBasic.Collection

    Private moImageRef As ImageReference

    ''' <summary>
    ''' Stays Nothing unless OK completes, so a cancelled or failed dialog returns Nothing from
    ''' GetTables.
    ''' </summary>
    Private moDataSet As DataSet = Nothing

    ''' <summary>
    ''' Names passed in as already selected; pShowTables checks matching nodes of lists that are
    ''' already populated.
    ''' </summary>
    Private mcolSelItems As LookupDictionary

    Private WithEvents moUpdateListLooper As TableItemLoop
    Private WithEvents moGetTablesLooper As TableItemLoop

    ''' <summary>
    ''' Checked names gathered for the database the OK loop is currently walking; emptied after each
    ''' import batch.
    ''' </summary>
    Private maryGetTables As ArrayList

    ''' <summary>
    ''' Database that the names in maryGetTables belong to; it is updated only after a batch is
    ''' imported.
    ''' </summary>
    Private moCurrentDB As DBConnectionInfo

    ''' <summary>
    ''' While False, trvTables_AfterCheck ignores check changes, so code that sets many check boxes
    ''' does not trigger cascading or caption updates.
    ''' </summary>
    Private mbAnswerAfterCheck As Boolean = False


    Private mbActivated As Boolean = False

#End Region


    ''' <summary>
    ''' Must be called before the form is shown, because the loopers, lists and image list it sets
    ''' up are used by every other handler.
    ''' </summary>
    Public Function GetTables(ByVal voNames As ImportTableList, _
                              ByVal vcolAllLists As Microsoft.VisualBasic.Collection, _
                              ByVal voImageRef As ImageReference, _
                              ByVal varySelectedItems As TableAddItem()) As DataSet

        moUpdateListLooper = New TableItemLoop(Me.trvTables)
        moGetTablesLooper = New TableItemLoop(Me.trvTables)

        moTableItems = voNames
        mcolAllLists = vcolAllLists

        moImageRef = voImageRef
        trvTables.ImageList = moImageRef.ImageList

        mcolSelItems = New LookupDictionary
        ' A name passed in twice makes Add throw; the empty Catch drops the duplicate and keeps
        ' the first.
        For Each oItem As TableAddItem In varySelectedItems
            Try
                mcolSelItems.Add(oItem.Name, oItem.Name)
            Catch
            End Try
        Next

        pInitList()

        ' Blocks until the user closes the form; moDataSet is filled by cmdOK_Click in the
        ' meantime.
        ShowDialog()

        Return moDataSet

    End Function

    Private Sub pInitList()

        pShowTables()
        ' This raises CheckedChanged, but that handler refreshes captions only while the check box
        ' is visible.
        chkIncDBName.Checked = False

        pUpdateList()
        pDisplayDBNameCheckBox()

        ' Clears any result left from an earlier run so that closing without OK returns Nothing.
        moDataSet = Nothing

    End Sub

    Private Sub frmSelectTables_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If mbActivated = False Then
            mbActivated = True
            Try

            Catch ex As Exception
                ShowError(ex, "")
            Finally

            End Try
        End If

    End Sub

    Private Sub pDisplayDBNameCheckBox()

        chkIncDBName.Visible = Not IsMultipleDBsChecked()

    End Sub

    ''' <summary>
    ''' Names are forced on when checked tables span more than one database, since table names alone
    ''' may then collide; otherwise the check box decides.
    ''' </summary>
    Private Function IsDBNameShown() As Boolean

        If (IsMultipleDBsChecked() OrElse chkIncDBName.Checked) = False Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Counts databases, not tables: each top-level node adds at most one to the count, so two
    ''' tables in one database return False and one table in each of two databases returns True.
    ''' </summary>
    Private Function IsMultipleDBsChecked() As Boolean

        ' Loop through the top level nodes, only cares about the current collection item
        Dim vlIsLevelChecked As Boolean
        Dim vlLevelCheckCount As Integer = 0

        For Each oDBNode As TreeNode In trvTables.Nodes

            vlIsLevelChecked = False

            For Each olstNode As TreeNode In oDBNode.Nodes

                ' Search the next level down.  We want to bail after finding any element checked
                For Each oElemNode As TreeNode In olstNode.Nodes
                    If TypeOf oElemNode.Tag Is TableAddItem AndAlso _
                            oElemNode.Checked Then

                        vlLevelCheckCount += 1
                        vlIsLevelChecked = True

                        ' Returns as soon as a second database with a checked table is found.
                        If vlLevelCheckCount > 1 Then Return True
                        ' No need to proceed down the tree, we already know it is "Checked".
                        Exit For

                    End If
                Next

                If vlIsLevelChecked Then
                    ' Checked, no need to check the children.
                    Exit For
                End If

            Next

        Next

        Return vlLevelCheckCount > 1

    End Function

    Private Sub pShowTables()

        Try

            ' Turned off while nodes are built and preselected, and turned back on in Finally even
            ' if building fails.
            mbAnswerAfterCheck = False
            trvTables.BeginUpdate()
            trvTables.Nodes.Clear()

            Dim vlDBIndex As Integer = moImageRef.ImageIndex("OLEDB_DB")
            Dim vlTableIndex As Integer = moImageRef.ImageIndex("OLEDB_TABLE")
            Dim vlViewIndex As Integer = moImageRef.ImageIndex("OLEDB_VIEW")

            ' Keyed by ConnectionInfo so that the tables list and views list of the same
            ' connection share one database node.
            Dim vcolDBNodes As New Hashtable

            ' Find all existing lists, and mark those items as selected if the item is listed.
            For Each oList As ImportTableList In mcolAllLists

                ' Lists with no connection or a closed one get no node at all.
                If oList.ConnectionInfo IsNot Nothing AndAlso oList.ConnectionInfo.IsConnected Then

                    Dim oDBNode As TreeNode
                    If vcolDBNodes.ContainsKey(oList.ConnectionInfo) Then
                        oDBNode = vcolDBNodes(oList.ConnectionInfo)
                    Else
                        oDBNode = New TreeNode(oList.ConnectionInfo.DBDisplayName)
                        oDBNode.ImageIndex = vlDBIndex
                        oDBNode.SelectedImageIndex = oDBNode.ImageIndex

                        oDBNode.Tag = oList.ConnectionInfo
                        trvTables.Nodes.Add(oDBNode)
                        vcolDBNodes.Add(oList.ConnectionInfo, oDBNode)
                    End If

                    Dim oNode As New TreeNode
                    If oList.IsTables Then
                        oNode.Text = "Tables"
                        oNode.ImageIndex = vlTableIndex
                    Else
                        oNode.Text = "Views"
                        oNode.ImageIndex = vlViewIndex
                    End If
                    oDBNode.Nodes.Add(oNode)
                    oNode.SelectedImageIndex = oNode.ImageIndex

                    Dim oTag As New TableItemLoop.TablesTagItem
                    oTag.List = oList
                    oNode.Tag = oTag

                    ' Populated lists are loaded now and their preselected items checked;
                    ' unpopulated ones get a placeholder child and load on first expand.
                    If oList.IsPopulated Then
                        ' Show just the name of the table.
                        oList.LoadListIntoTreeView(oNode, moImageRef)

                        Dim oSelNode As TreeNode
                        oSelNode = oNode.LastNode
                        ' Walks the children from last to first, expanding the list node and
                        ' scrolling each preselected item into view.
                        While oSelNode IsNot Nothing
                            If TypeOf oSelNode.Tag Is TableAddItem Then
                                Dim AddItem As TableAddItem
                                AddItem = oSelNode.Tag
                                If mcolSelItems.Contains(AddItem.Name) Then
                                    oSelNode.Checked = True
                                    oNode.Expand()
                                    oNode.Parent.EnsureVisible()
                                    oSelNode.EnsureVisible()
                                End If
                            End If
                            oSelNode = oSelNode.PrevNode
                        End While

                    Else
                        ' Add a + node
                        Dim oExpander As New NodeExpander(oNode)
                        ' Registers lazy loading: Expander_PopulateChildren fills the list the
                        ' first time the node is expanded, either by the user or by
                        ' trvTables_AfterCheck.
                        oExpander.InitNode(True)
                        AddHandler oExpander.PopulateChildren, AddressOf Expander_PopulateChildren
                        oTag.Expander = oExpander
                    End If

                End If
            Next

        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            trvTables.EndUpdate()
            mbAnswerAfterCheck = True
        End Try

    End Sub

    ''' <summary>
    ''' Loads the list with the current database-name rule so that new nodes get captions consistent
    ''' with those already shown.
    ''' </summary>
    Private Sub Expander_PopulateChildren(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim oExpander As NodeExpander = sender
            Dim oList As ImportTableList = CType(oExpander.BaseNode.Tag, TableItemLoop.TablesTagItem).List

            oList.LoadListIntoTreeView(IsDBNameShown(), oExpander.BaseNode, moImageRef)

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub pUpdateList()

        trvTables.BeginUpdate()
        Try

            ' StringData serves as a flag here: empty means database names are shown, and the
            ' TableItemFound handler reads it back for each item.
            moUpdateListLooper.StringData = IIf(IsDBNameShown(), "", "(DB Info not shown)")

            moUpdateListLooper.DoLoop()

        Finally
            trvTables.EndUpdate()
        End Try

    End Sub

    Private Sub moUpdateListLooper_TableItemFound(ByVal sender As Object, ByVal e As TableItemLoop.TableItemLoopEventArgs) _
            Handles moUpdateListLooper.TableItemFound

        Dim AddItem As TableAddItem
        AddItem = e.Item
        ' Each item's display mode and node caption follow the flag set in pUpdateList, so all
        ' captions switch together.
        AddItem.ShowDBName = (moUpdateListLooper.StringData = "")
        e.Node.Text = AddItem.ToString
        AddItem = Nothing

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim vlCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        Try
            moDataSet = New DataSet
            maryGetTables = New ArrayList
            ' The loop raises TableItemFound for each item and CurrentDBChanged or Finished
            ' between databases; those handlers fill moDataSet before Close runs.
            moGetTablesLooper.DoLoop()
            Me.Close()

        Catch ex As Exception
            ' On failure the partial result is discarded and the dialog stays open so the user can
            ' retry or cancel.
            moDataSet = Nothing
            ShowError(ex, "")
        Finally
            Me.Cursor = vlCursor
        End Try

    End Sub

    ''' <summary>
    ''' Imports the batch gathered for the previous database before moving to the next one; Finished
    ''' runs the same code so the last database's batch is not lost. On the first call the batch is
    ''' empty, so the still-unset moCurrentDB is not used.
    ''' </summary>
    Private Sub moGetTablesLooper_CurrentDBChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles moGetTablesLooper.Finished, moGetTablesLooper.CurrentDBChanged

        ' A new DB has been reached.
        If maryGetTables.Count > 0 Then
            Dim oTables As DataSet = moCurrentDB.ImportTables(CType(maryGetTables.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName()))
            moDataSet.Merge(oTables, True, MissingSchemaAction.Add)

            ' With a single database and names hidden, the database name is cleared from every
            ' table in the merged result.
            If Not IsDBNameShown() Then
                ' Clear the Owner / DBOwner
                For Each oDataTable As DataTable In moDataSet.Tables
                    Dim DataTableHelper As New DBTable.DataTableHelper(oDataTable)
                    DataTableHelper.DBName = ""
                Next
            End If

        End If
        moCurrentDB = moGetTablesLooper.CurrentDB
        maryGetTables = New ArrayList

    End Sub

    ''' <summary>
    ''' Only checked nodes are collected; they are imported when the database changes or the loop
    ''' finishes.
    ''' </summary>
    Private Sub moGetTablesLooper_TableItemFound(ByVal sender As Object, ByVal e As TableItemLoop.TableItemLoopEventArgs) _
            Handles moGetTablesLooper.TableItemFound

        If e.Node.Checked Then

            ' Last Search DBConnection, just check to see if we are getting a new connection or what.
            maryGetTables.Add(e.Item.Name)

        End If

    End Sub

    ''' <summary>
    ''' Sets Checked only on the top-level database nodes, which trvTables_BeforeCheck cancels.
    ''' </summary>
    Private Sub cmdSelAll_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            For Each oNode As TreeNode In trvTables.Nodes
                oNode.Checked = True
            Next

        Catch ex As Exception
            ShowError(ex, "")
        Finally

        End Try

    End Sub

    Private Sub cmdInv_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            For Each oNode As TreeNode In trvTables.Nodes
                oNode.Checked = Not oNode.Checked
            Next

        Catch ex As Exception
            ShowError(ex, "")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Affects direct children only; each change raises AfterCheck, which callers suppress by
    ''' clearing mbAnswerAfterCheck first.
    ''' </summary>
    Private Sub pCheckAll(ByVal voNodes As System.Windows.Forms.TreeNodeCollection, ByVal vbCheck As Boolean)

        For Each oNode As TreeNode In voNodes
            oNode.Checked = vbCheck
        Next

    End Sub

    Private Sub frmEditWhereClause_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

    Private Sub chkIncDBName_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles chkIncDBName.CheckedChanged

        Try

            ' When hidden, names are already forced on by multiple checked databases, so the check
            ' box has no effect.
            If chkIncDBName.Visible Then pUpdateList()

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub trvTables_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) _
            Handles trvTables.AfterCheck

        Try

            If mbAnswerAfterCheck AndAlso e.Node IsNot Nothing Then

                Select Case e.Node.Level
                    ' Level 1 is a "Tables" or "Views" list node; checking it expands and
                    ' populates it if needed, then checks or unchecks every item in it.
                    Case 1
                        ' Handle DB Check, Automatically check all of the lower levels.

                        mbAnswerAfterCheck = False
                        Try
                            ' Parent Node, Expand
                            Dim oTag As TableItemLoop.TablesTagItem = CType(e.Node.Tag, TableItemLoop.TablesTagItem)

                            If e.Node.Checked Then
                                ' Expanding first makes the item nodes exist before pCheckAll
                                ' runs; otherwise only the placeholder would be checked.
                                If Not oTag.List.IsPopulated Then
                                    oTag.Expander.ExpandNode()
                                    If oTag.Expander.BaseNode.Nodes.Count > 0 Then _
                                        oTag.Expander.BaseNode.Nodes(0).EnsureVisible()
                                End If

                                ' Check all sub-nodes
                                pCheckAll(e.Node.Nodes, True)

                            Else

                                ' Un-Check all sub-nodes
                                pCheckAll(e.Node.Nodes, False)

                            End If

                        Finally
                            mbAnswerAfterCheck = True
                        End Try
                End Select

                ' A check can move the count of checked databases past one or back down to one; in
                ' either case the check box changes visibility and the captions are rewritten to
                ' match.
                Dim vlDBNamesVisible As Boolean = chkIncDBName.Visible
                pDisplayDBNameCheckBox()

                If vlDBNamesVisible <> chkIncDBName.Visible Then
                    pUpdateList()
                End If

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub trvTables_BeforeCheck(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles trvTables.BeforeCheck

        Try
            If e.Node IsNot Nothing Then
                ' Database nodes at level 0 can never be checked; selection works at the list and
                ' item levels.
                If e.Node.Level = 0 Then e.Cancel = True
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

End Class
