Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Generator.JIT

''' <summary>
''' This is the concrete handler that uses every base OLE DB behavior unchanged.
''' </summary>
Public Class DefaultDBOLEDBImportServer
    Inherits DBServerOLEDBImportHandler

#Region "Member Variables"
    Dim moRelatedGenHandler As DBServerGenHandler
#End Region

#Region "Import handler overrides"

    ''' <summary>
    ''' Returns the generation handler related to this import server
    ''' </summary>
    ''' <returns>Returns an instance of the DefaultDBGenServer class.</returns>
    Public Overrides Function RelatedGenHandler() As DBServerGenHandler
        ' The gen handler is created on first request, and the same instance is returned
        ' afterwards.
        If moRelatedGenHandler Is Nothing Then
            moRelatedGenHandler = New DefaultDBGenServer
        End If
        Return moRelatedGenHandler
    End Function

#End Region

#Region "Extension Specific"

    Public Overrides Function ImportServerName() As String
        ' This is the display name of this handler.
        Return "Default OLEDB Handler"
    End Function

#End Region

End Class
