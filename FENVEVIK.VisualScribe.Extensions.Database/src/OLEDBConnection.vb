' Wraps an OLE DB connection as a script parser value and answers the script functions it
' advertises by writing details of that connection to the script output. A connection enters
' either through SetParserValue, which test-opens a connection string, or through InitFromValues,
' which takes a ready connection object. Both store it in moCon, which Generate reads and
' ObjectValue exposes. The connection is kept closed between uses and is opened only briefly when
' the server version is asked for. With Option Compare Text, string comparisons in this file
' ignore letter case.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml

Public Class OLEDBConnection
    Inherits LicencedParserBaseClass2
    Implements ISetParserValue

    Private msConStr As String = ""

    ''' <summary>
    ''' Holds the current connection, or Nothing until SetParserValue or InitFromValues supplies
    ''' one; pCheckDB treats Nothing as "not connected".
    ''' </summary>
    Private moCon As System.Data.OleDb.OleDbConnection

    ''' <summary>
    ''' Falls back to DataSource when the provider reports an empty Database, so a connection with
    ''' no database name still yields a usable name.
    ''' </summary>
    Friend Shared Function fDBName(ByVal voDB As System.Data.OleDb.OleDbConnection) As String
        If voDB.Database = "" Then
            Return voDB.DataSource
        Else
            Return voDB.Database
        End If
    End Function

    <System.ComponentModel.Description("Returns an instance of a user control that can be used to configure the Design-time Properties of the Parser.")> _
    Public Overrides Function DesignDataObject() As Object
    End Function


    <System.ComponentModel.Description("Returns an instance of a user control that can be used to display the data of the Parser.")> _
    Public Overrides Function DisplayDataObject() As Object
    End Function

    <System.ComponentModel.Description("Returns an instance of a user control that can be used to configure the Script-Building-Time Properties of the Parser.")> _
    Public Overrides Function EditDataObject() As Object
        Return New ucOLEDBEdit
    End Function

    Public Overrides Function DisplayName() As String
        Return "OLEDB DataBase Connection"
    End Function

    ''' <summary>
    ''' Appends four entries to the base list; each name here must match a Case label in Generate or
    ''' calling it ends in the Case Else error.
    ''' </summary>
    Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        FunctionName = MyBase.FunctionName(voContextTemplate)

        FunctionName.Add(New ParserFunction("DBNAME", "The name of the currently connected database"))
        FunctionName.Add(New ParserFunction("PROVIDER", "The provider name of the currently connected database"))
        FunctionName.Add(New ParserFunction("SERVERVERSION", "The version of the currently connected server"))
        FunctionName.Add(New ParserFunction("ISCONNECTED", "Returns 'true' if a connection exists"))
    End Function

    Public Overrides Sub Generate(ByVal voContextElement As Element, ByVal voContextVarDef As VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As ScriptOutput)
        ' None of these functions take arguments, so any argument is reported as a script error.
        If vcolScripts.Count > 0 Then voScript.ScriptError("Parameters not expected for '" & voContextVarDef.Name & "'")

        Try
            ' Because of Option Compare Text, a script calling "dbname" still matches "DBNAME".
            Select Case vsFunction
                Case "DBNAME"
                    pCheckDB(voContextVarDef)
                    voScript.ScriptWrite(fDBName(moCon))
                Case "PROVIDER"
                    pCheckDB(voContextVarDef)
                    voScript.ScriptWrite(moCon.Provider)
                Case "SERVERVERSION"
                    pCheckDB(voContextVarDef)
                    ' ServerVersion needs an open connection, so it is opened just for this read;
                    ' Finally closes it even if the read fails, leaving it closed as
                    ' SetParserValue left it.
                    moCon.Open()
                    Try
                        voScript.ScriptWrite(moCon.ServerVersion)
                    Catch ex As Exception
                        Throw ex
                    Finally
                        moCon.Close()
                    End Try
                Case "ISCONNECTED"
                    ' True only means a connection object is set, not that it is open; the
                    ' pCheckDB error is turned into False instead of escaping.
                    Try
                        Me.pCheckDB(voContextVarDef)
                        voScript.ScriptWrite(True)

                    Catch
                        voScript.ScriptWrite(False)

                    End Try
                Case Else
                    voScript.ScriptError("Illegal Property - " & voContextVarDef.Name & "." & vsFunction)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub pCheckDB(ByVal voVarDef As VarDefinition)
        ' Raised through Err.Raise, this surfaces as an exception that the ISCONNECTED branch
        ' catches.
        If moCon Is Nothing Then Err.Raise(vbObjectError, Description:="Database connection '" & voVarDef.Name & "' not connected")
    End Sub

    Public Overrides Function NativeType() As String
        Return "OLEDBConnection"
    End Function

    Public Overrides Sub InitFromValues(ByVal voXMLValue As XmlNode, ByVal voObject As Object)
        MyBase.InitFromValues(voXMLValue, voObject)
        ' voObject is assigned straight into the OleDbConnection field, so it must be a connection
        ' object or the assignment fails at run time.
        moCon = voObject
    End Sub

    Public Overrides Sub Init(ByVal voSourceElement As Element, ByVal voVarDef As VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
    End Sub

    <System.ComponentModel.Description("Called to set the value to a valid OLEDB Connection.")> _
    Public Sub SetParserValue(<System.ComponentModel.Description("An OLEDB connection string.")> _
                              ByVal vsInitString As String) Implements ISetParserValue.SetParserValue
        Dim loCon As System.Data.OleDb.OleDbConnection
        loCon = New System.Data.OleDb.OleDbConnection(vsInitString)
        'Open the connection here to see if it errors out:
        loCon.Open()
        ' Open throws on a bad string or an unreachable source, so moCon is replaced only after a
        ' successful test open and otherwise keeps its previous value.
        loCon.Close()
        moCon = loCon
    End Sub

    <System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As Object
        Get
            ' Returns the same connection Generate uses, or Nothing before any value has been set.
            Return moCon
        End Get
    End Property

End Class
