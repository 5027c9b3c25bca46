' Runs a modal dialog where the user picks tables, edits the joins between them and fills a
' criteria grid, producing a query whose SQL is shown live and whose first rows can be previewed.
' A caller first supplies the definition, element, query info and query creator through SetParams,
' then calls QueryBuilder, which sets up the controls, shows the form, and saves or restores the
' query info depending on whether OK was pressed. Changes to tables, joins, grid rows and options
' all go through pShowSQL, which only flags a rebuild; a timer later runs the query creator, and
' its completion event fills the SQL box and re-enables data refresh. Preview runs the displayed
' SQL against the query's connection and returns at most 500 rows. Option Compare Text makes the
' string comparisons in this form case-insensitive, including the reference-key test and the
' statement-type check before preview.
Option Compare Text

Imports ADODB

Imports System.Data.Common

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' Holds both the working table selection and the criteria grid for one query, and owns the
''' timer-driven cycle that regenerates its SQL.
''' </summary>
Friend Class frmQueryBuilder

    ' Main form for constructing Select and Update queries

#Region "Data Area"

    ' Structures over which we will be iterating.  We will keep track of current
    ' settings and structures against which we will check for changes on OK, in
    ' order to build our recordset

    Private WithEvents moWhereTable As Data.DataTable

    ''' <summary>
    ''' Held WithEvents only while the add-tables dialog is open, so its AddClick reaches this form;
    ''' cmdAdd_Click closes the dialog and clears the field afterwards.
    ''' </summary>
    Private WithEvents mfrmAddTables As frmTablesAdd

    ''' <summary>
    ''' Built from every table the query's source offers, as opposed to moCurTablesSelection, which
    ''' holds only the tables placed in the query.
    ''' </summary>
    Private moSelTables As TableList.TablesSelectionWithFKs

    ''' <summary>
    ''' The query's own selection, held WithEvents so that each StructureChanged event rebuilds the
    ''' grid's table list and the SQL.
    ''' </summary>
    Private WithEvents moCurTablesSelection As TableList.TablesSelectionWithFKs
    ''' <summary>
    ''' Supplied by SetParams; QueryBuilder saves it when the dialog ends with OK and restores it
    ''' otherwise, so edits made here are discarded on cancel.
    ''' </summary>
    Private moQueryInfo As QueryBuilderInfo
    ''' <summary>
    ''' Set only by cmdOK_Click once the grid data has been pushed successfully; QueryBuilder reads
    ''' it after ShowDialog returns.
    ''' </summary>
    Private mbOKPressed As Boolean
    '-----------------------------------------------------------------------------'
    Private moElement As Element
    ''' <summary>
    ''' Its Description becomes the form caption, and its design-time settings decide which grid
    ''' columns and options are offered.
    ''' </summary>
    Private moVarDef As VarDefinition
    ''' <summary>
    ''' Re-entry guard for pShowSQL: while one call is in progress, any further call returns at
    ''' once.
    ''' </summary>
    Private mbUpdatingSQL As Boolean = False
    ''' <summary>
    ''' False when the query has no text node reference, or when looking it up threw; pShowSQL then
    ''' clears the SQL box and does nothing else.
    ''' </summary>
    Private mbSQLTextAvail As Boolean

#End Region

