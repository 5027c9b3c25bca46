' Exposes a database connection as a script data type. Init builds a DBConnectionInfo value for
' the element property. When nothing is cached and the property's AutoConnect setting is on, Init
' connects to the predefined list entry for that node. Generate answers DBNAME, PROVIDER,
' CONNECTIONTYPE, SERVERVERSION and ISCONNECTED by reading that value object, which ObjectValue
' also hands out and InitFromValues can replace. The connection is opened only briefly when the
' server itself must be queried. clsImportTables copies chosen tables from a connection into a
' DataSet and gathers their foreign keys alongside; Option Compare Text makes the function names
' match regardless of case.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.Data.Common
Imports System.Data
Imports System.Drawing
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList

''' <summary>
''' The connection lives in moCon rather than in the parser itself, so every script function reads
''' the same DBConnectionInfo that ObjectValue returns and InitFromValues may swap out.
''' </summary>
<Description("Parser class for 'DataBase Connection' data type.")> _
Public Class DBConnection
    Inherits DalnoRexParser
    Implements ISetParserValue

#Region " System Type Methods "

    <Description("Returns an instance of a user control that can be used to configure the Design-time Properties of the Parser.")> _
    Public Overrides Function DesignDataObject() As Object
        Return New ucOLEDBDesign
    End Function

    <Description("Returns an instance of a user control that can be used to display the data of the Parser.")> _
    Public Overrides Function DisplayDataObject() As Object
        Return New ucOLEDBDisplay
    End Function

    <Description("Returns an instance of a user control that can be used to configure the Script-Building-Time Properties of the Parser.")> _
    Public Overrides Function EditDataObject() As Object
        Return New ucOLEDBEdit
    End Function

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "DataBase Connection"
    End Function

    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        ' Adds to the base list; CONNECTIONTYPE is handled by Generate but is not added here.
        Dim col As Collection = MyBase.FunctionName(voContextTemplate)
        col.Add(New ParserFunction("DBNAME", "The name of the currently connected database"))
        col.Add(New ParserFunction("PROVIDER", "The provider name of the currently connected database"))
        col.Add(New ParserFunction("SERVERVERSION", "The version of the currently connected server"))
        col.Add(New ParserFunction("ISCONNECTED", "Returns 'true' if a connection exists"))
        Return col
    End Function

    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, <Description("The target Output Script.")> ByVal voScript As ScriptOutput)
        ' None of these functions take inner scripts, so any supplied ones are reported as a
        ' script error naming the property.
        If vcolScripts.Count > 0 Then
            voScript.ScriptError("Parameters not expected for '" & voContextVarDef.Name & "'")
        End If
        Try
            ' Option Compare Text makes these matches case-insensitive, so a script asking for
            ' dbname selects the DBNAME branch.
            Select Case vsFunction
                Case "DBNAME"
                    pCheckDB(voContextVarDef)
                    voScript.ScriptWrite(moCon.DBDisplayName)
                Case "PROVIDER"
                    pCheckDB(voContextVarDef)
                    voScript.ScriptWrite(moCon.ProviderOrDriverName)
                Case "CONNECTIONTYPE"
                    pCheckDB(voContextVarDef)
                    voScript.ScriptWrite(moCon.ConnectionType)
                Case "SERVERVERSION"
                    pCheckDB(voContextVarDef)
                    ' ServerVersion can only be read from an open connection; the Finally closes
                    ' it again even when the read fails, leaving the connection closed as before.
                    moCon.DatabaseConnection.Open()
                    Try
                        voScript.ScriptWrite(moCon.DatabaseConnection.ServerVersion)
                    Catch ex As Exception
                        LogAndThrow(ex)
                    Finally
                        moCon.DatabaseConnection.Close()
                    End Try
                ' pCheckDB throws when no connection is set; that exception is caught here and
                ' written as the text False, while a set connection writes True, so this branch
                ' never reaches the outer handler for a missing connection.
                Case "ISCONNECTED"
                    Try
                        pCheckDB(voContextVarDef)
                        voScript.ScriptWrite(CStr(True))
                    Catch
                        voScript.ScriptWrite(CStr(False))
                    End Try
                Case Else
                    voScript.ScriptError("Illegal Property - " & voContextVarDef.Name & "." & vsFunction)
            End Select
        Catch ex As Exception
            ' Failures from every branch, including pCheckDB's missing-connection exception, are
            ' handed to LogAndThrow.
            LogAndThrow(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Guards each function that needs a connection object; the message names the property given by
    ''' voVarDef.
    ''' </summary>
    Private Sub pCheckDB(ByVal voVarDef As VarDefinition)
        If moCon.DatabaseConnection Is Nothing Then
            Throw New ApplicationException("Database connection '" & voVarDef.Name & "' not connected")
        End If
    End Sub

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("db")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "OLEDBConnection"
    End Function

    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' Adopts the supplied value object as the connection state; anything that is not a
        ' DBConnectionInfo makes the CType cast throw InvalidCastException.
        moCon = CType(voObject, DBConnectionInfo)
    End Sub

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
        ' The new value object restores any connection already cached for this property, so
        ' auto-connect below is only needed when nothing was cached.
        moCon = New DBConnectionInfo(voSourceElement, voVarDef)
        Try
            If moCon.DatabaseConnection Is Nothing Then
                Dim oDesign As DBConnectionDesignTimeSettings = CType(voVarDef.DesignTimeSettings, DBConnectionDesignTimeSettings)
                If oDesign.AutoConnect Then
                    ' The shared connection list maps the property's node to a predefined entry;
                    ' no entry leaves the property unconnected.
                    Dim oConnectionItem As DBConnectionItem = moCon.ConnectionList.ConnectionForNode(voSourceElement.Node(voVarDef.Name, voVarDef.DefType))
                    If Not oConnectionItem Is Nothing Then
                        ' Assigning through DatabaseConnection opens and closes the connection
                        ' once, so an unusable connection string throws here; the empty Catch then
                        ' leaves the parser unconnected instead of failing Init.
                        moCon.DatabaseConnection = DBConnectionInfo.GetConnection(oConnectionItem.ConnectionStr)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------------
    '                           Value Methods
    '
    '               Implement the following methods and property,
    '                       to expose Value Accessibility
    '----------------------------------------------------------------------------

    <Description("Called to set the value to a valid OLEDB Connection.")> _
    Public Sub SetParserValue(<Description("A connection string.")> ByVal vsInitString As String) Implements ISetParserValue.SetParserValue
        ' The connection is opened and closed to show the string works before it is stored; if
        ' that throws, the previous connection stays in place. The DatabaseConnection setter then
        ' repeats the same open-close test.
        Dim oCon As System.Data.Common.DbConnection = DBConnectionInfo.GetConnection(vsInitString)
        oCon.Open()
        oCon.Close()
        moCon.DatabaseConnection = oCon
    End Sub

#End Region '---------------------------------------------------------------------

    Private msConStr As String = ""
    ''' <summary>
    ''' Connection state shared by Generate, pCheckDB and ObjectValue; it is replaced by Init or
    ''' InitFromValues.
    ''' </summary>
    Private moCon As DBConnectionInfo

    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return moCon
        End Get
    End Property

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        ' A new settings object is built on each call, so AUTOCONNECT is read afresh from the
        ' property configuration every time.
        Return New DBConnectionDesignTimeSettings(voPropertyVarDef)
    End Function

End Class '========================================================================

Friend Class clsImportTables

    ''' <summary>
    ''' Imports the named tables in order through the server-specific handler into voTables.DataSet,
    ''' then registers each table and its foreign keys in voTables.
    ''' </summary>
    Public Shared Sub ImportTables(ByVal voDB As System.Data.Common.DbConnection, ByVal vsTableNames() As DBTable.DataTableName, ByVal voHandler As DBServerImportHandler, ByVal voTables As TablesSelectionWithFKs)
        Try
            For Each oName As DBTable.DataTableName In vsTableNames
                Try
                    voHandler.ImportTable(voDB, oName, voTables.DataSet)
                    Dim oHelper As New DBTables.DataSetHelper(voTables.DataSet)
                    Dim oTable As DataTable = oHelper.ResolveTable(oName)
                Catch ex As Exception
                    ' A failed import may leave a partly filled table behind; it is removed by its
                    ' full name so the DataSet keeps only completed tables, and a failure to
                    ' remove it is ignored.
                    If Not voTables.DataSet.Tables(oName.FullTableName) Is Nothing Then
                        Try
                            voTables.DataSet.Tables.Remove(oName.FullTableName)
                        Catch
                        End Try
                    End If
                    LogAndThrow(ex)
                End Try
                Dim oResult As DataTable = voTables.DataSet.Tables(oName.FullTableName)
                voTables.Tables.Add(oResult)
                ' Foreign keys are gathered into voTables.ForeignKeys before RemoveFKCs runs on
                ' the table; a Nothing result means the handler reported none.
                Dim oFKs() As ForeignKeyConstraint = voHandler.GetForeignKeys(voDB, oResult)
                If Not oFKs Is Nothing Then
                    For Each oFK As ForeignKeyConstraint In oFKs
                        voTables.ForeignKeys.Add(oFK)
                    Next oFK
                End If
                ' Remove FKCs!
                RemoveFKCs(oResult)
            Next oName
        Catch ex As Exception
            ' Any exception reaching this handler ends the loop, so later tables are not imported,
            ' and it is reported through ShowError rather than rethrown to the caller.
            ShowError(ex, "")
        End Try
    End Sub

End Class
