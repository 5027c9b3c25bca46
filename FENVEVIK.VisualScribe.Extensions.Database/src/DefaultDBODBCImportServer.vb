''' <summary>
''' Default ODBC importer: it keeps all import behaviour from DBServerODBCImportHandler, creates one
''' DefaultDBGenServer on first request and reuses it as its generator, returns Nothing for foreign
''' keys, and names itself "Default ODBC Importer".
''' </summary>
Public Class DefaultDBODBCImportServer
    Inherits FENVEVIK.VisualScribe.Extensions.Database.DBServerODBCImportHandler

    Private moRelatedGenHandler As FENVEVIK.VisualScribe.Extensions.Database.DBServerGenHandler

    Public Overrides Function RelatedGenHandler() As FENVEVIK.VisualScribe.Extensions.Database.DBServerGenHandler
        If moRelatedGenHandler Is Nothing = True Then
            moRelatedGenHandler = New FENVEVIK.VisualScribe.Extensions.Database.DefaultDBGenServer
        End If
        Return moRelatedGenHandler
    End Function

    Public Overrides Function GetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()
        Return Nothing
    End Function

    Public Overrides Function ImportServerName() As String
        Return "Default ODBC Importer"
    End Function
End Class