#Region "Public Interface"

    ''' <summary>
    ''' Must be called before QueryBuilder, because pInitVars reads moQueryInfo, moVarDef and
    ''' moElement at once. Assigning the creator to the WithEvents field is what lets its
    ''' ExecutionFinished event reach this form.
    ''' </summary>
    Public Sub SetParams(ByVal voVardef As VarDefinition, ByVal voElement As Element, ByVal voQueryInfo As QueryBuilderInfo, ByVal voCreator As QueryCreator)
        moElement = voElement
        moVarDef = voVardef
        moQueryInfo = voQueryInfo
        moCreator = voCreator
    End Sub

#End Region

    ''' <summary>
    ''' Runs first in QueryBuilder. Order matters here: the selection and design settings are loaded
    ''' before the table layout and grid are pointed at them.
    ''' </summary>
    Private Sub pInitVars()
        ' Initialize internal variables
        moSelTables = New TableList.TablesSelectionWithFKs(moQueryInfo.TablesSource.Tables())
        ' Assigning the WithEvents field wires StructureChanged to this form from this point on.
        moCurTablesSelection = moQueryInfo.TablesSelection

        moQueryDesign = CType(moVarDef.DesignTimeSettings, QueryBuilderDesignTimeSettings)

        pnlData.Dock = DockStyle.Fill
        pnlSQL.Dock = DockStyle.Fill

        ' The layout control is given the selection's data, then its saved table positions, and
        ' QueryBuilder writes those positions back on OK.
        ucEditTables.Init(moQueryInfo.TablesSelection)
        ucEditTables.RestorePosition(moQueryInfo.TablesPosition)

        dgWhere.FromTables = moQueryInfo.WhereData.SelFields

        ' The database picker appears only when the connection node's reference key is "_SBT"
        ' (case-insensitive, because of Option Compare Text). Only that case fills the list, and
        ' filling it can change the connection through cmbDB_SelectedValueChanged.
        If moQueryInfo.DBConnectionNodeRef().VarDefinitionReference.ReferenceKey = "_SBT" Then
            pPopulateDBList()
            pnlDBSelection.Visible = True
        Else
            pnlDBSelection.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Lists every node in scope whose data type resolves to a parser that can supply a database
    ''' connection, keeping only connections that are currently connected. The entry whose
    ''' "OLEDBConnection" value is the same object as the query's current connection is preselected.
    ''' Failing that, a single entry is chosen automatically; with two or more unmatched entries
    ''' nothing is selected.
    ''' </summary>
    Private Sub pPopulateDBList()
        ' Populate the DB List
        Dim loNodes As Collection = moElement.GetAllNodesInScope(Nothing)
        Dim loDBConnectionList As New DBConnection
        Dim loConn As DBConnectionInfo = moQueryInfo.DBConnection

        cmbDB.Items.Clear()

        Dim loSelectedItem As GenericListItem = Nothing

        For Each loNode As Node In loNodes
            ' Nodes with an empty data type have no parser definition to look up, so they are
            ' skipped.
            If loNode.DataType <> "" Then
                Dim loDefinition As ParserBaseClass = Nothing
                loDefinition = CType(moElement.Document.Finder(FindObjectType.fotParser, loNode.DataType), ParserBaseClass)

                If Not loDefinition Is Nothing Then
                    ' Can we cast it to a DBConnection?
                    If loDBConnectionList.CanCastDataFrom(loDefinition) Then
                        ' Yes - they have a connection 
                        Dim loDB As DBConnectionInfo = CType(loNode.ValueObject(loDBConnectionList.NativeType), DBConnectionInfo)

                        If loDB.IsConnected() Then
                            Dim loItem As New GenericListItem(loDB.DBDisplayName(), loNode)
                            cmbDB.Items.Add(loItem)

                            ' Is this the selected entry?
                            If Not loConn Is Nothing Then
                                ' This is an object identity test rather than a value comparison,
                                ' so a different connection object with equal settings does not
                                ' count as selected.
                                If loNode.ValueObject("OLEDBConnection") Is loConn Then
                                    ' Yes.
                                    loSelectedItem = loItem
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next

        ' Example: when one connected database is found and none matches the current connection,
        ' that one is selected; when two are found, the selection stays empty.
        If loSelectedItem Is Nothing Then
            If cmbDB.Items.Count = 1 Then
                loSelectedItem = CType(cmbDB.Items(0), GenericListItem)
            End If
        End If

        ' Setting the selection raises SelectedValueChanged, which hands the chosen node, or
        ' Nothing, to the query info as its connection.
        cmbDB.SelectedItem = loSelectedItem
    End Sub

    ''' <summary>
    ''' Returns True when the user confirmed with OK and the query info was saved, and False when
    ''' the dialog was cancelled and the query info restored. SetParams must have been called first.
    ''' </summary>
    Public Function QueryBuilder() As Boolean
        ' Main entry point for the SelectQuery dialog
        pInitVars()
        Me.Text = moVarDef.Description
        mbOKPressed = False

        Try
            mbSQLTextAvail = False

            ' If the lookup throws, the empty catch leaves the flag False, and the SQL preview
            ' then stays blank for the whole session.
            mbSQLTextAvail = Not moQueryInfo.QueryTextNodeRef.FindNodeRef Is Nothing

        Catch ex As Exception
        End Try


        Try
            'Populate Our Checkboxes
            dgWhere.OrAllowed = True
            ' Remove-all starts out enabled only when the selection already holds tables;
            ' StructureChanged keeps it in step afterwards.
            cmdRemoveAllTables.Enabled = moCurTablesSelection.Tables.Count > 0   ' RETQP-38

            ' The distinct option stays hidden unless the design settings allow it, and the
            ' query's stored flag is then left as it is.
            If moQueryDesign.AllowSelectDistinct Then
                pnlSelDistinct.Visible = True
                chkSelDistinct.Checked = moQueryInfo.SelectDistinct
            End If

            dgWhere.SortVisible = moQueryDesign.AllowSort
            dgWhere.AliasVisible = moQueryDesign.AllowFieldAlias
            dgWhere.ShowVisible = moQueryDesign.AllowShow

            ' The grid must be built before the group-by checkbox is set, because that checkbox's
            ' handler calls pShowSQL, which does nothing while moWhereTable is Nothing.
            pPopulateGrid()

            If moQueryDesign.AllowGroupBy Then
                chkGroupBy.Checked = moQueryInfo.WhereData.HasGroupBy
                dgWhere.GroupByVisible = chkGroupBy.Checked
            Else
                ' When group-by is not allowed it is forced off and hidden, whatever the query
                ' info says.
                chkGroupBy.Checked = False
                chkGroupBy.Visible = False
                dgWhere.GroupByVisible = False
            End If

            ' Requests the first SQL text; the timer produces it once the dialog is showing.
            pShowSQL()

            ' Blocks until the form is closed by OK, Cancel or the window itself; only cmdOK_Click
            ' sets mbOKPressed.
            Me.ShowDialog()

            If mbOKPressed Then
                ucEditTables.SavePositionData(moQueryInfo.TablesPosition)
                moQueryInfo.Save()
                QueryBuilder = True
            Else
                moQueryInfo.Restore()
                QueryBuilder = False
            End If
        Catch ex As Exception
            ' Close the form first - the order here is important, in case the error
            ' occurred while a dialog was showing
            Me.Close()
            ' Errors are logged and passed on to the caller, and neither save nor restore runs on
            ' this path.
            LogAndThrow(ex)
        End Try
    End Function


    ''' <summary>
    ''' Every SQL rebuild and the OK button call this first, so that edits still pending in the grid
    ''' are included.
    ''' </summary>
    Private Sub pUpdateData()
        ' Brings the grid's fields, criteria and sort into the query's where data.
        dgWhere.UpdateSourceTable()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the query's where data and replaces moWhereTable. Because the field
    ''' is WithEvents, its change handlers move over to the new table. Group-by columns are built
    ''' only when they are both allowed and enabled.
    ''' </summary>
    Private Sub pPopulateGrid()
        moWhereTable = dgWhere.GetWhereTable(moQueryInfo.WhereData, (moQueryDesign.AllowGroupBy AndAlso moQueryInfo.WhereData.HasGroupBy), True)
    End Sub

#Region "Table Buttons"

    ''' <summary>
    ''' Handles both the button and the menu item. Every table in the source is wrapped and passed
    ''' to the add dialog together with the current selection; tables the user picks come back
    ''' through the AddClick event while the dialog is open.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click, mnuAddTables.Click
        Try
            Dim loExcludeList As New ArrayList
            For Each loTable As DataTable In moSelTables.DataSet.Tables
                loExcludeList.Add(New DBTable.DataTableHelper(loTable))
            Next

            mfrmAddTables = New frmTablesAdd
            ' 138138: 23.08.2006 - Add ALL Tables.
            mfrmAddTables.ShowForm(Me, CType(loExcludeList.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName()), New DBTable.DataTableName() {}, moCurTablesSelection.Tables, True, "", False)

        Catch ex As Exception
            ShowError(ex, "")
        Finally
            ' Runs on both success and failure, so the dialog is closed and its events stop
            ' reaching this form.
            If Not mfrmAddTables Is Nothing Then
                mfrmAddTables.Close()
                mfrmAddTables = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds each chosen table to the working selection. A table already present is added again as a
    ''' numbered copy, and the joins that link the table to tables already selected are carried over
    ''' before the table is placed in a free spot on the layout.
    ''' </summary>
    Private Sub mfrmAddTables_AddClick(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Extensions.Database.TablesEventArgs) Handles mfrmAddTables.AddClick
        Try
            ' The suffix is declared outside the loop, so numbering continues across all tables
            ' added in one click, and it also tags the names of the copied joins.
            Dim liSuffix As Integer = 1
            Dim loHelper As New DBTables.DataSetHelper(moCurTablesSelection.DataSet)

            For Each loName As DBTable.DataTableName In e.TableNames
                Dim loNewTable As DataTable = loHelper.ResolveTable(loName)
                Dim loOrigTable As DataTable = loNewTable
                Dim lbDuplicate As Boolean = moCurTablesSelection.Tables.Contains(loNewTable)

                If lbDuplicate Then
                    ' The table is already selected - add it again under a new name
                    Dim lsName As String
                    ' Searches for the first free name. Example: with "Orders" and "Orders_1"
                    ' already present, "Orders_1" is found and skipped, and "Orders_2" is used.
                    Do
                        lsName = loName.TableName & "_" & CStr(liSuffix)
                        loNewTable = moCurTablesSelection.DataSet.Tables(lsName)
                        If loNewTable Is Nothing Then
                            Exit Do
                        End If
                        liSuffix += 1
                    Loop
                    ' The copy is registered under its new name against the original table, and is
                    ' then fetched from the data set by that name.
                    moQueryInfo.DuplicateTables.Add(lsName, loOrigTable)
                    loNewTable = moCurTablesSelection.DataSet.Tables(lsName)
                    ' The grid's table list is reset so that the copy's fields can be offered.
                    dgWhere.FromTables = moQueryInfo.WhereData.SelFields
                End If

                ' Copy the joins between the selected tables and the new one
                For Each loTable As DataTable In moCurTablesSelection.Tables
                    For Each loConstraint As Constraint In loTable.Constraints
                        If TypeOf loConstraint Is ForeignKeyConstraint Then
                            With CType(loConstraint, ForeignKeyConstraint)
                                Dim lbCopy As Boolean = False
                                ' When a table is added for the first time, a join is taken if it
                                ' points at the new table, or if it starts from the new table and
                                ' points at a table already selected.
                                If loNewTable Is loOrigTable Then
                                    lbCopy = .RelatedTable Is loOrigTable
                                    If Not lbCopy Then
                                        If .Table Is loOrigTable Then
                                            lbCopy = moCurTablesSelection.Tables.Contains(.RelatedTable)
                                        End If
                                    End If
                                Else
                                    ' For a copy, any join that touches the original table, in
                                    ' either direction, is cloned onto the copy.
                                    lbCopy = .Table Is loOrigTable Or .RelatedTable Is loOrigTable
                                End If

                                If lbCopy Then
                                    ' A first-time table shares the existing constraint object. A
                                    ' copy gets a new constraint built on the matching columns of
                                    ' the copied table, keeping whichever side the original table
                                    ' was on.
                                    If loOrigTable Is loNewTable Then
                                        moCurTablesSelection.ForeignKeys.Add(CType(loConstraint, ForeignKeyConstraint))
                                    Else
                                        Dim loTableHelper As New DBTable.DataTableHelper(loNewTable)
                                        Dim laChildColumns As DataColumn()
                                        Dim laParentColumns As DataColumn()
                                        If .Table Is loOrigTable Then
                                            laChildColumns = loTableHelper.GetColsFromTable(.Columns)
                                            laParentColumns = .RelatedColumns
                                        Else
                                            laChildColumns = .Columns
                                            laParentColumns = loTableHelper.GetColsFromTable(.RelatedColumns)
                                        End If
                                        ' Example: a join named "FK_Orders" cloned with suffix 2
                                        ' becomes "FK_Orders_2". Both inner-join flags are copied
                                        ' across, so the join type stays the same.
                                        Dim loNewFK As New ForeignKeyConstraint(loConstraint.ConstraintName & "_" & CStr(liSuffix), laParentColumns, laChildColumns)
                                        ForeignKeyJoinExtensions.ChildIsInner(loNewFK) = ForeignKeyJoinExtensions.ChildIsInner(CType(loConstraint, ForeignKeyConstraint))
                                        ForeignKeyJoinExtensions.ParentIsInner(loNewFK) = ForeignKeyJoinExtensions.ParentIsInner(CType(loConstraint, ForeignKeyConstraint))
                                        moCurTablesSelection.ForeignKeys.Add(loNewFK)
                                    End If
                                End If
                            End With
                        End If
                    Next
                Next

                moCurTablesSelection.Tables.Add(loNewTable)

                ' After the table joins the selection, its own foreign keys are added when they
                ' point at a selected table other than itself, so self-joins are not added here.
                For Each loConstraint As Constraint In loNewTable.Constraints
                    If TypeOf loConstraint Is ForeignKeyConstraint Then
                        With CType(loConstraint, ForeignKeyConstraint)
                            If moCurTablesSelection.Tables.Contains(.RelatedTable) AndAlso .RelatedTable IsNot .Table Then
                                moCurTablesSelection.ForeignKeys.Add(CType(loConstraint, ForeignKeyConstraint))
                            End If
                        End With
                    End If
                Next

                Dim loPos As Drawing.Point = ucEditTables.GetNextFreeTablePos()
                ' A negative X means the layout found no free position, and the table then keeps
                ' the position the layout gave it.
                If loPos.X > -1 Then
                    ucEditTables.MoveTable(loNewTable, loPos)
                End If
            Next
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub dgWhere_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgWhere.DragEnter
        Try
            ' The copy effect is set only when the drop would be accepted; otherwise the effect is
            ' left as the event supplied it.
            If pbDragOK(e) Then
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Accepts only table-column drag data that carries at least one column.
    ''' </summary>
    Private Function pbDragOK(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        ' Check whether incoming data can be dropped here
        Dim lDrag As clsDisplayTableDragData

        If e.Data.GetDataPresent(GetType(clsDisplayTableDragData)) Then
            lDrag = CType(e.Data.GetData(GetType(clsDisplayTableDragData)), clsDisplayTableDragData)
            Return lDrag.DragColumns.Count <> 0
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds one grid row for the column. Callers request the SQL refresh themselves, so a
    ''' multi-column drop refreshes only once.
    ''' </summary>
    Private Sub pNewRow(ByVal voFromColumn As WhereClauseInfo.ColumnInfoBase)
        dgWhere.AddNewRow(voFromColumn)
    End Sub

    Private Sub dgWhere_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgWhere.DragDrop
        Try
            If pbDragOK(e) Then
                Dim lDrag As clsDisplayTableDragData = CType(e.Data.GetData(GetType(clsDisplayTableDragData)), clsDisplayTableDragData)
                ' One grid row is added per dragged column, in the order the drag data holds them.
                For Each loColumn As WhereClauseInfo.ColumnInfoBase In lDrag.DragColumns
                    pNewRow(loColumn)
                Next

                pShowSQL()
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the grid and SQL panes under a SPECIFIC node, after the base form details. For each
    ''' pane it stores the height as a percentage and the checkbox state as "1" or "0".
    ''' </summary>
    Protected Overrides Sub SaveFormPosDetails(ByVal voSaveToNode As Xml.XmlNode)
        MyBase.SaveFormPosDetails(voSaveToNode)

        Dim loSpecificNode As Xml.XmlNode = AddSingleNode(voSaveToNode, "SPECIFIC")

        Dim loXMLNode As Xml.XmlNode
        loXMLNode = AddSingleNode(loSpecificNode, "CLAUSE")
        SetAttribute(loXMLNode, "H", CStr(HeightCoordToPercent(pnlGrid.Height)))
        SetAttribute(loXMLNode, "Visible", CStr(IIf(chkShowGrid.Checked, "1", "0")))
        loXMLNode = AddSingleNode(loSpecificNode, "SQLWINDOW")
        SetAttribute(loXMLNode, "H", CStr(HeightCoordToPercent(pnlQueryPreview.Height)))
        SetAttribute(loXMLNode, "Visible", CStr(IIf(chkShowSQL.Checked, "1", "0")))

    End Sub

    ''' <summary>
    ''' Reverses SaveFormPosDetails. Each attribute is optional, and a missing one leaves the
    ''' current height or visibility unchanged. Val turns the stored text into numbers, and any
    ''' nonzero value counts as visible.
    ''' </summary>
    Protected Overrides Sub RestoreFormPosDetails(ByVal voFromNode As Xml.XmlNode)
        MyBase.RestoreFormPosDetails(voFromNode)

        Dim loXMLNode As Xml.XmlNode
        loXMLNode = voFromNode.SelectSingleNode("SPECIFIC/CLAUSE/@H")
        If Not loXMLNode Is Nothing Then
            pnlGrid.Height = PercentToHeightCoord(CSng(Val(loXMLNode.InnerText)))
        End If
        loXMLNode = voFromNode.SelectSingleNode("SPECIFIC/SQLWINDOW/@H")
        If Not loXMLNode Is Nothing Then
            pnlQueryPreview.Height = PercentToHeightCoord(CSng(Val(loXMLNode.InnerText)))
        End If

        ' Also restore the visible state of the query pane
        Dim loVis As Xml.XmlNode = voFromNode.SelectSingleNode("SPECIFIC/SQLWINDOW/@Visible")
        If Not loVis Is Nothing Then
            chkShowSQL.Checked = Val(loVis.InnerText) <> 0
        End If

        loVis = voFromNode.SelectSingleNode("SPECIFIC/CLAUSE/@Visible")
        If Not loVis Is Nothing Then
            chkShowGrid.Checked = Val(loVis.InnerText) <> 0
        End If
    End Sub

