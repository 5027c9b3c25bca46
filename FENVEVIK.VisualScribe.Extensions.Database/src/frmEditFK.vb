' Edits a foreign key constraint in a modal dialog. EditForeignKey loads the key's column pairs
' into a grid whose cells are combo boxes listing each table's columns, sets the join-type
' options, shows the form and returns what the OK handler built. OK checks every grid row and
' builds a new constraint from the chosen columns, storing it in moNewFK. Cancel or closing leaves
' moNewFK as Nothing, and moFK is only read, never changed.
Imports FENVEVIK.VisualScribe.Database

Friend Class frmEditFK

    Private moFK As System.Data.ForeignKeyConstraint
    Private moColsTable As System.Data.DataTable
    Private moNewFK As System.Data.ForeignKeyConstraint
    ''' <summary>
    ''' Carries the outer-join flag from EditForeignKey to the OK handler, which writes join flags
    ''' only when it is True.
    ''' </summary>
    Private mbAllowOuter As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Function EditForeignKey(ByVal vfrmParent As System.Windows.Forms.Form, ByVal voFK As System.Data.ForeignKeyConstraint, ByVal vbAllowOuterJoins As Boolean) As System.Data.ForeignKeyConstraint
        moFK = voFK
        ' Reset so a cancelled dialog returns Nothing even when the same form instance is reused.
        moNewFK = Nothing

        pPopulateGrid()

        lblTable.Text = moFK.Table.TableName
        lblRelatedTable.Text = moFK.RelatedTable.TableName

        pnlJoinType.Visible = vbAllowOuterJoins
        mbAllowOuter = vbAllowOuterJoins

        If mbAllowOuter Then
            ' Select Case True takes the first case that holds. Both flags inner gives Inner. Only
            ' the parent inner gives Right. Anything else, including only the child inner or
            ' neither inner, gives Left.
            Select Case True
                Case ForeignKeyJoinExtensions.ChildIsInner(moFK) And ForeignKeyJoinExtensions.ParentIsInner(moFK)
                    optInner.Checked = True
                Case ForeignKeyJoinExtensions.ParentIsInner(moFK)
                    optRight.Checked = True
                Case Else
                    optLeft.Checked = True
            End Select
        End If

        ' Must run after the labels are filled, because the option texts are built from them.
        pJoinText()

        txtName.Text = moFK.ConstraintName

        ' ShowDialog blocks until the form closes, so moNewFK already holds the OK handler's
        ' result when it is returned.
        Me.ShowDialog(vfrmParent)

        Return moNewFK
    End Function

    Private Sub pJoinText()
        optInner.Text = "Join only when fields from both tables are equal."
        optLeft.Text = "Join all records of '" & lblTable.Text & "', but only records from '" & lblRelatedTable.Text & "' where the fields are equal."
        optRight.Text = "Join all records of '" & lblRelatedTable.Text & "', but only records from '" & lblTable.Text & "' where the fields are equal."
    End Sub

    Private Sub pPopulateGrid()
        ' A fresh table is built on each call, with two nullable string fields holding one column
        ' pair per row.
        moColsTable = New DataTable("Cols")

        Dim loDS As DataSet

        Dim loColTable As DataColumn

        loColTable = New DataColumn("TableField", GetType(String))
        With loColTable
            .AllowDBNull = True
            .MaxLength = 50
        End With
        moColsTable.Columns.Add(loColTable)

        loColTable = New DataColumn("RelatedTableField", GetType(String))
        With loColTable
            .AllowDBNull = True
            .MaxLength = 50
        End With
        moColsTable.Columns.Add(loColTable)

        Dim loRow As System.Data.DataRow

        loDS = New DataSet("Cols")
        loDS.Tables.Add(moColsTable)

        With dgJoin
            .DataSource = moColsTable.DefaultView
        End With

        Dim lnIndex As Integer

        ' Columns and RelatedColumns are parallel arrays, so index i pairs child column i with
        ' parent column i. A two-column key yields two rows.
        For lnIndex = 0 To moFK.Columns.GetUpperBound(0)
            loRow = moColsTable.NewRow()
            loRow("TableField") = moFK.Columns(lnIndex)
            loRow("RelatedTableField") = moFK.RelatedColumns(lnIndex)
            moColsTable.Rows.Add(loRow)
        Next

        ' Marks the loaded rows as unchanged, so later edits come only from the grid.
        moColsTable.AcceptChanges()

        pAddStyle()

    End Sub

    Private Sub pAddStyle()
        Dim loCol As System.Windows.Forms.DataGridViewComboBoxColumn

        ' Removes the columns the grid generated from its DataSource. Only the two combo columns
        ' remain, and DataPropertyName binds each one to a field of moColsTable.
        dgJoin.Columns.Clear()

        loCol = New DataGridViewComboBoxColumn()
        With loCol
            .DataSource = poColumnList(moFK.Table)
            .ValueMember = "Value"
            .DisplayMember = "Display"
            .DataPropertyName = "TableField"
            .HeaderText = "TableField"
            .Width = 120
        End With
        dgJoin.Columns.Add(loCol)

        loCol = New DataGridViewComboBoxColumn()
        With loCol
            .DataSource = poColumnList(moFK.RelatedTable)
            .ValueMember = "Value"
            .DisplayMember = "Display"
            .DataPropertyName = "RelatedTableField"
            .HeaderText = "RelatedTableField"
            .Width = 120
        End With
        dgJoin.Columns.Add(loCol)
    End Sub

    ''' <summary>
    ''' Yields one item per column in table order, using the column name as both value and display
    ''' text.
    ''' </summary>
    Private Function poColumnList(ByVal voTable As System.Data.DataTable) As System.Collections.ArrayList
        Dim loList As New ArrayList
        Dim loCol As System.Data.DataColumn

        For Each loCol In voTable.Columns
            loList.Add(New DataGridComboBoxItem(loCol.ColumnName, loCol.ColumnName))
        Next
        Return loList
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim lnIndex As Integer
        Dim loCols As System.Collections.ArrayList
        Dim loRelatedCols As System.Collections.ArrayList
        Dim lcolFieldCheck As Collection
        Dim loFK As System.Data.ForeignKeyConstraint
        Dim loRow As System.Data.DataRow
        Dim loCol As System.Data.DataColumn
        Dim loRelatedCol As System.Data.DataColumn

        Try
            lnIndex = 0
            lcolFieldCheck = New Collection()
            loCols = New ArrayList
            loRelatedCols = New ArrayList
            ' Commits the grid edits, and rows marked deleted are removed, so the loop sees only
            ' the rows that remain.
            moColsTable.AcceptChanges()

            For Each loRow In moColsTable.Rows
                'check that all rows are full
                If (loRow("TableField") Is System.DBNull.Value) Xor (loRow("RelatedTableField") Is System.DBNull.Value) Then
                    ' Xor is true only when exactly one side is filled. A row with both sides
                    ' empty is skipped instead of rejected, so a blank new row does no harm.
                    dgJoin.CurrentCell = dgJoin.Item(0, lnIndex)
                    Throw New System.ApplicationException("Field name has not yet been chosen")
                End If

                'only do stuff if both have values
                If Not loRow("TableField") Is System.DBNull.Value Then
                    ' Item returns Nothing for a name the table lacks, which the next check
                    ' catches.
                    loCol = moFK.Table.Columns.Item(loRow("TableField"))
                    loRelatedCol = moFK.RelatedTable.Columns.Item(loRow("RelatedTableField"))

                    If loCol Is Nothing Or loRelatedCol Is Nothing Then
                        dgJoin.CurrentCell = dgJoin.Item(0, lnIndex)
                        Throw New System.ApplicationException("Unknown field name")
                    End If

                    'check that these fields have not already been selected
                    Try
                        ' Collection.Add throws when the key already exists. Keys are
                        ' Table.Column, so rows (ID, ID) then (ID, Code) fail on the second row's
                        ' first Add.
                        lcolFieldCheck.Add("X", moFK.Table.TableName & "." & loCol.ColumnName)
                        lcolFieldCheck.Add("X", moFK.RelatedTable.TableName & "." & loRelatedCol.ColumnName)
                    Catch loErr As System.Exception
                        dgJoin.CurrentCell = dgJoin.Item(0, lnIndex)
                        Throw New System.ApplicationException("Field cannot be used twice")
                    End Try

                    'add columns to list
                    loCols.Add(loCol)
                    loRelatedCols.Add(loRelatedCol)
                End If
                lnIndex = lnIndex + 1
            Next

            ' The constructor takes the parent columns first, so the related table becomes the
            ' parent and this key's table becomes the child.
            loFK = New System.Data.ForeignKeyConstraint(txtName.Text, _
            loRelatedCols.ToArray(GetType(System.Data.DataColumn)), loCols.ToArray(GetType(System.Data.DataColumn)))

            If Me.mbAllowOuter Then
                ' Inner sets both flags, Left sets only the child flag and Right only the parent
                ' flag. This mirrors how EditForeignKey reads them, so reopening the key selects
                ' the same option.
                ForeignKeyJoinExtensions.ChildIsInner(loFK) = optInner.Checked Or optLeft.Checked
                ForeignKeyJoinExtensions.ParentIsInner(loFK) = optInner.Checked Or optRight.Checked
            End If

            moNewFK = loFK

            Me.Close()
        Catch loErr As System.Exception
            ' After an error the dialog stays open so the user can correct the grid.
            modError.ShowError(loErr, "")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes without setting moNewFK, so EditForeignKey returns Nothing.
        Me.Close()
    End Sub

End Class
