Option Explicit On

Imports System.Data
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Partial Class DataGridSchema
    Inherits BoundDataGridView

    ''' <summary>
    ''' The order of these members must match the order of the columns created in
    ''' GetSchemaTable. Rows are indexed both through this enum and through the literal
    ''' positions 0 to 10 in pSetColProperties, so reordering either side mismatches every
    ''' field.
    ''' </summary>
    Enum ColumnIDs
        ColumnName
        DataType
        Length
        Scale
        AllowNulls
        PrimaryKey
        [Default]
        Identity
        IdentitySeed
        IdentityStep
        GUID
    End Enum


    ''' <summary>
    ''' WithEvents ties the ColumnChanging and ColumnChanged handlers to whatever table is
    ''' assigned through Table.
    ''' </summary>
    Private WithEvents moTable As DataTable
    Private moRealTable As DataTable
    Private moOrigTable As DataTable
    Private WithEvents OTest As DataView
    Private mbShowPrimaryKey As Boolean = True
    Private mbShowDefault As Boolean = False

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Prevent auto-generation of columns from occurring in the grid
        Me.AutoGenerateColumns = False
    End Sub

    Public Property ShowPrimaryKey() As Boolean
        Get
            Return mbShowPrimaryKey
        End Get
        Set(ByVal Value As Boolean)
            mbShowPrimaryKey = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property ShowDefault() As Boolean
        Get
            Return mbShowDefault
        End Get
        Set(ByVal Value As Boolean)
            mbShowDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the collection holds no primary-key constraint.
    ''' </summary>
    Public Shared Function GetPrimaryKey(ByVal voConstraints As ConstraintCollection) As UniqueConstraint
        Dim oCon As Constraint
        For Each oCon In voConstraints
            If TypeOf oCon Is UniqueConstraint AndAlso DirectCast(oCon, UniqueConstraint).IsPrimaryKey Then
                Return DirectCast(oCon, UniqueConstraint)
            End If
        Next
    End Function

    ' given a real table, add to it the schema support columns
    ' return the schema support table, LINKED to the passed-in table
    Public Function GetSchemaTable(ByVal voRealTable As DataTable, Optional ByVal voPrimaryKey As UniqueConstraint = Nothing) As DataTable
        Dim colPrimaryKeys As Collection
        Dim oDS As DataSet
        Dim oSchemaDS As New DataSet("TableSchema")
        Dim I As Integer
        Dim oCol As DataColumn
        Dim oSchemaTable As New DataTable(voRealTable.TableName)

        colPrimaryKeys = New Collection

        ' get a copy of the real table, but not the data
        moRealTable = voRealTable.Clone

        ' have to load this table else the dataset won't keep the changes we make
        oDS = New DataSet
        oDS.Tables.Add(moRealTable)

        moOrigTable = moRealTable

        ' if there is a specified primary key, get it
        If Not voPrimaryKey Is Nothing Then
            ' voPrimaryKey only decides whether keys are read at all. The key columns
            ' themselves come from voRealTable.PrimaryKey.
            For Each oCol In voRealTable.PrimaryKey
                colPrimaryKeys.Add(oCol, oCol.ColumnName)
            Next
        End If

        With oSchemaTable

            ' set up name col
            oCol = New DataColumn("ColumnName", GetType(String))
            ' ColumnName is unique and required, so duplicate or blank names are rejected as
            ' they are entered.
            oCol.AllowDBNull = False
            oCol.MaxLength = 250
            oCol.Unique = True
            .Columns.Add(oCol)

            ' set-up datatype
            oCol = New DataColumn("DataType", GetType(String))
            oCol.AllowDBNull = False
            .Columns.Add(oCol)

            ' size
            oCol = New DataColumn("Length", GetType(Integer))
            oCol.AllowDBNull = True
            .Columns.Add(oCol)

            ' scale
            oCol = New DataColumn("Scale", GetType(Integer))
            oCol.AllowDBNull = True
            .Columns.Add(oCol)

            ' nulls?

            ' make a boolean column so we can toggle it
            oCol = New DataColumn("AllowNulls", GetType(Boolean))
            oCol.AllowDBNull = False
            ' New rows allow nulls and are neither key nor identity until toggled.
            oCol.DefaultValue = True
            .Columns.Add(oCol)

            ' Primary key
            ' make a boolean column so we can toggle it
            oCol = New DataColumn("PrimaryKey", GetType(Boolean))
            oCol.AllowDBNull = False
            oCol.DefaultValue = False
            .Columns.Add(oCol)

            ' Default
            oCol = New DataColumn("Default", GetType(String))
            oCol.AllowDBNull = True
            .Columns.Add(oCol)

            ' Identity
            oCol = New DataColumn("Identity", GetType(Boolean))
            oCol.AllowDBNull = False
            oCol.DefaultValue = False
            .Columns.Add(oCol)
            ' Seed and step can never be DBNull, so the CLng calls in pSetColProperties always
            ' receive a number.
            oCol = New DataColumn("IdentitySeed", GetType(Integer))
            oCol.AllowDBNull = False
            oCol.DefaultValue = 1
            .Columns.Add(oCol)
            oCol = New DataColumn("IdentityStep", GetType(Integer))
            oCol.AllowDBNull = False
            oCol.DefaultValue = 1
            .Columns.Add(oCol)

            ' columns' real GUID
            oCol = New DataColumn("GUID", GetType(String))
            oCol.AllowDBNull = True
            oCol.MaxLength = 50
            .Columns.Add(oCol)

            ' add all of the references DB fields, making the appropriate adjustments
            ' to the datatype and poulate the datatable with these values
            Dim oNewRow As DataRow
            For I = 0 To moRealTable.Columns.Count - 1
                oCol = moRealTable.Columns(I)
                With oCol
                    ' set the name as is
                    oNewRow = oSchemaTable.NewRow

                    ' the column name and datatype can just be copied
                    oNewRow.Item(0) = .ColumnName
                    ' The full type name is stored, for example "System.String".
                    ' pSetColProperties looks this string up as a key in
                    ' DataGridDBType.GetTypes, so an unknown name throws there.
                    oNewRow.Item(1) = .DataType.ToString

                    ' this bit is a bit tricker
                    ' Ask if the column has a length
                    If FieldDataType.RequiresLength(.DataType.ToString) Then
                        oNewRow.Item(2) = FieldDataType.ColumnSize(moRealTable.Columns(I))

                        ' Ask if the column has a precision
                    ElseIf FieldDataType.RequiresPrecision(.DataType.ToString) Then
                        ' If Precision or Scale fails, Length or Scale is left DBNull. A scale
                        ' of 0 is also left as DBNull.
                        Try
                            oNewRow.Item(2) = FieldDataType.Precision(oCol)
                        Catch
                        End Try
                        Try
                            If FieldDataType.Scale(oCol) <> 0 Then
                                oNewRow.Item(3) = FieldDataType.Scale(oCol)
                            End If
                        Catch
                        End Try
                    Else
                        oNewRow.Item(2) = DBNull.Value
                    End If

                    ' copy over the DBNull flag - direct link
                    oNewRow.Item(4) = .AllowDBNull
                    ' The GUID is stamped on the cloned column, which is also moOrigTable.
                    ' UpdateSourceTable uses it to recognise columns that were renamed or
                    ' edited.
                    If ColumnGUID(oCol) = "" Then
                        ColumnGUID(oCol) = Guid.NewGuid.ToString
                    End If
                    oNewRow.Item(ColumnIDs.Identity) = oCol.AutoIncrement
                    ' Seed and step are copied only for auto-increment columns. Otherwise they
                    ' keep the schema defaults of 1.
                    If oCol.AutoIncrement Then
                        oNewRow.Item(ColumnIDs.IdentitySeed) = oCol.AutoIncrementSeed
                        oNewRow.Item(ColumnIDs.IdentityStep) = oCol.AutoIncrementStep
                    End If

                    ' IIf evaluates both branches, so DefaultValue is read twice either way.
                    ' An empty default is stored as DBNull.
                    oNewRow.Item(ColumnIDs.Default) = IIf(FieldDataType.DefaultValue(oCol) = "", DBNull.Value, FieldDataType.DefaultValue(oCol))

                    ' set the GUID
                    oNewRow.Item(ColumnIDs.GUID) = ColumnGUID(oCol)

                    ' check to see if its part of a primary key - use ColumnName not UniqueConstraint (unsupported)
                    Try
                        ' The With block keeps the column it was given at entry, so
                        ' reassigning oCol does not change .ColumnName. A name missing from
                        ' the collection throws here, and the catch leaves PrimaryKey at its
                        ' default of False.
                        oCol = colPrimaryKeys.Item(.ColumnName)
                        oNewRow.Item(ColumnIDs.PrimaryKey) = True
                    Catch ex As Exception
                    End Try

                    ' add the row to the header table
                    oSchemaTable.Rows.Add(oNewRow)
                End With
            Next

            ' The rows are committed so the freshly loaded schema starts with no pending
            ' changes.
            oSchemaTable.AcceptChanges()

        End With

        oSchemaDS.Tables.Add(oSchemaTable)

        oSchemaTable.AcceptChanges()

        Return oSchemaTable

    End Function

    ''' <summary>
    ''' The GUID lives in ExtendedProperties under "ID". A column without one reads as "".
    ''' </summary>
    Public Shared Property ColumnGUID(ByVal voColumn As DataColumn) As String
        Get
            If voColumn.ExtendedProperties.Contains("ID") Then
                Return CStr(voColumn.ExtendedProperties.Item("ID"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            voColumn.ExtendedProperties.Item("ID") = Value
        End Set
    End Property

    Public Function UpdateSourceTable() As DataTable
        Dim colNewTypes As Collection
        Dim oDS As DataSet
        Dim oRow As DataRow
        Dim oRealTable As DataTable
        Dim I As Integer
        Dim oCol As DataColumn
        Dim oNewCol, oOrigCol As DataColumn
        Try
            ' New DS to populate

            Dim oNewTable As New DataTable
            Dim colKeyCols As New System.Collections.Generic.List(Of DataColumn)
            oDS = New DataSet

            ' GUIDs and HashCodes are used to determine
            ' if we should attempt to match the column back to any possible
            ' original columns, and if so, what version is to be used (if available)
            Dim oCurrCols As New Hashtable
            ' Only columns that carry a GUID are indexed. Hashtable.Add throws on a duplicate
            ' GUID, which sends control to the catch below.
            If Not moOrigTable Is Nothing Then
                For Each oCol In moOrigTable.Columns
                    If ColumnGUID(oCol) <> "" Then
                        oCurrCols.Add(ColumnGUID(oCol), oCol)
                    End If
                Next
            End If

            colNewTypes = DataGridDBType.GetTypes

            ' AcceptChanges ends pending row edits and removes deleted rows. The loop below
            ' therefore sees only the rows that remain, and never reads a deleted row.
            moTable.AcceptChanges()
            ' Use the real table as the model
            ' first copy over the data for each column in the table
            For I = 0 To moTable.Rows.Count - 1
                ' Get a list of the values to use
                oRow = moTable.Rows(I)

                ' Clone the column from the known orignal version (after upgrading if datatype changes)
                oCol = New DataColumn(CStr(oRow.Item(ColumnIDs.ColumnName)))

                ' First set the orig properties; do this for every table...
                pSetColProperties(oCol, oRow, colNewTypes)
                ' A row is matched back to a column of the table loaded by GetSchemaTable
                ' through its GUID. The original column is copied only when the data type is
                ' unchanged, so its other properties survive. When the type has changed, the
                ' column is built from the row values alone.
                If oRow.Item(ColumnIDs.GUID) IsNot System.DBNull.Value AndAlso oCurrCols.Contains(oRow.Item(ColumnIDs.GUID)) Then
                    oOrigCol = DirectCast(oCurrCols(oRow.Item(ColumnIDs.GUID)), DataColumn)
                    If oCol.DataType Is oOrigCol.DataType Then
                        oCol = FieldDataType.CopyColumn(oOrigCol)

                        ' This shouldn't be done...
                        oCol.ColumnName = CStr(oRow.Item(ColumnIDs.ColumnName))
                        pSetColProperties(oCol, oRow, colNewTypes)
                    End If
                End If
                oNewTable.Columns.Add(oCol)
                If CBool(oRow.Item(ColumnIDs.PrimaryKey)) Then
                    colKeyCols.Add(oCol)
                End If
            Next

            ' finally, copy over the constraints
            Dim oCon As New DBTable.DataTableHelper(oNewTable)
            Dim oNewCons As Constraint

            ' Constraints are read from moRealTable, which is the result of the previous
            ' update or the clone. Only non-primary unique constraints are recreated, by name,
            ' against the matching columns of the new table.
            For Each oNewCons In moRealTable.Constraints
                If TypeOf oNewCons Is UniqueConstraint Then
                    With DirectCast(oNewCons, UniqueConstraint)
                        ' primary keys handled by the property itself...
                        If Not .IsPrimaryKey Then
                            ' create a new constraint with the same name
                            Dim oCols As DataColumn() = oCon.GetColsFromTable(.Columns)
                            Dim oNewCon As New UniqueConstraint(.ConstraintName, oCols)
                            oNewTable.Constraints.Add(oNewCon)
                        End If
                    End With
                End If
            Next

            ' From here on moRealTable is the new table, but moOrigTable still holds the table
            ' loaded by GetSchemaTable. GUID matching therefore always compares against the
            ' first load.
            oNewTable.PrimaryKey = colKeyCols.ToArray()

            moRealTable = oNewTable
            oNewTable.AcceptChanges()
            moTable.AcceptChanges()

            oDS.Tables.Add(oNewTable)
            Return moRealTable

        Catch Ex As Exception
            ' If the failure happens before the reassignment, moRealTable is still the
            ' previous table.
            moRealTable.RejectChanges()
            LogAndThrow(Ex)
        End Try
    End Function

    ''' <summary>
    ''' Positions 0 to 10 follow ColumnIDs. Errors other than a failed ColumnSize propagate to
    ''' UpdateSourceTable, including CInt on a DBNull Length for a precision type.
    ''' </summary>
    Private Sub pSetColProperties(ByVal voNewCol As DataColumn, ByVal voDataRow As DataRow, ByVal vcolTypes As Collection)
        With voNewCol
            .ColumnName = CStr(voDataRow.Item(0))
            .DataType = CType(vcolTypes.Item(voDataRow.Item(1)), System.Type)

            ' What's the DataType
            If FieldDataType.RequiresLength(.DataType.ToString) Then
                Try
                    FieldDataType.ColumnSize(voNewCol) = CInt(voDataRow.Item(2))
                Catch
                End Try
            ElseIf FieldDataType.RequiresPrecision(.DataType.ToString) Then
                FieldDataType.Precision(voNewCol) = CInt(voDataRow.Item(2))
                If Not IsDBNull(voDataRow.Item(3)) Then
                    FieldDataType.Scale(voNewCol) = CInt(voDataRow.Item(3))
                End If
            End If
            ' Appending "" turns DBNull into an empty string before CStr.
            FieldDataType.DefaultValue(voNewCol) = CStr(voDataRow.Item(6) & "")
            voNewCol.AutoIncrement = CBool(voDataRow.Item(7))
            If voNewCol.AutoIncrement Then
                voNewCol.AutoIncrementSeed = CLng(voDataRow.Item(8))
                voNewCol.AutoIncrementStep = CLng(voDataRow.Item(9))
            End If
            ' setting allowDBNull when DefaultValue = null seems to throw an error
            .AllowDBNull = CBool(voDataRow.Item(4))
            ' CStr throws on DBNull, so the row needs a GUID by now. GetSchemaTable and
            ' ColumnChanged supply one.
            ColumnGUID(voNewCol) = CStr(voDataRow.Item(10))
        End With
    End Sub

    ' THis work around helps preserve the order of the table
    Private Sub pReAddColumns(ByVal voTable As DataTable)
        Dim I As Integer = 0
        Dim aoCols() As DataColumn
        With voTable
            ' REMOVE the columns, one by one
            .AcceptChanges()
            Do While .Columns.Count > 0
                ReDim Preserve aoCols(I)
                aoCols(I) = .Columns(0)
                .Columns.RemoveAt(0)
                I += 1
            Loop
            .AcceptChanges()
            .Columns.AddRange(aoCols)
            .AcceptChanges()
        End With
    End Sub

    Public Property Table() As DataTable
        Get
            Return moTable
        End Get
        Set(ByVal Value As DataTable)
            ' Track changes to the table's columns
            moTable = Value

            ' When Value is Nothing, only moTable is cleared. DataSource and the grid columns
            ' stay as they were.
            If Not Value Is Nothing Then
                Dim oDV As New DataView(moTable)
                Me.DataSource = oDV
                ' add the style
                pAddCustomDataTableStyle(Value.TableName)
            End If

        End Set
    End Property

    Private Sub moTable_ColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles moTable.ColumnChanging
        Dim bLen, bScale As Boolean
        Try
            Select Case True
                ' A DataType change is handled after the fact in ColumnChanged, where the new
                ' type can decide Length and Scale.
                Case e.Column Is moTable.Columns(ColumnIDs.DataType)   ' if DataType is changing
                    Exit Sub
            End Select

            bLen = False
            bScale = False

            ' check what the current DataType requires
            If IsDBNull(e.Row(ColumnIDs.DataType)) Then
            Else
                bLen = FieldDataType.RequiresLength(e.Row(ColumnIDs.DataType))
                bScale = FieldDataType.RequiresPrecision(e.Row(ColumnIDs.DataType))
            End If

            Select Case True
                Case e.Column Is moTable.Columns(ColumnIDs.Length)
                    ' if this field is cancelled, stick in some dummy value
                    If bLen Or bScale Then
                        ' Requires Length, so make sure length IS specified
                        If e.ProposedValue Is Convert.DBNull OrElse Val(e.ProposedValue) < 0 OrElse Not IsNumeric(e.ProposedValue) Then
                            ' Just make up a default, we can't return Nothing
                            e.ProposedValue = IIf(bLen, 50, 18)
                        End If
                    Else ' Clear the length if not required by the datatype
                        If Not IsDBNull(e.ProposedValue) Then
                            e.ProposedValue = Convert.DBNull
                        End If
                    End If

                Case e.Column Is moTable.Columns(ColumnIDs.Scale)
                    ' if this field is cancelled, stick in some dummy value
                    If bScale Then
                        If e.ProposedValue Is Convert.DBNull OrElse Val(e.ProposedValue) < 0 OrElse Not IsNumeric(e.ProposedValue) Then
                            e.ProposedValue = 4
                        End If
                    Else ' Clear the scale if not required by the datatype
                        If Not IsDBNull(e.ProposedValue) Then
                            e.ProposedValue = Convert.DBNull
                        End If
                    End If

            End Select

        Catch Ex As Exception
            ' ShowError reports the problem without rethrowing, so the edit still goes ahead.
            ShowError(Ex, "")
        End Try

    End Sub

    Private Sub moTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles moTable.ColumnChanged

        Dim bLen, bScale As Boolean
        Try
            Select Case True
                ' By the time ColumnChanged runs, the row already holds the new DataType.
                ' Setting Length or Scale below raises ColumnChanging again, and that pass
                ' validates against the new type.
                Case e.Column Is moTable.Columns(ColumnIDs.DataType)   ' if DataType is changing

                    bLen = False
                    bScale = False

                    ' update the table to reflect any necessary changes
                    If IsDBNull(e.ProposedValue) = False Then
                        bLen = FieldDataType.RequiresLength(e.ProposedValue)
                        bScale = FieldDataType.RequiresPrecision(e.ProposedValue)
                    End If

                    ' Length is filled only when it is empty, so an existing size is kept when
                    ' switching between types that need one.
                    If bLen Or bScale Then
                        ' Requires Length, so make sure length IS specified
                        If e.Row.Item(ColumnIDs.Length) Is Convert.DBNull Then
                            ' Just make up a default, we can't return Nothing
                            If bLen Then
                                Select Case e.ProposedValue
                                    Case GetType(System.DateTime).ToString
                                        ' DateTime gets a size of 16; every other length type
                                        ' gets 50.
                                        e.Row.Item(ColumnIDs.Length) = 16
                                    Case Else
                                        e.Row.Item(ColumnIDs.Length) = 50
                                End Select
                            Else
                                e.Row.Item(ColumnIDs.Length) = 18
                            End If
                        End If
                    Else ' Clear the length if not required by the datatype
                        If Not IsDBNull(e.Row.Item(ColumnIDs.Length)) Then
                            e.Row.Item(ColumnIDs.Length) = Convert.DBNull
                        End If
                    End If

                    ' if this field is cancelled, stick in some dummy value
                    If bScale Then
                        If e.Row.Item(ColumnIDs.Scale) IsNot Convert.DBNull Then
                            If (Val(e.Row.Item(ColumnIDs.Scale)) < 0) OrElse (Not IsNumeric(e.Row.Item(ColumnIDs.Scale))) Then
                                e.Row.Item(ColumnIDs.Scale) = 4
                            End If
                        Else
                            e.Row.Item(ColumnIDs.Scale) = 4

                        End If
                    Else ' Clear the scale if not required by the datatype
                        If Not IsDBNull(e.Row.Item(ColumnIDs.Scale)) Then
                            e.Row.Item(ColumnIDs.Scale) = Convert.DBNull
                        End If
                    End If

                ' Clearing the key does not restore AllowNulls.
                Case e.Column Is moTable.Columns(ColumnIDs.PrimaryKey)
                    ' a primary key column can't allow nulls
                    If CBool(e.ProposedValue) Then
                        e.Row.Item(ColumnIDs.AllowNulls) = False
                    End If
            End Select

            ' set the column's real GUID
            If e.Row.Item(ColumnIDs.GUID) Is DBNull.Value Then
                e.Row.Item(ColumnIDs.GUID) = Guid.NewGuid.ToString
            End If

        Catch Ex As Exception
            ShowError(Ex, "")
        End Try

    End Sub

    Private Sub pAddCustomDataTableStyle(ByVal vsName As String)
        ' build a set of grid columns for the changed table

        ' kill all the older columns
        Me.Columns.Clear()

        ' make custom columns that are each set up correctly
        ' add the name column

        Dim oCol As DataGridViewTextBoxColumn
        Dim oDBTypeCol As DataGridDBType
        Dim oBool As DataGridViewCheckBoxColumn

        oCol = New DataGridViewTextBoxColumn
        With oCol
            .HeaderText = "Name"
            .Name = "ColumnName"
            .Width = 80
            .DataPropertyName = "ColumnName"
        End With
        Me.Columns.Add(oCol)

        ' add the data type listbox
        oDBTypeCol = New DataGridDBType
        With oDBTypeCol
            .DataPropertyName = "DataType"
            .Name = "DataType"
            .HeaderText = "Type"
            .AutoComplete = True
            Dim oCell As DataGridViewComboBoxCell = DirectCast(.CellTemplate, DataGridViewComboBoxCell)
            ' ReadOnly and ShowPrimaryKey are read only while the columns are built. Later
            ' changes take effect the next time Table is set.
            If Me.ReadOnly Then
                oCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            Else
                oCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            End If
            .Width = 80
        End With
        Me.Columns.Add(oDBTypeCol)

        ' add the size
        oCol = New DataGridViewTextBoxColumn
        With oCol
            .HeaderText = "Size"
            .Name = "Length"
            .Width = 60
            .DataPropertyName = "Length"
        End With
        Me.Columns.Add(oCol)

        ' add the precision
        oCol = New DataGridViewTextBoxColumn
        With oCol
            .HeaderText = "Scale"
            .Name = "Scale"
            .Width = 60
            .DataPropertyName = "Scale"
        End With
        Me.Columns.Add(oCol)

        ' we won't allow editing of the GUID

        ' add the null toggle
        oBool = New DataGridViewCheckBoxColumn
        With oBool
            .HeaderText = "Nulls?"
            .Width = 60
            .DataPropertyName = "AllowNulls"
            .Name = "AllowNulls"
        End With
        Me.Columns.Add(oBool)

        If Me.ShowPrimaryKey Then

            ' add the primary key toggle
            oBool = New DataGridViewCheckBoxColumn
            With oBool
                .HeaderText = "P.Key?"
                .Width = 60
                .DataPropertyName = "PrimaryKey"
                .Name = "PrimaryKey"
            End With
            Me.Columns.Add(oBool)

        End If

        If Me.Columns.Contains("GUID") Then
            Me.Columns.Item("GUID").Visible = False
        End If


    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        Try
            ' Exceptions from base painting are discarded, so they are not raised to the
            ' caller.
            MyBase.OnPaint(pe)
        Catch Ex As Exception
            Return
        End Try


    End Sub
End Class