#End Region

#Region "OK and Cancel buttons"

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            pUpdateData()
            ' The flag is set only after pUpdateData succeeds, so when the grid push fails the
            ' form stays open and the error is shown.
            mbOKPressed = True

            Me.Close()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing without the flag makes QueryBuilder restore the query info.
        Me.Close()
    End Sub

    Private Sub ucEditTables_evSelectedFKChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucEditTables.evSelectedFKChanged
        ' Redraws the layout so that it shows the newly selected join.
        ucEditTables.Refresh()
    End Sub

    Private Sub mnuFKEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFKEdit.Click
        'Edit the selected FK...
        pEditFK(ucEditTables.SelectedForeignKey)
    End Sub

    Private Sub ucEditTables_evFKDoubleClick(ByVal sender As Object, ByVal e As ucTablesLayout.FKEventArgs) Handles ucEditTables.evFKDoubleClick
        pEditFK(e.ForeignKey)
    End Sub

    ''' <summary>
    ''' Opens the join editor. A non-Nothing result replaces the old constraint in the selection and
    ''' refreshes the SQL; Nothing leaves the join unchanged.
    ''' </summary>
    Private Sub pEditFK(ByVal voFK As System.Data.ForeignKeyConstraint)
        Try
            Dim frmJoin As New frmEditFK
            Dim lNewJoin As System.Data.ForeignKeyConstraint = frmJoin.EditForeignKey(Me, voFK, True)
            If Not lNewJoin Is Nothing Then
                moCurTablesSelection.ForeignKeys.RemoveConstraint(voFK)
                moCurTablesSelection.ForeignKeys.Add(lNewJoin)
                pShowSQL()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

