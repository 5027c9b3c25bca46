' Jet 3.51 variant of the OLE DB Access importer that reads unique keys from OLE DB schema rowsets
' and reports no foreign keys. GetUniqueConstraints lists the table's UNIQUE constraints and
' matches each one to its columns through the constraint-column-usage rowset. It then adds a
' UniqueConstraint to the DataTable for each key that has at least one matching column.
Imports System.Data.Common
Imports System.Data.OleDb

Public Class ServerTypeJet351

    Inherits ServerOLEDBImportAccess
    <System.ComponentModel.Description("Adds any unique key constraints specified in the database to the specified table.")> _
    Protected Overloads Overrides Sub GetUniqueConstraints(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As DataTable)
        Dim lcol As DataColumn
        Dim lcolKeyCols As System.Collections.ArrayList
        Dim lsKeyName As String
        Dim ltblUnique As DataTable
        Dim lvConst As UniqueConstraint
        Dim ltblSchema As DataTable
        Dim lrowConst As DataRow
        Dim lrowCols As DataRow

        ' The connection is opened here and closed in Finally, so it must be passed in closed.
        voFromDB.Open()
        ' The restrictions follow the OLE DB Table_Constraints order: the sixth filters by table
        ' name and the seventh by constraint type UNIQUE.
        Try
            'Get the database schema table that contains a list of the keys
            ltblUnique = CType(voFromDB, System.Data.OleDb.OleDbConnection).GetOleDbSchemaTable(OleDbSchemaGuid.Table_Constraints, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, voForTable.TableName, "UNIQUE"})

            For Each lrowConst In ltblUnique.Rows
                'For each unique key in the schema table, get the columns in the key
                lsKeyName = CStr(lrowConst("CONSTRAINT_NAME"))
                ' The column-usage rowset is fetched unfiltered for each constraint and narrowed
                ' below by constraint name and table name.
                ltblSchema = CType(voFromDB, System.Data.OleDb.OleDbConnection).GetOleDbSchemaTable(OleDbSchemaGuid.Constraint_Column_Usage, New Object() {})
                lcolKeyCols = New ArrayList
                If ltblSchema.Rows.Count > 0 Then
                    For Each lrowCols In ltblSchema.Rows
                        If lrowCols("CONSTRAINT_NAME") = lsKeyName AndAlso lrowCols("TABLE_NAME") = voForTable.TableName Then
                            ' Columns.Item returns Nothing for a name the DataTable lacks, so such
                            ' columns are left out of the key.
                            lcol = voForTable.Columns.Item(lrowCols("COLUMN_NAME"))
                            If Not lcol Is Nothing Then lcolKeyCols.Add(lcol)
                        End If
                    Next
                    ' A key with none of its columns in the DataTable adds no constraint.
                    If lcolKeyCols.Count = 0 Then Continue For
                    'Add a unique constraint for the table schema
                    lvConst = New UniqueConstraint(lsKeyName, CType(lcolKeyCols.ToArray(GetType(DataColumn)), DataColumn()))
                    ' A DataException here skips only this key, and the loop goes on to the next
                    ' one.
                    Try
                        voForTable.Constraints.Add(lvConst)
                    Catch lexDup As DataException
                        'Constraint already exists
                    End Try
                End If
            Next lrowConst
        Catch lexErr As Exception
            Throw lexErr
        Finally
            voFromDB.Close()
        End Try
    End Sub
    <System.ComponentModel.Description("Not supported for Jet 3.51.")> _
    Public Overrides Function GetForeignKeys(<System.ComponentModel.Description("The database connection from which to provide the foreign keys")> ByVal voFromDB As System.Data.Common.DbConnection, <System.ComponentModel.Description("The database table for which we require the foreign keys")> ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()
        ' Returns an empty array rather than Nothing, so callers can loop over the result without
        ' a null check.
        Return New ForeignKeyConstraint() {}
    End Function
End Class
