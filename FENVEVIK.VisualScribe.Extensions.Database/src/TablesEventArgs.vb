' Event data that carries an array of table names; the constructor stores the given array, and
' TableNames returns that same array.
Option Explicit On
Option Strict On

Public Class TablesEventArgs
    Inherits EventArgs

    Private msTableNames As DBTable.DataTableName()

    Public Sub New(varyTableNames As DBTable.DataTableName())
        msTableNames = varyTableNames
    End Sub

    Public ReadOnly Property TableNames As DBTable.DataTableName()
        Get
            Return msTableNames
        End Get
    End Property
End Class