#End Region

#Region "Table Manipulations"


    Private Sub ucEditTables_evSelectedTableChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucEditTables.evSelectedTableChanged
        ' Remove is enabled only while the layout has a selected table.
        cmdRemove.Enabled = ucEditTables.SelectedTable IsNot Nothing
    End Sub

    ''' <summary>
    ''' Shared by the button, the context menu and the layout's delete-key event. It removes the
    ''' selected table, then rebuilds the grid, whose where data may have referred to that table.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click, mnuTableRemove.Click, ucEditTables.evTableDeletePress
        Try
            If ucEditTables.SelectedTable IsNot Nothing Then

                moCurTablesSelection.Tables.Remove(ucEditTables.SelectedTable())

                pPopulateGrid()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdRemoveAllTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemoveAllTables.Click, mnuRemoveAll.Click
        Try
            'Collect the selected tables first, so that the selection is not changed while it is enumerated
            Dim loDeletedTables As New Collection

            With moCurTablesSelection.Tables
                For Each loTable As DataTable In Me.moCurTablesSelection.Tables
                    loDeletedTables.Add(loTable)
                Next

                For Each loTable As DataTable In loDeletedTables
                    .Remove(loTable)
                Next

                ' The grid is rebuilt once, after every table has been removed.
                pPopulateGrid()
            End With
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

#End Region

#Region "GroupBy"
    Private Sub chkGroupBy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroupBy.CheckedChanged
        Try
            ' The grid's group-by column, the query's flag and the SQL are all updated together,
            ' so the three stay in step.
            dgWhere.GroupByVisible = chkGroupBy.Checked
            moQueryInfo.WhereData.HasGroupBy = chkGroupBy.Checked
            pShowSQL()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

#End Region

#Region "Display Real Time SQL window functions"

    ''' <summary>
    ''' Generates SQL asynchronously. Its State must be Inactive before Execute is called, and it
    ''' signals completion through ExecutionFinished.
    ''' </summary>
    Private WithEvents moCreator As QueryCreator
    ''' <summary>
    ''' Set by pShowSQL to request a rebuild; the timer clears it when it starts the creator, or
    ''' when it drops the request.
    ''' </summary>
    Private mbUpdatingDisplay As Boolean = False
    ''' <summary>
    ''' Set when the last SQL build or grid push failed; preview refuses to run while it is set.
    ''' </summary>
    Private mbSQLError As Boolean
    ''' <summary>
    ''' Set when a preview was asked for while SQL was still being built; the timer then retries on
    ''' its next tick.
    ''' </summary>
    Private mbUpdatePreview As Boolean = False

    Private moQueryDesign As QueryBuilderDesignTimeSettings

    Private Sub moWhereTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles moWhereTable.ColumnChanged
        ' Only pShowSQL if the row is attached to the table (otherwise we'll trigger a deletion when we're down to 0 rows
        If e.Row.RowState <> DataRowState.Detached Then
            pShowSQL()
        End If
    End Sub

    ''' <summary>
    ''' Committed row changes and deletions each trigger a rebuild request.
    ''' </summary>
    Private Sub moWhereTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles moWhereTable.RowChanged
        pShowSQL()
    End Sub

    Private Sub moWhereTable_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles moWhereTable.RowDeleted
        pShowSQL()
    End Sub

    Private Sub tmrShowSQL_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrShowSQL.Tick
        '   This function periodically fires.  It re-calculates the query and
        '   re-creates the SQL statement shown in the Real Time SQL window.
        Try
            ' Work starts only when a rebuild was requested and the grid reports it is ready.
            ' While the creator is busy, the request stays pending, unless the SQL checkbox is
            ' hidden, in which case the text is cleared and the request dropped.
            If mbUpdatingDisplay AndAlso dgWhere.IsOKToUpdate Then
                If moCreator.State = QueryCreator.OperationState.Inactive Then
                    mbUpdatingDisplay = False
                    ' The grid's latest values are pushed again just before execution, so edits
                    ' made since the request are included.
                    dgWhere.UpdateSourceTable()

                    moCreator.Execute()
                ElseIf Not chkShowSQL.Visible Then
                    txtSQL.Text = ""
                    mbUpdatingDisplay = False
                End If
            End If

            ' Retries a preview that was deferred. pShowPreviewData defers again if refresh is
            ' still disabled.
            If mbUpdatePreview Then
                pShowPreviewData()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the creator finishes. It shows the result, or blank text when the creator is not
    ''' inactive; any error text is shown in red and marks the SQL as failed. Refresh is re-enabled
    ''' on every path, which ends a cycle started by pShowSQL.
    ''' </summary>
    Private Sub pDisplaySQLResult()
        ' Fill in the SQL box using the result from Query Builder
        Try
            If moCreator.State = QueryCreator.OperationState.Inactive Then
                txtSQL.Text = moCreator.Result
            Else
                txtSQL.Text = ""
            End If
            txtSQL.ForeColor = Color.Black
            mbSQLError = False
        Catch ex As Exception
            txtSQL.Text = ex.Message()
            txtSQL.ForeColor = Color.Red
            mbSQLError = True
        Finally
            cmdDataRefresh.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Requests a rebuild rather than running one. It pushes the grid data, disables refresh and
    ''' sets mbUpdatingDisplay for the timer. It returns at once while the grid does not exist yet
    ''' or a call is already in progress.
    ''' </summary>
    Private Sub pShowSQL()
        '   Sub pShowSQL requests a new SQL statement for the current query,
        '   which is then displayed in the Preview window.
        '----------------------------------------------------------------------
        If mbUpdatingSQL Or moWhereTable Is Nothing Then
            Exit Sub
        End If
        Try
            mbUpdatingSQL = True
            ' Is there query text to show at all?
            If Not mbSQLTextAvail Then
                txtSQL.Text = ""
                Exit Sub
            End If
            Try
                cmdDataRefresh.Enabled = False

                Call pUpdateData()

                mbUpdatingDisplay = True
            Catch ex As Exception
                txtSQL.ForeColor = Color.Red
                txtSQL.Text = ex.Message()
                mbSQLError = True
                cmdDataRefresh.Enabled = True
            Finally
            End Try

        Catch ex As Exception
            ' Anything else is logged and rethrown to the event handler that called this.
            LogAndThrow(ex)
        Finally
            mbUpdatingSQL = False
        End Try
    End Sub

    Private Sub moCreator_ExecutionFinished(ByVal sender As Object, ByVal e As System.EventArgs) Handles moCreator.ExecutionFinished
        '
        ' Called when a QueryCreator has finished generating new SQL.
        '
        pDisplaySQLResult()
    End Sub

#End Region

#Region "Tables Layout Functions"

    ''' <summary>
    ''' Any change to the selected tables or joins resets the grid's table list, requests new SQL
    ''' and updates the remove-all button, whose state the remove-all menu item mirrors.
    ''' </summary>
    Private Sub moCurTablesSelection_StructureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moCurTablesSelection.StructureChanged
        'Make sure things are rebuilt etc.
        Try
            dgWhere.FromTables = moQueryInfo.WhereData.SelFields
            pShowSQL()

            cmdRemoveAllTables.Enabled = moCurTablesSelection.Tables.Count > 0   ' RETQP-38
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ' SHOW/HIDE picture Tabs
    Private Sub radTabs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radData.CheckedChanged, radSQL.CheckedChanged
        Try
            ' Each panel is shown only when its own radio button raised the event and is checked.
            pnlData.Visible = sender Is radData AndAlso radData.Checked
            pnlSQL.Visible = sender Is radSQL AndAlso radSQL.Checked
            Dim lbData As Boolean = True

            ' lbData is always True, so this tests whether the sender is radData: the Data tab
            ' loads a preview, and any other sender unbinds the preview grid.
            If lbData = (sender Is radData) Then
                pShowPreviewData()
            Else
                dgPreview.DataSource = Nothing
            End If
        Catch ex As Exception
            ShowError(ex, "")
            ' After an error the SQL tab is selected.
            radSQL.Checked = True
        End Try
    End Sub

#End Region

#Region "Display Preview Data Functions"

    ''' <summary>
    ''' Runs the SQL shown in the text box against the query's connection and binds at most 500 rows
    ''' to the preview grid. While SQL is still being built, the request is deferred to the timer.
    ''' All failures are shown in the error label in place of the grid.
    ''' </summary>
    Private Sub pShowPreviewData()
        '
        ' Preview the selected data
        '
        If Not cmdDataRefresh.Enabled Then
            mbUpdatePreview = True
            Exit Sub
        End If

        Try
            lblRowsRestricted.Text = ""
            mbUpdatePreview = False
            If mbSQLError Then
                Throw New ApplicationException("Unable to preview - Error generating SQL")
            End If

            If moQueryInfo.DBConnection Is Nothing Then
                Throw New ApplicationException("No Database connection has been made, or the Script Template has not been configured correctly")
            End If

            Dim lStr As String = txtSQL.Text.Trim()
            ' The first six characters are compared case-insensitively because of Option Compare
            ' Text, so "update ..." is refused just as "UPDATE ..." is.
            If Strings.Left(lStr, 6) = "DELETE" OrElse Strings.Left(lStr, 6) = "UPDATE" OrElse Strings.Left(lStr, 6) = "INSERT" Then
                Throw New ApplicationException("Only SELECT statements may be previewed")
            End If

            Dim loDS As New DataSet
            If moQueryInfo.DBConnection.DatabaseConnection Is Nothing Then
                ' No Database Connection associated with moVarDef
                Throw New ApplicationException("A database connection has not yet been made.")
            End If

            Dim ldaDataAdapter As DbDataAdapter
            Dim lcmCommand As DbCommand = moQueryInfo.DBConnection.Factory.CreateCommand
            lcmCommand.CommandText = lStr
            lcmCommand.Connection = moQueryInfo.DBConnection.DatabaseConnection

            'Pass the CommandTimeout value to the command
            Dim settings As New DalnoRexSettings
            ' The command timeout comes from the settings object rather than the provider default.
            lcmCommand.CommandTimeout = settings.CommandTimeoutSeconds

            ldaDataAdapter = moQueryInfo.DBConnection.Factory.CreateDataAdapter


            ldaDataAdapter.SelectCommand = lcmCommand

            ' Fills from record 0, keeping at most 500 records, into a table named "Preview".
            ldaDataAdapter.Fill(loDS, 0, 500, "Preview")
            Dim loDT As DataTable
            loDT = loDS.Tables("Preview")
            ' When the first fill created no "Preview" table, a second fill into a fresh table is
            ' tried, so the grid always gets a table to bind.
            If loDT Is Nothing Then
                loDT = New DataTable
                ldaDataAdapter.Fill(loDT)
            End If
            dgPreview.DataSource = loDT

            lblDataError.Visible = False
            pnlDataPreview.Dock = DockStyle.Fill
            pnlDataPreview.Visible = True
            If Not loDT Is Nothing Then
                ' Reaching the cap is reported as limited: a query with exactly 500 rows also
                ' reads "Result limited to 500 rows", while 42 rows reads "42 rows returned".
                If loDT.Rows.Count >= 500 Then
                    lblRowsRestricted.Text = "Result limited to 500 rows"
                Else
                    lblRowsRestricted.Text = loDT.Rows.Count & " rows returned"
                End If
            End If

        Catch ex As Exception
            lblDataError.Text = ex.Message
            lblDataError.Dock = DockStyle.Fill
            lblDataError.Visible = True
            pnlDataPreview.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' The refresh button is disabled while SQL is being built, so a manual refresh always runs
    ''' against finished SQL text.
    ''' </summary>
    Private Sub cmdDataRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDataRefresh.Click
        '
        ' Manually refresh the data
        '
        pShowPreviewData()
    End Sub

