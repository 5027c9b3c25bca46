' Provides a table designer control: column definitions are edited in a grid, while unique keys,
' the primary key and indexes are edited on a separate tab, and an existing table or view can be
' imported from the connected database. Init stores the connection, fills the import tabs and then
' calls pInitTable. pInitTable clones the source table, stamps each column with a GUID, moves its
' unique constraints and helper indexes into a TDConstraints collection, and strips them from the
' clone so the grid edits columns only. Constraints refer to columns by GUID, so renaming a column
' in the grid keeps it in its keys. Table() reverses the process by reading the grid's table back
' and re-attaching the constraints, so Init must run before Table().
Option Strict On

Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Extensions.Database.DataGridSchema

Public Class ucTableDesign

    Public Event Warning(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Connection passed to Init; when it or its DatabaseConnection is Nothing, the import panel is
    ''' disabled and no import handler is fetched.
    ''' </summary>
    Private moDB As DBConnectionInfo
    ''' <summary>
    ''' Text shown by cmdWarning; Init resets it to empty, and only a non-empty value starts the
    ''' flashing warning button.
    ''' </summary>
    Private msWarning As String = ""

    ''' <summary>
    ''' Import handler taken from the connection in Init, used to list tables and views and to
    ''' import one of them; it is only assigned when a connection exists.
    ''' </summary>
    Private moInpHandler As DBServerImportHandler

    ''' <summary>
    ''' Constraint currently selected in cmbConstraints and edited on the Unique Keys tab; the name
    ''' box, the radio buttons and the column checks write into it, and it is Nothing while no entry
    ''' is selected.
    ''' </summary>
    Private moCurrentConstraint As TDConstraint

    Private moHelper As DataTableHelper

    Public Property TableNameVisible() As Boolean
        Get
            Return pnlTableName.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlTableName.Visible = value
        End Set
    End Property

    Public Property ImportTableVisible() As Boolean
        Get
            Return pnlExistingTableTop.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlExistingTableTop.Visible = value
        End Set
    End Property

    Public ReadOnly Property WarningMessage() As String
        Get
            Return msWarning
        End Get
    End Property

    ''' <summary>
    ''' Working set of keys and indexes, rebuilt by every pInitTable call (including imports) and
    ''' written onto the schema table by Table().
    ''' </summary>
    Private moConstraints As TDConstraints

    ''' <summary>
    ''' Clears the warning, fills the import lists only when there is a live connection, shows any
    ''' warning, and then loads voTable into the designer. voTable supplies both the name to
    ''' preselect in the import lists and the schema to edit.
    ''' </summary>
    Public Sub Init(ByVal voDB As DBConnectionInfo, _
                          ByVal voTable As DataTable)

        moDB = voDB
        msWarning = ""
        ' OrElse short-circuits, so DatabaseConnection is not read when moDB is Nothing.
        If moDB Is Nothing OrElse moDB.DatabaseConnection Is Nothing Then
            pnlExistingTableTop.Enabled = False
        Else
            DBServerHandlerManager.ClearCachedXMLFile()

            moInpHandler = voDB.ImportHandler
            pPopulateImports(New DataTableHelper(voTable))
        End If

        'Display the warning if there is one.
        If msWarning <> "" Then
            ' The original image is kept so the timer can toggle between it and Nothing, and so
            ' cmdWarning_Click can restore it.
            moWarningImage = cmdWarning.Image
            tmrWarning.Enabled = True
            cmdWarning.Visible = True
        End If

        pInitTable(voTable)
    End Sub

    ''' <summary>
    ''' Focus moves to the name box and DoEvents runs first, letting the grid commit any cell still
    ''' being edited before UpdateSourceTable reads it. Name, database and owner are set through a
    ''' helper built over lTableSchema, which is the same object returned, and moConstraints then
    ''' adds the keys and indexes to it. The control that had focus gets it back.
    ''' </summary>
    Public Function Table() As DataTable
        Dim loField As Control = ActiveControl
        txtTableName.Focus()
        Application.DoEvents()

        'Turn the DataSet into a true DataTable.
        Dim lTableSchema As DataTable = dgTable.UpdateSourceTable()
        Dim lNewTable As New DataTableHelper(lTableSchema)

        lNewTable.TableName = txtTableName.Text
        ' Database name and owner are empty strings unless their option boxes are checked.
        lNewTable.DBName = ""
        If UcDBName.OptionChecked Then
            lNewTable.DBName = UcDBName.TextValue
        End If

        lNewTable.Owner = ""
        If ucOwnerName.OptionChecked Then
            lNewTable.Owner = ucOwnerName.TextValue
        End If

        'Add the constraints and indexes now
        moConstraints.AddToTable(lTableSchema)

        If Not loField Is Nothing Then
            loField.Focus()
        End If

        Return lTableSchema
    End Function

#Region "Import existing table schema"

    ''' <summary>
    ''' Both lists come from the same connection. If the table list throws, the error is shown and
    ''' the views tab is not filled.
    ''' </summary>
    Private Sub pPopulateImports(ByVal vsTableName As DataTableName)
        Try
            pPopulateImport(tbTables, ucImpTable, _
                                moInpHandler.ExistingTables(moDB.DatabaseConnection), vsTableName)
            pPopulateImport(tbViews, ucImpView, _
                                moInpHandler.ExistingViews(moDB.DatabaseConnection), vsTableName)
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    Private Sub pPopulateImport(ByVal vtbImport As TabPage, _
                                    ByVal vucImport As ucImportSingleTable, _
                                    ByVal vsTables() As DataTableName, _
                                    ByVal vsCurTable As DataTableName)

        ' An upper bound of -1 means an empty array; the tab is removed instead of showing an
        ' empty list.
        If vsTables.GetUpperBound(0) = -1 Then
            tabImport.TabPages.Remove(vtbImport)
        Else
            vucImport.Init(vsTables, vsCurTable)
        End If
    End Sub

    ''' <summary>
    ''' Works on a Clone so the caller's table keeps its own constraints, while the clone's
    ''' constraints and indexes are moved into moConstraints and then stripped. Calling it again, as
    ''' an import does, replaces every column and constraint currently in the designer.
    ''' </summary>
    Private Sub pInitTable(ByVal voOrigTable As DataTable)
        Dim loTable As DataTable = voOrigTable.Clone()

        'Check to ensure all imported columns have proper GUIDs
        Dim lCurCol As DataColumn
        ' A GUID gives each column a stable key that TDConstraint uses instead of the column name,
        ' so renaming a column later in the grid does not drop it from its keys.
        For Each lCurCol In loTable.Columns
            If ColumnGUID(lCurCol) = "" Then
                ColumnGUID(lCurCol) = Guid.NewGuid.ToString()
            End If
        Next

        'Create a copy of the table and blank out the constraints 
        '  (we handle constraints ourselves)
        moConstraints = New TDConstraints(loTable.Constraints)

        ' Each helper index becomes an Index-type TDConstraint, and the index list is cleared so
        ' the index information lives only in moConstraints.
        Dim lConstraints As New DataTableHelper(loTable)

        'Load the constraints loConstraints so we can popularte the UI
        Dim lCurIndex As DataTableHelper.DBTableIndex
        Dim loCurConstraint As TDConstraint
        For Each lCurIndex In lConstraints.Indexes
            loCurConstraint = New TDConstraint(lCurIndex)
            moConstraints.Add(loCurConstraint)
        Next
        lConstraints.Indexes.Clear()

        ' The primary key is cleared before the loop; the loop then removes whatever is at
        ' position 0 until the collection is empty. Foreign keys are not carried into
        ' moConstraints, so they are dropped here.
        loTable.PrimaryKey = Nothing
        Do While loTable.Constraints.Count > 0
            loTable.Constraints.RemoveAt(0)
        Loop

        ' The grid builds its own schema table from the stripped clone, and its primary key column
        ' is hidden because keys are edited on the Unique Keys tab.
        Dim loNewTable As DataTable = dgTable.GetSchemaTable(loTable, Nothing)
        dgTable.ShowPrimaryKey = False
        dgTable.Table = loNewTable

        ' Name, database and owner are read from the original table rather than the clone.
        Dim lOrigTable As New DataTableHelper(voOrigTable)
        Me.txtTableName.Text = lOrigTable.TableName

        UcDBName.TextValue = lOrigTable.DBName
        ucOwnerName.TextValue = lOrigTable.Owner

        ' Each option box starts checked only when its value is non-empty.
        UcDBName.OptionChecked = (UcDBName.TextValue <> "")
        ucOwnerName.OptionChecked = (ucOwnerName.TextValue <> "")

        Dim lTableSchema As DataTable = dgTable.UpdateSourceTable()
        ' No name is passed, so nothing is selected and moCurrentConstraint stays Nothing until
        ' the user picks an entry.
        pPopulateConstraints(moConstraints)
    End Sub

#End Region

    Private Function pbConstraintIsDisplayable(ByVal voConst As Constraint) As Boolean
        If TypeOf (voConst) Is UniqueConstraint Then
            Return True
        End If
    End Function

    Private Function psFixString(ByVal vsDodgyString As String) As String
        moInpHandler.CorrectImportedTableName(vsDodgyString)
        Return vsDodgyString
    End Function

    ''' <summary>
    ''' Returns CInt of the value, or vnDefault when the conversion throws. For example, "12" gives
    ''' 12, and "abc" gives vnDefault.
    ''' </summary>
    Private Function pnGetNumericValue(ByVal voValue As Object, _
                                       ByVal vnDefault As Integer) As Integer
        Try
            Return CInt(voValue)
        Catch
            Return vnDefault
        End Try
    End Function

#Region "Populate/update unique keys"

    ''' <summary>
    ''' Switching to tab 1 (Unique Keys) rebuilds the column list from the grid's current columns,
    ''' so columns added or renamed since the last visit appear, and then re-syncs the checks with
    ''' the selected constraint. Other tabs do nothing.
    ''' </summary>
    Private Sub tabsMain_SelectedIndexChanged(ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles tabsMain.SelectedIndexChanged
        Try
            Select Case tabsMain.SelectedIndex
                Case 0 'Columns
                Case 1 'Unique Keys
                    Dim loTable As DataTable = dgTable.UpdateSourceTable

                    pPopulateUKCols(loTable)

                    pSetCurrentUK()

                Case Else

            End Select
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub


    ''' <summary>
    ''' Each item carries its DataColumn so that checks can be mapped back to column GUIDs.
    ''' </summary>
    Private Sub pPopulateUKCols(ByVal voTable As DataTable)
        lstFields.Items.Clear()

        Dim loColumn As DataColumn
        Dim loItem As GenericListItem
        For Each loColumn In voTable.Columns
            loItem = New GenericListItem(loColumn.ColumnName, loColumn)
            lstFields.Items.Add(loItem)
        Next
    End Sub

    ''' <summary>
    ''' Clearing the combo also clears moCurrentConstraint. When an entry's name matches
    ''' vsSelectConstraintName, setting SelectedIndex fires cmbConstraints_SelectedIndexChanged,
    ''' which loads that constraint again. If several names match, the last one stays selected.
    ''' </summary>
    Private Sub pPopulateConstraints(ByVal voConsts As TDConstraints, _
                                     Optional ByVal vsSelectConstraintName As String = "")

        cmbConstraints.Items.Clear()

        moCurrentConstraint = Nothing

        Dim lCurConstraint As TDConstraint
        Dim loItem As GenericListItem
        Dim lnIndex As Integer
        For Each lCurConstraint In voConsts
            loItem = New GenericListItem(lCurConstraint.ConstraintName, lCurConstraint)
            lnIndex = cmbConstraints.Items.Add(loItem)
            If vsSelectConstraintName = loItem.ToString Then
                cmbConstraints.SelectedIndex = lnIndex
            End If
        Next
    End Sub

    Private Sub cmbConstraints_SelectedIndexChanged(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles cmbConstraints.SelectedIndexChanged
        Try
            Dim loItem As GenericListItem = CType(cmbConstraints.SelectedItem, GenericListItem)
            ' No selection disables the delete button, which hides the edit panel through
            ' cmdDelConstraint_EnabledChanged.
            If loItem Is Nothing Then
                cmdDelConstraint.Enabled = False
                Exit Sub
            Else
                cmdDelConstraint.Enabled = True
            End If

            pSetCurrentUK()
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' The ItemCheck handler is detached while checks are set from code, so the last-column rule
    ''' does not interfere. The TextChanged handler is detached while the name is loaded, so loading
    ''' it does not write it back. A column is checked when its GUID is in the constraint's key set.
    ''' Setting a radio button runs its CheckedChanged handler, which reassigns the same type.
    ''' </summary>
    Private Sub pSetCurrentUK()
        Dim loItem As GenericListItem = CType(cmbConstraints.SelectedItem, GenericListItem)
        If loItem IsNot Nothing Then
            RemoveHandler lstFields.ItemCheck, AddressOf lstFields_ItemCheck
            moCurrentConstraint = CType(loItem.Value, TDConstraint)

            For lnCur As Integer = 0 To lstFields.Items.Count - 1
                Dim loColumn As DataColumn = CType(CType(lstFields.Items(lnCur), GenericListItem).Value, DataColumn)
                Dim lsColumnGUID As String = ColumnGUID(loColumn)
                lstFields.SetItemChecked(lnCur, moCurrentConstraint.Contains(lsColumnGUID))
            Next

            AddHandler lstFields.ItemCheck, AddressOf lstFields_ItemCheck

            RemoveHandler txtConstraintName.TextChanged, AddressOf txtConstraintName_TextChanged
            txtConstraintName.Text = moCurrentConstraint.ConstraintName
            radIndex.Checked = (moCurrentConstraint.ConstType = TDConstraint.ConstraintType.Index)
            radPrimary.Checked = (moCurrentConstraint.ConstType = TDConstraint.ConstraintType.PrimaryKey)
            radUnique.Checked = (moCurrentConstraint.ConstType = TDConstraint.ConstraintType.UniqueKey)
            AddHandler txtConstraintName.TextChanged, AddressOf txtConstraintName_TextChanged
        Else
            moCurrentConstraint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Example: with exactly one column checked, unchecking it turns NewValue back to Checked, so
    ''' the user cannot empty a constraint's columns through the list. A new constraint starts with
    ''' no columns, and its first check is allowed.
    ''' </summary>
    Private Sub lstFields_ItemCheck(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstFields.ItemCheck
        Try
            'Disallow un-checking a constraint's last column
            If lstFields.CheckedItems.Count = 1 AndAlso _
                   e.CurrentValue = CheckState.Checked AndAlso _
                   e.NewValue = CheckState.Unchecked Then
                e.NewValue = CheckState.Checked
            End If
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the field list is validated (focus leaves it). It rebuilds the constraint's column
    ''' set from the checked items: RemoveAll first means re-adding never hits a duplicate key. It
    ''' then refreshes the combo entry.
    ''' </summary>
    Private Sub pUpdateConstraint()
        If moCurrentConstraint IsNot Nothing Then
            With moCurrentConstraint
                .ConstraintName = txtConstraintName.Text
                .RemoveAll()
                For Each loItem As GenericListItem In lstFields.CheckedItems
                    Dim loColumn As DataColumn = CType(loItem.Value, DataColumn)

                    .Add(loColumn)
                Next
            End With
        End If

        pUpdateConstraintList(moCurrentConstraint)
    End Sub

    ''' <summary>
    ''' The combo does not notice a change to an item's Display text, so the item is reassigned to
    ''' its own slot to make it redraw.
    ''' </summary>
    Private Sub pUpdateConstraintList(ByVal voWithConstraint As TDConstraint)

        If cmbConstraints.SelectedItem IsNot Nothing Then
            Dim loItem As GenericListItem = CType(cmbConstraints.SelectedItem, GenericListItem)
            loItem.Value = voWithConstraint
            loItem.Display = voWithConstraint.ConstraintName
            'Force an update of the listbox values
            cmbConstraints.Items(cmbConstraints.SelectedIndex) = cmbConstraints.Items(cmbConstraints.SelectedIndex)
        End If
    End Sub

#End Region

    'Check to see if we are looking at an imported table at the moment.
    '  If so, we need to import that table and populate the UI with the imported table
    ' information
    Private Sub ucImp_ImportClick(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles ucImpTable.ImportClick, ucImpView.ImportClick
        Try
            ' sender is whichever import control raised the click. The imported table passes
            ' through pInitTable, so it replaces the current design entirely.
            Dim lCurTable As DataTableName = DirectCast(sender, ucImportSingleTable).SelectedTable

            Dim loDataSet As New DataSet()
            Dim loNewTable As DataTable = moInpHandler.ImportTable(moDB.DatabaseConnection, lCurTable, loDataSet)
            pInitTable(loNewTable)
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' Each keystroke renames the selected constraint and updates its combo text.
    ''' </summary>
    Private Sub txtConstraintName_TextChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtConstraintName.TextChanged
        Try
            If moCurrentConstraint IsNot Nothing Then
                moCurrentConstraint.ConstraintName = txtConstraintName.Text
                pUpdateConstraintList(moCurrentConstraint)
            End If
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' The delete button's enabled state doubles as "a constraint is selected", so the editor panel
    ''' is visible only while one is.
    ''' </summary>
    Private Sub cmdDelConstraint_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelConstraint.EnabledChanged
        pnlConstraint.Visible = cmdDelConstraint.Enabled
    End Sub

    ''' <summary>
    ''' Picks the smallest n for which UK_&lt;table name&gt;_n is unused. Example: for table Orders
    ''' with UK_Orders_1 present, the loop rejects 1 and yields UK_Orders_2. The name match is
    ''' exact, and the new key starts with no columns. Passing its name to pPopulateConstraints
    ''' selects it, which loads it into the editor.
    ''' </summary>
    Private Sub cmdNewConstraint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewConstraint.Click
        Try
            Dim lsNewNameBase As String = "UK_" & txtTableName.Text & "_"
            Dim lnIndex As Integer = 1
            Dim lsNewName As String
            Do
                lsNewName = lsNewNameBase & lnIndex
                If Not moConstraints.Contains(lsNewName) Then Exit Do
                lnIndex += 1
            Loop

            Dim loNewConstraint As New TDConstraint(lsNewName)
            loNewConstraint.ConstType = TDConstraint.ConstraintType.UniqueKey
            moConstraints.Add(loNewConstraint)

            pPopulateConstraints(moConstraints, loNewConstraint.ConstraintName)
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' A failure cancels validation, so focus stays on the list until the update succeeds.
    ''' </summary>
    Private Sub lstFields_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lstFields.Validating
        Try
            pUpdateConstraint()
        Catch loEx As Exception
            e.Cancel = True
            ShowError(loEx)
        End Try
    End Sub

    ''' <summary>
    ''' Only the radio button that becomes checked writes a type; the one being unchecked also fires
    ''' and is ignored.
    ''' </summary>
    Private Sub radIndex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radIndex.CheckedChanged
        If moCurrentConstraint IsNot Nothing AndAlso _
           radIndex.Checked Then
            moCurrentConstraint.ConstType = TDConstraint.ConstraintType.Index
        End If
    End Sub

    ''' <summary>
    ''' Setting PrimaryKey raises IsTypeChanged, and TDConstraints then demotes any other primary
    ''' key in the collection to a unique key.
    ''' </summary>
    Private Sub radPrimary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPrimary.CheckedChanged
        If moCurrentConstraint IsNot Nothing AndAlso _
           radPrimary.Checked Then
            moCurrentConstraint.ConstType = TDConstraint.ConstraintType.PrimaryKey
        End If
    End Sub

    Private Sub radUnique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUnique.CheckedChanged
        If moCurrentConstraint IsNot Nothing AndAlso _
           radUnique.Checked Then
            moCurrentConstraint.ConstType = TDConstraint.ConstraintType.UniqueKey
        End If
    End Sub

    ''' <summary>
    ''' pPopulateConstraints refills the combo with nothing selected and clears moCurrentConstraint;
    ''' disabling the delete button hides the edit panel.
    ''' </summary>
    Private Sub cmdDelConstraint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelConstraint.Click
        Try
            If moCurrentConstraint IsNot Nothing Then
                moConstraints.Remove(moCurrentConstraint)

                pPopulateConstraints(moConstraints)
                cmdDelConstraint.Enabled = False
            End If
        Catch loEx As Exception
            ShowError(loEx)
        End Try
    End Sub

    'Display a flashing exclamation point if there was one or more errors found during the 
    '  import process.
    Private moWarningImage As Image
    ''' <summary>
    ''' Each tick swaps the button image between the saved image and Nothing, which makes the button
    ''' blink.
    ''' </summary>
    Private Sub tmrWarning_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWarning.Tick
        If cmdWarning.Image Is Nothing Then
            cmdWarning.Image = moWarningImage
        Else
            cmdWarning.Image = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clicking stops the blinking, restores the image and shows the stored warning text.
    ''' </summary>
    Private Sub cmdWarning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWarning.Click
        tmrWarning.Enabled = False
        cmdWarning.Image = moWarningImage
        MsgBox(msWarning, MsgBoxStyle.OkOnly, "Table Import Warning")
    End Sub

    'Update the Extended Properties editor with the row selected in the Schema Design DataGrid.
    Private Sub dgTable_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgTable.CurrentCellChanged
        ' Any error is skipped: if the view lookup fails, t stays Nothing, t.Row then fails too,
        ' and the extended properties editor keeps its previous row.
        On Error Resume Next

        ' The current cell's row index selects a row view in the grid's DataView, and its
        ' underlying DataRow is handed to the editor.
        Dim t As DataRowView = CType(dgTable.DataSource, System.Data.DataView)(dgTable.CurrentCell.RowIndex)
        uExtProperties.SetRow(t.Row)
    End Sub


    'Hack to handle System.Data's constraints
    Private Sub dgTable_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgTable.DataError
        ' ThrowException = False stops the grid from raising the error itself. A
        ' ConstraintException is rethrown as a duplicate field name message and shown by the
        ' Catch, a NoNullAllowedException is ignored, and any other exception is shown as is.
        e.ThrowException = False
        Try
            Select Case True
                Case TypeOf (e.Exception) Is ConstraintException
                    Throw New ApplicationException("You cannot have two fields in the table " & _
                                "with the same name.  Please re-enter the field name.")

                Case TypeOf (e.Exception) Is NoNullAllowedException
                Case Else
                    ShowError(e.Exception)
            End Select
        Catch ex As Exception
            ShowError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Typed list of TDConstraint. The constructor keeps only the UniqueConstraint entries of a
    ''' table, and every Add subscribes to IsTypeChanged, so that when a member becomes the primary
    ''' key, any other primary key is demoted.
    ''' </summary>
    Friend Class TDConstraints
        Inherits CollectionBase

        Public Sub New(ByVal voConstraints As ConstraintCollection)
            Dim loConst As Constraint
            For Each loConst In voConstraints
                If TypeOf (loConst) Is UniqueConstraint Then
                    Add(CType(loConst, UniqueConstraint))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The TDConstraint constructor sets the type before this Add attaches the handler, so
        ''' building a constraint never demotes others.
        ''' </summary>
        Public Shadows Sub Add(ByVal voConstraint As UniqueConstraint)
            Add(New TDConstraint(voConstraint))

        End Sub

        Public Shadows Sub Add(ByVal voTDConstraint As TDConstraint)
            AddHandler voTDConstraint.IsTypeChanged, AddressOf TDConstraint_TypeChanged
            MyBase.List.Add(voTDConstraint)
        End Sub

        Public Shadows Function Item(ByVal vnIndex As Integer) As TDConstraint
            Return CType(List(vnIndex), TDConstraint)
        End Function

        ''' <summary>
        ''' Linear search by exact name, used to avoid name clashes when a new key is generated.
        ''' </summary>
        Public Function Contains(ByVal vsConstraintName As String) As Boolean
            Dim loConst As TDConstraint
            For Each loConst In Me
                If loConst.ConstraintName = vsConstraintName Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Does nothing for an item that is not in the list. The handler is detached so that type
        ''' changes on a removed constraint no longer affect the collection.
        ''' </summary>
        Public Shadows Sub Remove(ByVal voTDConstraint As TDConstraint)
            If List.Contains(voTDConstraint) Then
                RemoveHandler voTDConstraint.IsTypeChanged, AddressOf TDConstraint_TypeChanged
                List.Remove(voTDConstraint)
            End If
        End Sub

        ''' <summary>
        ''' Maps each constraint's stored keys onto voTable's columns and skips any constraint with
        ''' no matching columns, for example when all of its columns were deleted. Unique keys and
        ''' primary keys become UniqueConstraint objects, the True argument marking the primary key.
        ''' Index entries are added as helper indexes through a DataTableHelper over voTable.
        ''' Columns follow the table's column order, not the order in which they were checked.
        ''' </summary>
        Public Sub AddToTable(ByVal voTable As DataTable)
            Dim loConst As TDConstraint
            For Each loConst In Me
                Dim laCols As DataColumn() = loConst.GetColumnsFromTable(voTable)
                If laCols.GetUpperBound(0) >= 0 Then
                    Select Case loConst.ConstType
                        Case TDConstraint.ConstraintType.UniqueKey, _
                                TDConstraint.ConstraintType.PrimaryKey
                            Dim loUniqueConst As UniqueConstraint
                            If TDConstraint.ConstraintType.PrimaryKey = loConst.ConstType Then
                                loUniqueConst = New UniqueConstraint(loConst.ConstraintName, laCols, True)
                            Else
                                loUniqueConst = New UniqueConstraint(loConst.ConstraintName, laCols)
                            End If

                            voTable.Constraints.Add(loUniqueConst)
                        Case TDConstraint.ConstraintType.Index
                            Dim loIndex As DataTableHelper.DBTableIndex = New DataTableHelper.DBTableIndex(loConst.ConstraintName, laCols)
                            Dim lotableHelper As DataTableHelper = New DataTableHelper(voTable)

                            lotableHelper.Indexes.Add(loIndex)
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Example: A is PrimaryKey and B is UniqueKey, and the user makes B PrimaryKey. The loop
        ''' finds A and sets it to UniqueKey. A's setter raises the event again, but A is no longer
        ''' PrimaryKey, so nothing further happens.
        ''' </summary>
        Private Sub TDConstraint_TypeChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim loChangedConstraint As TDConstraint = CType(sender, TDConstraint)
            If loChangedConstraint.ConstType = TDConstraint.ConstraintType.PrimaryKey Then
                Dim loConst As TDConstraint
                For Each loConst In Me
                    If loConst IsNot loChangedConstraint AndAlso _
                        loConst.ConstType = TDConstraint.ConstraintType.PrimaryKey Then
                        loConst.ConstType = TDConstraint.ConstraintType.UniqueKey
                    End If
                Next

            End If
        End Sub
    End Class

    ''' <summary>
    ''' A named key or index: its dictionary stores one entry per column, with the column GUID (or
    ''' the column name when the GUID is empty) as both key and value.
    ''' </summary>
    Friend Class TDConstraint
        Inherits System.Collections.DictionaryBase

        Public ConstraintName As String = ""
        ''' <summary>
        ''' Defaults to UniqueKey, which is also the type a name-only constructor leaves.
        ''' </summary>
        Private mnType As ConstraintType = ConstraintType.UniqueKey

        ''' <summary>
        ''' Raised on every assignment to ConstType, even when the value does not change.
        ''' </summary>
        Public Event IsTypeChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New(ByVal voConst As UniqueConstraint)
            ConstraintName = voConst.ConstraintName
            ' IsPrimaryKey maps to PrimaryKey; every other unique constraint maps to UniqueKey.
            ConstType = CType(IIf(voConst.IsPrimaryKey, _
                                  ConstraintType.PrimaryKey, _
                                  ConstraintType.UniqueKey), ConstraintType)

            Dim loCol As DataColumn
            For Each loCol In voConst.Columns
                Add(loCol)
            Next
        End Sub

        Public Sub New(ByVal voIndex As DataTableHelper.DBTableIndex)
            ConstraintName = voIndex.IndexName
            ConstType = ConstraintType.Index

            Dim loCol As DataColumn
            For Each loCol In voIndex.Columns
                Add(loCol)
            Next
        End Sub

        Public Sub New(ByVal vsConstraintName As String)
            ConstraintName = vsConstraintName
        End Sub

        Public Property ConstType() As ConstraintType
            Get
                Return mnType
            End Get
            Set(ByVal value As ConstraintType)
                mnType = value
                RaiseEvent IsTypeChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Function Contains(ByVal vsColKey As String) As Boolean
            Return Dictionary.Contains(vsColKey)
        End Function

        ''' <summary>
        ''' Adding a column whose key is already present throws, because the underlying dictionary
        ''' rejects duplicate keys.
        ''' </summary>
        Public Sub Add(ByVal voCol As DataColumn)
            Dim lsKey As String = ColumnGUID(voCol)
            If lsKey = "" Then
                lsKey = voCol.ColumnName
            End If
            Dictionary.Add(lsKey, lsKey)
        End Sub

        Public Sub Remove(ByVal vsColKey As String)
            Dictionary.Remove(vsColKey)
        End Sub

        Public Sub RemoveAll()
            Dictionary.Clear()
        End Sub

        Public Overrides Function ToString() As String
            Return ConstraintName
        End Function

        ''' <summary>
        ''' Returns the table's columns whose GUID is in the key set, in table order, or an empty
        ''' array when none match.
        ''' </summary>
        Public Function GetColumnsFromTable(ByVal voTable As DataTable) As DataColumn()
            Dim loTableCols As New ArrayList
            For Each loCol As DataColumn In voTable.Columns
                Dim lsGUID As String = ColumnGUID(loCol)
                If Me.Contains(lsGUID) Then
                    loTableCols.Add(loCol)
                End If
            Next
            Return CType(loTableCols.ToArray(GetType(DataColumn)), DataColumn())
        End Function

        ''' <summary>
        ''' Type of a TDConstraint; AddToTable turns UniqueKey and PrimaryKey into unique
        ''' constraints and Index into a helper index.
        ''' </summary>
        Friend Enum ConstraintType
            UniqueKey = 0
            PrimaryKey = 1
            Index = 2
        End Enum

    End Class

End Class
