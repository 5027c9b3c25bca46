Imports System.ComponentModel
Imports System.IO
Imports System.Xml

''' <summary>
''' Creates the database server handlers registered in SETTINGS/SERVERTYPES of
''' DalnoRexSettings.xml (beside this DLL): GENERATE entries keyed by server type, OLEDBIMPORT
''' entries keyed by OLE DB provider, ODBCIMPORT entries keyed by ODBC driver. Each entry names its
''' handler Class and the Assembly file (beside this DLL) holding it; an entry without Assembly
''' takes the one given on SERVERTYPES. The file is read once and kept until ClearCachedXMLFile.
''' </summary>
<Description("Provides the Database Server Type handlers registered for this module")> _
Public Class DBServerHandlerManager

    Private Shared moXML As XmlDocument

    Private moGen As DBServerHandlerCollection
    Private moOLEDB As DBServerHandlerCollection
    Private moODBC As DBServerHandlerCollection

    <Description("Handler objects keyed by name (not case sensitive), in the order registered. A missing key gives Nothing.")> _
    Public Class DBServerHandlerCollection
        Inherits System.Collections.Specialized.OrderedDictionary

        Friend Sub New(ByVal vsEntry As String)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            Dim loTypes As XmlNode = poSettings().SelectSingleNode("SETTINGS/SERVERTYPES")
            If loTypes Is Nothing Then Exit Sub
            For Each loEntry As XmlNode In loTypes.SelectNodes(vsEntry)
                Dim lsFile As String = GetAttribute(loEntry, "Assembly")
                If lsFile = "" Then lsFile = GetAttribute(loTypes, "Assembly")
                Dim loAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(psDirectory(), lsFile))
                Add(GetAttribute(loEntry, "Name"), Activator.CreateInstance(loAssembly.GetType(GetAttribute(loEntry, "Class"), True)))
            Next
        End Sub
    End Class

    <Description("Drops the cached settings file, so the next instance reads the current one.")> _
    Public Shared Sub ClearCachedXMLFile()
        moXML = Nothing
    End Sub

    Private Shared Function psDirectory() As String
        Return Path.GetDirectoryName(GetType(DBServerHandlerManager).Assembly.Location)
    End Function

    Private Shared Function poSettings() As XmlDocument
        If moXML Is Nothing Then
            Dim loXML As New XmlDocument
            loXML.Load(psDirectory() & "\DalnoRexSettings.xml")
            moXML = loXML
        End If
        Return moXML
    End Function

    <Description("Returns the generation handlers, keyed by Database Server Type.")> _
    Public Function GenServerTypes() As DBServerHandlerCollection
        If moGen Is Nothing Then moGen = New DBServerHandlerCollection("GENERATE")
        Return moGen
    End Function

    <Description("Returns the OLE DB import handlers, keyed by OLE DB Provider.")> _
    Public Function OLEDBImportServerTypes() As DBServerHandlerCollection
        If moOLEDB Is Nothing Then moOLEDB = New DBServerHandlerCollection("OLEDBIMPORT")
        Return moOLEDB
    End Function

    <Description("Returns the ODBC import handlers, keyed by ODBC Driver.")> _
    Public Function ODBCImportServerTypes() As DBServerHandlerCollection
        If moODBC Is Nothing Then moODBC = New DBServerHandlerCollection("ODBCIMPORT")
        Return moODBC
    End Function

    <Description("Returns the generation handler used for a server type with no handler of its own.")> _
    Public Function DefaultGenServerType() As DBServerGenHandler
        Return New DefaultDBGenServer
    End Function

    <Description("Returns the import handler used for an OLE DB Provider with no handler of its own.")> _
    Public Function NullOLEDBImportServerType() As DBServerImportHandler
        Return New DefaultDBOLEDBImportServer
    End Function

    <Description("Returns the import handler used for an ODBC Driver with no handler of its own.")> _
    Public Function NullODBCImportServerType() As DBServerImportHandler
        Return New DefaultDBODBCImportServer
    End Function

End Class