#End Region

#Region "Popup Menu Handlers"

    Private Sub ucEditTables_evFKPopupMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.evFKPopupMenu
        Dim loPoint As Drawing.Point
        loPoint = New Drawing.Point(e.X, e.Y)
        ' The join menu uses the event coordinates as they come.
        cmnuFK.Show(ucEditTables, loPoint)
    End Sub

    Private Sub ucEditTables_evTablePopupMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.evTablePopupMenu
        Dim loPoint As Drawing.Point
        Dim llPoint As Drawing.Point
        loPoint = New Drawing.Point(e.X, e.Y)
        ' The table menu's coordinates are converted with PointToClient before the menu is shown.
        llPoint = ucEditTables.PointToClient(loPoint)
        cmnuTable.Show(ucEditTables, llPoint)
    End Sub

    Private Sub mnuFKRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFKRemove.Click, ucEditTables.evFKDeletePress
        'Remove the selected FK
        pRemoveFK(ucEditTables.SelectedForeignKey)
    End Sub

    ''' <summary>
    ''' Removes the join from the selection and requests new SQL; any failure is shown rather than
    ''' thrown.
    ''' </summary>
    Private Sub pRemoveFK(ByVal voFK As System.Data.ForeignKeyConstraint)
        Try
            moCurTablesSelection.ForeignKeys.RemoveConstraint(voFK)
            pShowSQL()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

