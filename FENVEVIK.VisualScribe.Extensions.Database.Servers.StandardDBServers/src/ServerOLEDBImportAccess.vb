''' <summary>
''' Imports from Ms-Access (Jet) databases through the OLE DB schema, and generates for Ms-Access
''' syntax.
''' </summary>
<System.ComponentModel.Description("Handles OLE DB Provider Microsoft.Jet.OLEDB.4.0 and Generates for Ms-Access syntax")> _
Public Class ServerOLEDBImportAccess
    Inherits DBServerOLEDBImportHandler

    Public Overrides Function RelatedGenHandler() As DBServerGenHandler
        Return New ServerGenAccess
    End Function

    Public Overrides Function ImportServerName() As String
        Return "MS Access"
    End Function

End Class
