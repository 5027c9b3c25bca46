''' <summary>
''' Oracle import handler for the Microsoft OLE DB Provider for Oracle that refuses table import.
''' ImportTable always raises a NotSupportedException through pThrow, whose message recommends the
''' Oracle Provider for OLE DB, so its Return Nothing is never reached.
''' </summary>
Public Class ServerOLEDBMSDAORA1
    Inherits ServerOLEDBImportOracle

    <System.ComponentModel.Description("Imports the specified table from the database into the existing Dataset provided.")> _
    Public Overrides Function ImportTable(<System.ComponentModel.Description("The database connection from which to import the table")> ByVal voFromDB As System.Data.Common.DbConnection, <System.ComponentModel.Description("The name of the table to import")> ByVal voTableName As DBTable.DataTableName, <System.ComponentModel.Description("The dataset to add the imported table to")> ByVal voToDataSet As System.Data.DataSet) As System.Data.DataTable
        pThrow("Importing Tables")
        Return Nothing
    End Function
    Private Sub pThrow(ByVal vsWhat As String)
        Throw New NotSupportedException(vsWhat & " is not supported using the Microsoft OLE DB Provider for Oracle.  It is recommended that you use the Oracle Provider for OLE DB instead.")
    End Sub

End Class