#End Region

#Region "Show/Hide Functions"

    Private Sub chkShowTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTables.CheckedChanged
        pnlLayout.Visible = chkShowTables.Checked
    End Sub

    Private Sub chkShowSQL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowSQL.CheckedChanged
        pnlQueryPreview.Visible = chkShowSQL.Checked
        ' The SQL is requested only when the pane becomes visible.
        If pnlQueryPreview.Visible Then
            pShowSQL()
        End If
    End Sub

    Private Sub chkShowGrid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowGrid.CheckedChanged
        pnlGrid.Visible = chkShowGrid.Checked
    End Sub


    ''' <summary>
    ''' The splitter above the SQL pane is shown and hidden with the pane.
    ''' </summary>
    Private Sub pnlQueryPreview_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlQueryPreview.VisibleChanged
        Dim llVis As Boolean = pnlQueryPreview.Visible

        splitAboveSQL.Visible = llVis
    End Sub

    ''' <summary>
    ''' The same applies to the splitter above the grid.
    ''' </summary>
    Private Sub pnlGrid_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlGrid.VisibleChanged
        Dim llVis As Boolean = pnlGrid.Visible

        splitAboveGrid.Visible = llVis
    End Sub

    Private Sub ucEditTables_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.MouseDown
        Try
            If e.Button = MouseButtons.Right Then

                cmnuWorkArea.Show(ucEditTables, New System.Drawing.Point(e.X, e.Y))

            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucEditTables_evColumnDoubleClick(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Extensions.Database.ucDisplayTable.ColumnEventArgs) Handles ucEditTables.evColumnDoubleClick
        Try
            ' Double-clicking a column in the layout adds it as a grid row, the same as dropping
            ' it.
            pNewRow(e.Column)
            pShowSQL()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdRemoveAllTables_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemoveAllTables.EnabledChanged
        ' Mirrors the button's enabled state onto the context menu item, so both follow the
        ' selection's table count.
        mnuRemoveAll.Enabled = cmdRemoveAllTables.Enabled
    End Sub
