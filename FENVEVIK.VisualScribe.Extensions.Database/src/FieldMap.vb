' Exposes a database field-mapping property to the script-template engine. Init or InitFromValues
' must run first: either one sets moInfo, which holds the mapped column pairs and the left and
' right table sets, and loads the type-name lookup. Generate then turns each template function
' name into output text. Whole-map functions such as the lists, ALLFIELDSMAPPED and NOFIELDSMAPPED
' are answered in one pass over the map. MAPPEDFIELDS runs its single inner script once per pair
' and keeps the current pair and its zero-based index in fields, where the LFIELD./RFIELD. tokens
' and FIELDISFIRST/FIELDISLAST read them. Option Compare Text makes all the name, prefix and
' suffix comparisons below case-insensitive.
Option Compare Text

Imports System.ComponentModel 'Added for Attribute based property/method description.
Imports FENVEVIK.VisualScribe.Engine

<Description("Parser class for 'DataBase Table Field Mapping' data type.")>
Public Class FieldMap
	Inherits DalnoRexParser

#Region " DESIGN TIME (IDE) Interface Methods "
	'Return an object containing the User Controls for the Design-time/IDE interface
	Public Overrides Function DesignDataObject() As Object
		' A new design control is built on every call, so callers never share one instance.
		Return New ucFieldMapDesignControl() 'My ucFieldMapDesignControl
	End Function

	'Return an object (form) containing the display text/values for the IDE interface
	Public Overrides Function DisplayDataObject() As Object
	End Function

	'Present the name and details of the Element and/or Parser to the IDE interface
	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "DataBase Table Field Mapping"
	End Function

	'Allow editing of the Element or Parser data attached to the specified VarDefinition and Element
	Public Overrides Function EditDataObject() As Object
		' As with the design control, each edit request gets a fresh ucFieldMap.
		Return New ucFieldMap
	End Function
#End Region

