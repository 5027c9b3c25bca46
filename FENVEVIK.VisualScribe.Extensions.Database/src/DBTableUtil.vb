' Returns a schema copy of a table that keeps only the columns whose names are keys in the given
' collection. The copy is made with Clone, which carries columns and constraints but no rows. When
' a column cannot be dropped because a unique or primary-key constraint includes it, those
' constraints are removed first. For example, take columns ID, Name and Code with the key on ID
' and collection keys "Name" and "Code". The key constraint is dropped and ID is removed, leaving
' Name and Code.
Option Compare Text
Option Explicit On
Option Strict On

Friend Class DBTableUtil

    Public Shared Function RemoveUnselectedColumns(ByVal vcolListItems As Collection, ByVal voOrigTable As DataTable) As DataTable

        Dim loDS As New DataSet()
        Dim loNewTable As DataTable = voOrigTable.Clone()
        Dim loColumn As DataColumn
        Dim loOrigColumn As DataColumn
        Dim loItem As Object = Nothing
        Dim loEx As Exception
        loDS.Tables.Add(loNewTable)

        ' Loops over the original table's columns, so removing columns from the copy does not
        ' change the collection being walked.
        For Each loColumn In voOrigTable.Columns
            Try
                ' The item is reset each time, so a match from an earlier column does not carry
                ' over when the lookup throws.
                loItem = Nothing
                ' Collection.Item throws for a missing key; the empty Catch turns that into "not
                ' selected".
                loItem = vcolListItems.Item(loColumn.ColumnName)
            Catch loEx
                'nothing to do here...
            End Try

            If loItem Is Nothing Then
                loOrigColumn = loNewTable.Columns.Item(loColumn.ColumnName)
                If loNewTable.Columns.CanRemove(loOrigColumn) Then
                    loNewTable.Columns.Remove(loOrigColumn)
                Else
                    Dim colConstraints As New Collection()
                    Dim loConstraint As UniqueConstraint

                    'first, get a list of constraints that includes the column...
                    For Each objConstraint As Constraint In loNewTable.Constraints
                        If TypeOf objConstraint Is UniqueConstraint Then
                            loConstraint = (CType(objConstraint, UniqueConstraint))
                            For Each loCol As DataColumn In loConstraint.Columns
                                If loCol Is loOrigColumn Then
                                    colConstraints.Add(objConstraint)
                                    Exit For
                                End If
                            Next loCol
                            loConstraint = Nothing
                        End If
                    Next objConstraint

                    'second, remove the column from the constraints list, and the constraints
                    '   from the table...
                    For Each objConstraint As UniqueConstraint In colConstraints
                        ' The primary key is cleared first so that the table's PrimaryKey setting
                        ' no longer refers to the constraint being removed.
                        If objConstraint.IsPrimaryKey Then
                            loNewTable.PrimaryKey = New DataColumn() {}
                        End If
                        loNewTable.Constraints.Remove(objConstraint)
                    Next
                    ' Other dependencies, such as a foreign key or an expression column, can still
                    ' block removal. In that case an exception is thrown.
                    If loNewTable.Columns.CanRemove(loOrigColumn) Then
                        loNewTable.Columns.Remove(loOrigColumn)
                    Else
                        Throw New ApplicationException("Unable to remove column '" & loOrigColumn.ColumnName & "'")
                    End If
                End If
            End If
        Next loColumn
        Return loNewTable

    End Function


End Class