#End Region

#Region "Preview Data Grid"
    Private Sub dgPreview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgPreview.MouseDown
        Try
            With dgPreview
                Dim loHitTest As DataGrid.HitTestInfo

                loHitTest = .HitTest(e.X, e.Y)
                ' A click in the top-left corner, in no cell and within the row-header width and
                ' first row height, selects every row. If no preview is bound, the cast gives
                ' Nothing and the error is reported.
                If loHitTest.Type = DataGrid.HitTestType.None AndAlso e.X <= .RowHeaderWidth AndAlso e.Y <= .PreferredRowHeight Then
                    ' Select all rows
                    For liCount As Integer = 0 To CType(.DataSource, DataTable).Rows.Count - 1
                        .Select(liCount)
                    Next
                End If

                If e.Button = MouseButtons.Right Then
                    cmnuPrevGrid.Show(dgPreview, New System.Drawing.Point(e.X, e.Y))
                End If
            End With
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds tab-separated text from the selected rows, each row ending in CRLF. Example: selected
    ''' rows (1, "A") and (2, "B") give "1&lt;tab&gt;A" and "2&lt;tab&gt;B" on separate lines. No
    ''' selection copies an empty string.
    ''' </summary>
    Private Sub mnuPrevGridCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrevGridCopy.Click
        ' Copy the selected rows of the result grid to the clipboard.
        Dim loCursor As Cursor = Me.Cursor

        ' The previous cursor is restored in the Finally block, even when copying fails.
        Me.Cursor = Cursors.WaitCursor
        Try
            With dgPreview
                Dim loStrings As New ArrayList
                Dim liRow As Integer
                Dim liCol As Integer
                Dim lsResult As String = ""
                Dim loTable As DataTable = CType(.DataSource, DataTable)
                Dim loRow As DataRow

                For liRow = 0 To loTable.Rows.Count - 1
                    If .IsSelected(liRow) Then
                        loRow = loTable.Rows(liRow)

                        For liCol = 0 To loTable.Columns.Count - 1
                            lsResult += IIf(liCol = 0, "", ControlChars.Tab) & loRow.Item(liCol).ToString
                        Next
                        lsResult += vbCrLf
                    End If
                Next
                Clipboard.SetDataObject(lsResult)
            End With
        Catch ex As Exception
            ShowError(ex, "")
        Finally
            Me.Cursor = loCursor
        End Try
    End Sub


#End Region

#Region "Select DISTINCT"
    Private Sub chkSelDistinct_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelDistinct.CheckedChanged

        Try
            ' Guards against the event firing before any query info has been supplied.
            If moQueryInfo Is Nothing Then Exit Sub

            If moQueryInfo.SelectDistinct <> chkSelDistinct.Checked Then moQueryInfo.SelectDistinct = chkSelDistinct.Checked

            pShowSQL()
        Catch loEx As Exception
            ShowError(loEx, "")
        End Try
    End Sub
#End Region

    Private Sub frmQueryBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Points F1 help at the product help file when the form loads.
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

    ''' <summary>
    ''' Also fires when pPopulateDBList sets the selection. A cleared selection passes Nothing as
    ''' the connection node.
    ''' </summary>
    Private Sub cmbDB_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDB.SelectedValueChanged
        Try
            ' The user changed the connection
            Dim lSel As GenericListItem = CType(cmbDB.SelectedItem, GenericListItem)

            Dim loNodeRef As Node = Nothing

            If Not lSel Is Nothing Then
                loNodeRef = CType(lSel.Value, Node)
            End If

            moQueryInfo.SetScriptBuildingTimeConnection(loNodeRef)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdRefreshSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefreshSQL.Click
        ' Forces a new SQL request, for example after the connection has changed.
        pShowSQL()
    End Sub
End Class