#Region " ScriptTemplate Generation Interface Methods "
	'Return the Help Context string if you wish to provide help information for your Extension Parser
	Public Overrides Function HelpOverviewContext() As String
		Return HelpFileSuffix("map")
	End Function

	'Specify the class name for your Extension Parser
	<Description("Gets the unique programmatic name of the Parser.")> _
	Public Overrides Function NativeType() As String
		' This is the programmatic type name of the parser, separate from the user-readable
		' DisplayName.
		Return "DBFieldMap"
	End Function

       'Initialise the Parser of a particular Property (of a particular Element), based on Input+Custom+Calculated Data
       <Description("Initialises the Parser from Element Property Data.")> _
       Public Overrides Sub Init( _
        <Description("The Element of which the Parser represents a Property.")> _
        ByVal voSourceElement As Engine.Element, _
        <Description("The Property represented by this Parser.")> _
        ByVal voVarDef As Engine.VarDefinition)

           ' The base class is initialised first, and then the map data is built from the same
           ' element and property.
           MyBase.Init(voSourceElement, voVarDef)

           ' moInfo must be set before Generate runs, because nearly every branch there reads
           ' moInfo.Map, moInfo.Tables or moInfo.GenerateFor.
           moInfo = New FieldMapInfo(voSourceElement, voVarDef)
           ' The type-name lookup is loaded here and in InitFromValues. The TYPE token
           ' relies on it.
           mcolTypes = DataGridDBType.GetTypeNames()
       End Sub

       'Raise events to allow user defined Parsers to calculate their own data whilst processing a ScriptTemplate Push
       <Description("Initialises the Parser from calculated Data.")> _
       Public Overrides Sub InitFromValues( _
        <Description("The custom object defined by this Parser.")> _
        ByVal voObject As Engine.ParserValueObject)

           MyBase.InitFromValues(voObject)
           ' The value object is assigned straight to a FieldMapInfo field, so at run time it must
           ' actually be a FieldMapInfo or the implicit conversion throws.
           moInfo = voObject
           mcolTypes = DataGridDBType.GetTypeNames()

       End Sub

       ''' <summary>
       ''' Holds the map state that both ObjectValue and Generate read; it stays Nothing until Init
       ''' or InitFromValues has run.
       ''' </summary>
       Private moInfo As FieldMapInfo
       <Description("Gets the object that represents the data of the Parser.")> _
       Public Overrides ReadOnly Property ObjectValue() As Engine.ParserValueObject
           Get
               Return moInfo
           End Get
       End Property

       'List the functions implemented by the parser 
       <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
       Public Overrides Function FunctionName( _
        <Description("Provides a Script Template context to allow dynamic functions.")> _
        Optional ByVal voContextTemplate As Engine.ScriptTemplate = Nothing) As Collection

           ' The base parser's functions are kept, and this parser's own names are appended after
           ' them.
           Dim col As Collection = MyBase.FunctionName(voContextTemplate)

           col.Add(New Engine.ParserFunction("MAPPEDFIELDS", "Loops through each mapped Field pair"))

           col.Add(New Engine.ParserFunction("LFIELD.LIST", "Comma seperated list of fields from the left"))
           col.Add(New Engine.ParserFunction("LFIELD.LISTQUALIFIED", "Comma seperated list of fully qualified fields from the left"))
           col.Add(New Engine.ParserFunction("LFIELD.LISTNOTMAPPED", "Comma seperated list of the fields from the left not used in the mapping"))
           col.Add(New Engine.ParserFunction("LFIELD.LISTNOTMAPPEDQUALIFIED", "Comma seperated list of the fully qualified fields from the left not used in the mapping"))
           ' The per-field tokens from here on are all "LFIELD." or "RFIELD." plus a token;
           ' pDoFieldToken strips that 7-character prefix, so a new token needs a matching Case
           ' there.
           col.Add(New Engine.ParserFunction("LFIELD.NAME", "The name of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.NAMEQUALIFIED", "The qualified name of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.NAMERAW", "The raw name of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.TABLENAME", "The name of the Table of Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.TYPE", "The datatype of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.TYPEDEF", "The datatype definition of the field on the left, for the current Database Type"))
           col.Add(New Engine.ParserFunction("LFIELD.FIELDDEF", "The full field definition of the field on the left, as used in a CREATE TABLE statement"))
           col.Add(New Engine.ParserFunction("LFIELD.HASSIZE", "'True' if the Field on the left has a size associated with it"))
           col.Add(New Engine.ParserFunction("LFIELD.SIZE", "The size of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.NULLS", "'True' if nulls are allowed in the data of the Field on the left"))
           col.Add(New Engine.ParserFunction("LFIELD.ALLFIELDSMAPPED", "'True' if all fields in the left table are used in the mapping"))

           col.Add(New Engine.ParserFunction("RFIELD.LIST", "Comma seperated list of fields from the right"))
           col.Add(New Engine.ParserFunction("RFIELD.LISTQUALIFIED", "Comma seperated list of fully qualified fields from the right"))
           col.Add(New Engine.ParserFunction("RFIELD.LISTNOTMAPPED", "Comma seperated list of the fully qualified fields from the right not used in the mapping"))
           col.Add(New Engine.ParserFunction("RFIELD.LISTNOTMAPPEDQUALIFIED", "Comma seperated list of the fully qualified fields from the right not used in the mapping"))
           col.Add(New Engine.ParserFunction("RFIELD.NAME", "The name of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.NAMEQUALIFIED", "The qualified name of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.NAMERAW", "The raw name of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.TABLENAME", "The name of the Table of Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.TYPE", "The datatype of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.TYPEDEF", "The datatype definition of the field on the right, for the current Database Type"))
           col.Add(New Engine.ParserFunction("RFIELD.FIELDDEF", "The full field definition of the field on the right, as used in a CREATE TABLE statement"))
           col.Add(New Engine.ParserFunction("RFIELD.HASSIZE", "'True' if the Field on the right has a size associated with it"))
           col.Add(New Engine.ParserFunction("RFIELD.SIZE", "The size of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.NULLS", "'True' if nulls are allowed in the data of the Field on the right"))
           col.Add(New Engine.ParserFunction("RFIELD.ALLFIELDSMAPPED", "'True' if all fields in the right table are used in the mapping"))

           ' FIELDISLAST, FIELDISFIRST and the per-field tokens are valid only inside a
           ' MAPPEDFIELDS loop.
           col.Add(New Engine.ParserFunction("FIELDISLAST", "'True' if the current field pair is the last in the mapping"))
           col.Add(New Engine.ParserFunction("FIELDISFIRST", "'True' if the current field pair is the first in the mapping"))

           col.Add(New Engine.ParserFunction("NOFIELDSMAPPED", "'True' if no fields have been mapped."))

           Return col
       End Function

	'Spit out the Script for the relevant function, generating the scripts contained in the XMLNodes of the colContents collection where appropriate
       <Description("Generates the Output Script for a single function.")> _
       Public Overrides Sub Generate( _
           <Description("The context in which the Generation is to take place.")> _
           ByVal voContextElement As Engine.Element, _
           <Description("The Property or Node that identifies the current Parser.")> _
           ByVal voContextVarDef As Engine.VarDefinition, _
           <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> _
           ByVal vsFunction As String, _
           <Description("The collection of XMLNodes that represent inner scripts of the function.")> _
           ByVal vcolScripts As Collection, _
           <Description("The target Output Script.")> _
           ByVal voScript As Engine.ScriptOutput)

           ' The missing map is reported before dispatch, because most branches below enumerate or
           ' count moInfo.Map.
           If moInfo.Map Is Nothing Then
               voScript.ScriptError("Field Mapping not present")
           End If

           '**********************************************************************
           moInfo.GenerateFor.SetWarningScript(voScript)
           '**********************************************************************

           Try

               ' Function names match here without regard to case because of Option Compare Text,
               ' so "lfield.list" picks the same branch as "LFIELD.LIST".
               Select Case vsFunction

                   Case "LFIELD.LIST", "RFIELD.LIST", "LFIELD.LISTQUALIFIED", "RFIELD.LISTQUALIFIED"
                       'CSV of fields names in this table, qualified where requested
                       Dim lsList As String = ""
                       ' The side comes from the first letter; for example, "RFIELD.LISTQUALIFIED"
                       ' gives lbLeft False and, from its last 9 characters, lbQualified True.
                       Dim lbLeft As Boolean = (Left(vsFunction, 1) = "L")
                       Dim lbQualified As Boolean = (Right(vsFunction, 9) = "QUALIFIED")
                       Dim lsName As String

                       Dim ldsTables As DataSet = moInfo.Tables(lbLeft)
                       ' Names come out in map order, one per pair, so a column mapped twice is
                       ' listed twice; an empty map writes an empty string.
                       For Each item As FieldMapInfo.FieldMapItem In moInfo.Map
                           ' GetColumn resolves the pair's column for the chosen side against that
                           ' side's tables, which gives both its table and its name.
                           With item.GetColumn(lbLeft, ldsTables)
                               Dim lDth As New DBTable.DataTableHelper(.Table)
                               lsName = .ColumnName
                               If lbQualified Then
                                   lsName = moInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(lDth, lsName)
                               Else
                                   ' No return value is taken from this call; lsName is appended
                                   ' below exactly as it stands after the call.
                                   moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsName, DBServerGenHandler.ItemType.FieldName)
                               End If
                               ' The separator is added only once the list is non-empty; for
                               ' example, "A" then "B" gives "A, B".
                               lsList += IIf(lsList = "", "", ", ") & lsName
                           End With
                       Next
                       voScript.ScriptWrite(lsList)

                   Case "LFIELD.LISTNOTMAPPED", "RFIELD.LISTNOTMAPPED", "LFIELD.LISTNOTMAPPEDQUALIFIED", "RFIELD.LISTNOTMAPPEDQUALIFIED"
                       'CSV of fields NOT involved in the map
                       Dim lbLeft As Boolean = (Left(vsFunction, 1) = "L")
                       Dim lsList As String = ""
                       ' Keyed by each mapped column's QualFieldName, this collection acts as a
                       ' set for the membership test below.
                       Dim lcolMapped As New Collection
                       Dim lbQualified As Boolean = (Right(vsFunction, 9) = "QUALIFIED")
                       Dim ldsTables As DataSet = moInfo.Tables(lbLeft)
                       Dim item As FieldMapInfo.FieldMapItem
                       For Each item In moInfo.Map
                           ' IIf evaluates both arguments, so LHSCol and RHSCol are both read even
                           ' though only one is kept.
                           Dim lcol As FieldMapInfo.FieldMapColumn = IIf(lbLeft, item.LHSCol, item.RHSCol)
                           Try
                               ' Adding a key that is already present throws; the exception is
                               ' swallowed, so a column mapped more than once is recorded once.
                               lcolMapped.Add(item, lcol.QualFieldName)
                           Catch ex As System.Exception
                           End Try
                       Next

                       Dim ldt As DataTable
                       Dim lDth As DBTable.DataTableHelper
                       Dim lsTableName As String
                       ' Every column of every table on the chosen side is visited in dataset
                       ' order.
                       For Each ldt In ldsTables.Tables
                           lDth = New DBTable.DataTableHelper(ldt)
                           lsTableName = moInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(lDth)

                           For Each ldc As DataColumn In ldt.Columns
                               Dim lqf As String
                               Try
                                   ' A successful lookup means the column is mapped and is
                                   ' skipped. Collection keys ignore case, and a missing key
                                   ' throws, so the Catch block below is the path that lists an
                                   ' unmapped column; for example, table Orders and column Id give
                                   ' the key "Orders.Id".
                                   item = CType(lcolMapped(ldt.TableName & "." & ldc.ColumnName), FieldMapInfo.FieldMapItem)
                               Catch ex As System.Exception
                                   lqf = ldc.ColumnName
                                   If lbQualified Then
                                       lqf = moInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(lDth, lqf)
                                   Else
                                       moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lqf, DBServerGenHandler.ItemType.FieldName)
                                   End If
                                   lsList += IIf(lsList = "", "", ", ") & lqf
                               End Try
                           Next
                       Next
                       voScript.ScriptWrite(lsList)

                   ' Only counts are compared: each distinct mapped column on the side is counted
                   ' once, against the total number of columns on that side.
                   Case "LFIELD.ALLFIELDSMAPPED", "RFIELD.ALLFIELDSMAPPED"
                       Dim lbLeft As Boolean = (Left(vsFunction, 1) = "L")
                       Dim ldsTables As DataSet = moInfo.Tables(lbLeft)
                       Dim lnColCount As Integer = 0
                       Dim lcol As New Collection
                       For Each lmi As FieldMapInfo.FieldMapItem In moInfo.Map
                           Try
                               ' As in the not-mapped list, a duplicate key is dropped, so two
                               ' pairs that share one left column add only 1 to lcol.Count.
                               lcol.Add(lmi, IIf(lbLeft, _
                                   lmi.LHSCol.QualFieldName, lmi.RHSCol.QualFieldName()))
                           Catch
                           End Try
                       Next

                       Dim mdt As DataTable
                       For Each mdt In ldsTables.Tables
                           lnColCount += mdt.Columns.Count
                       Next
                       ' For example, tables with 3 and 2 columns give 5; five pairs with distinct
                       ' columns write True, but if one column is used twice lcol.Count is 4 and
                       ' False is written.
                       voScript.ScriptWrite(lnColCount = lcol.Count)

                   Case "NOFIELDSMAPPED"
                       voScript.ScriptWrite(moInfo.Map.Count = 0)

                   Case "MAPPEDFIELDS"
                       ' The loop body is the single inner script; the Collection is 1-based, so
                       ' it is read as vcolScripts(1).
                       If vcolScripts.Count <> 1 Then
                           voScript.ScriptError(vsFunction & " must contain exactly one parameter")
                       End If

                       ' The outer loop's pair and index are saved, so a nested MAPPEDFIELDS can
                       ' reuse the same fields and the Finally block can restore them.
                       Dim mcurItem As FieldMapInfo.FieldMapItem = moCurMapItem
                       Dim mnField As Integer = mnCurField
                       Try
                           mnCurField = 0
                           ' Any warning held on the map is written once, before the first pair is
                           ' generated.
                           If moInfo.Map.Warning <> "" Then voScript.ScriptWrite(moInfo.Map.Warning)
                           ' The field moInfo-backed moCurMapItem is itself the loop variable, so
                           ' tokens reached while the inner script is generated see the current
                           ' pair.
                           For Each moCurMapItem In moInfo.Map
                               voContextElement.GenerateScript(vcolScripts(1))
                               ' The index is raised after each pair is generated, so the first
                               ' pair is seen as 0.
                               mnCurField += 1
                           Next
                       Catch ex As System.Exception
                           LogAndThrow(ex)
                       Finally
                           ' After the outermost loop ends, this restores Nothing, so per-field
                           ' tokens used outside a loop are rejected again by pErrorIfNotLooping.
                           moCurMapItem = mcurItem
                           mnCurField = mnField
                       End Try

                   Case "FIELDISLAST"
                       pErrorIfNotLooping(vsFunction)
                       ' With 3 pairs the indices are 0, 1 and 2, so only the pair at index 2
                       ' writes True.
                       voScript.ScriptWrite(mnCurField = moInfo.Map.Count - 1)

                   Case "FIELDISFIRST"
                       pErrorIfNotLooping(vsFunction)
                       voScript.ScriptWrite(mnCurField = 0)

                   Case Else
                       ' Any name not handled above that starts with L or R goes to the per-field
                       ' tokens, so the base Generate never receives such a name from here; only
                       ' other names fall through to it.
                       Select Case Left(vsFunction, 1)
                           Case "L"
                               pErrorIfNotLooping(vsFunction)
                               pDoFieldToken(voScript, vsFunction, True, voContextVarDef)

                           Case "R"
                               pErrorIfNotLooping(vsFunction)
                               pDoFieldToken(voScript, vsFunction, False, voContextVarDef)

                           Case Else
                               MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
                       End Select

               End Select
           Catch ex As System.Exception
               LogAndThrow(ex)
               '**********************************************************************
           Finally
               ' SetWarningScript runs before the Try and is undone here in Finally, so the
               ' warning target is reset even when a branch throws.
               moInfo.GenerateFor.ResetWarningScript()
               '**********************************************************************
           End Try

       End Sub

       ''' <summary>
       ''' Err.Raise throws, and inside Generate that exception goes to the outer Catch and
       ''' LogAndThrow.
       ''' </summary>
       Private Sub pErrorIfNotLooping(ByVal vsFunction As String)
           If moCurMapItem Is Nothing Then
               Err.Raise(vbObjectError, , "Unable to calculate ." & vsFunction & " function. This function can only be used inside a .MAPPEDFIELDS loop")
           End If
       End Sub

       ''' <summary>
       ''' Maps a .NET type's full name, for example "System.Int32" from DataType.ToString(), to the
       ''' name written by TYPE; looking up a key that is not in the Collection throws.
       ''' </summary>
       Private mcolTypes As Collection

       ''' <summary>
       ''' Holds the zero-based index of the pair being generated by MAPPEDFIELDS; FIELDISFIRST and
       ''' FIELDISLAST compare against it.
       ''' </summary>
       Private mnCurField As Integer
       ''' <summary>
       ''' Stays Nothing outside a MAPPEDFIELDS loop; pErrorIfNotLooping uses that to reject
       ''' per-field tokens.
       ''' </summary>
       Private moCurMapItem As FieldMapInfo.FieldMapItem
       Private Sub pDoFieldToken(ByVal voScript As Engine.ScriptOutput, ByVal vsFunction As String, ByVal vbLeft As Boolean, ByVal voContextVarDef As Engine.VarDefinition)
           ' Strips the 7-character "LFIELD." or "RFIELD." prefix; for example, "RFIELD.TYPEDEF"
           ' gives "TYPEDEF".
           Dim lsToken As String = vsFunction.Substring(7)
           Dim ldsTable As DataSet = moInfo.Tables(vbLeft)
           ' IIf evaluates both sides here too, so moCurMapItem must be set, which the
           ' pErrorIfNotLooping call before each use makes sure of.
           Dim lcol As FieldMapInfo.FieldMapColumn = IIf(vbLeft, moCurMapItem.LHSCol, moCurMapItem.RHSCol)
           ' GetColumn gives Nothing when the mapped field cannot be found in the source tables,
           ' and that case is reported next.
           Dim ldc As DataColumn = lcol.GetColumn()

           If ldc Is Nothing Then
               voScript.ScriptError("Unable to calculate " & voContextVarDef.Name & "." & vsFunction & " - Field '" & lcol.ColumnName & "' not present in the source table(s)")
           End If

           ' Token matching ignores case under Option Compare Text.
           Select Case lsToken

               Case "NAME"
                   Dim fld As String = ldc.ColumnName
                   ' As in the lists, fld is written exactly as it stands after the formatting
                   ' call, with no return value used.
                   moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(fld, DBServerGenHandler.ItemType.FieldName)
                   voScript.ScriptWrite(fld)

               Case "NAMEQUALIFIED"
                   Dim fld As String = ldc.ColumnName
                   ' The qualified name is built from the column's own table, not from the side's
                   ' whole dataset.
                   Dim mdth As New DBTable.DataTableHelper(ldc.Table)
                   voScript.ScriptWrite(moInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(mdth, fld))

               Case "NAMERAW"
                   ' Writes the column name exactly as stored, with no server-specific formatting.
                   voScript.ScriptWrite(ldc.ColumnName)

               Case "TABLENAME"
                   Dim mdth As New DBTable.DataTableHelper(ldc.Table)
                   voScript.ScriptWrite(moInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(mdth))

               Case "TYPE"
                   voScript.ScriptWrite(mcolTypes(ldc.DataType.ToString()))

               Case "TYPEDEF"
                   ' The type and size text depends on the target database, as resolved by
                   ' GenerateFor.
                   voScript.ScriptWrite(moInfo.GenerateFor.GetFieldInfo(ldc, DBServerGenHandler.FieldInfoType.TypeAndSize))

               Case "FIELDDEF"
                   Dim fld As String = ldc.ColumnName
                   moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(fld, DBServerGenHandler.ItemType.FieldName)
                   ' The formatted name and the creation syntax are joined by a single space,
                   ' giving one column line of a CREATE TABLE statement.
                   fld += " " & moInfo.GenerateFor.GetFieldInfo(ldc, DBServerGenHandler.FieldInfoType.CreationSyntax)
                   voScript.ScriptWrite(fld)

               Case "HASSIZE"
                   voScript.ScriptWrite(FieldDataType.RequiresLength(ldc.DataType.ToString()))

               Case "SIZE"
                   ' A type with no length issues a warning instead of an error, and nothing is
                   ' written for the token.
                   If FieldDataType.RequiresLength(ldc.DataType.ToString()) = False Then
                       voScript.Warning("Field length not available for field '" & ldc.ColumnName & "'")
                   Else
                       voScript.ScriptWrite(FieldDataType.ColumnSize(ldc))
                   End If

               Case "NULLS"
                   ' Writes the column's AllowDBNull flag as a Boolean.
                   voScript.ScriptWrite(ldc.AllowDBNull)

               Case Else
                   ' An unknown suffix, for example "LFIELD.WIDTH", lands here with the property
                   ' name prefixed to the message.
                   voScript.ScriptError("Unrecognised token " & voContextVarDef.Name & "." & vsFunction)

           End Select

       End Sub

#End Region

#Region " Property Designer Interface Methods "
       'Standardised function to return the required Design-time Settings class to allow reuse of data in Grammar and Design Time Settings
       <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
       Public Overrides Function DesignTimeSettings( _
           <Description("The specified Property definition")> _
           ByVal voPropertyVarDef As Engine.VarDefinition) As Engine.DesignTimeSettings
           ' Each call builds new settings bound to the given property definition.
           Return New FieldMapDesignTimeSettings(voPropertyVarDef)
       End Function
#End Region

   End Class
