Option Compare Text

Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.WhereClause
Imports System.ComponentModel

'********************
'** KNOWN PROBLEMS **
'********************
' If smalldatetime column is bigger than the range, SQL Server (Not .NET!!) returns 1970-01-01 00:00
' In SQL server DateTime is earlier than that.
' In .NET, Datetime is only supported in the range 0100-01-01 00:00:00.000 to 9999-12-31 23:59:59.997

<Description("Handles Generation for SQL-Server syntax")> _
Public Class ServerGenSQLServer

	Inherits DBServerGenHandler


	''' <summary>
	''' Reserved words in SQL Server
	''' </summary>
	''' <value></value>
	''' <returns>a list of reserved words for SQL Server.</returns>
	''' <remarks>
	'''  <seealso cref="GetSQLFormattedName">GetSQLFormattedName</seealso>
	''' </remarks>
	Private Shared mcolReservedWords As Collection

	''' <summary>
	''' Any one of these characters forces brackets. Space and underscore are included, so
	''' My_Col becomes [My_Col].
	''' </summary>
	Private Shared mchBadChars() As Char = "`~!@#$%^&()-_=+\|[{]};:'"",<.>/? ".ToCharArray

	''' <summary>
	''' Built once on first use and shared by every instance afterwards.
	''' </summary>
	Private Shared Function pcReserved() As Collection
		If mcolReservedWords Is Nothing Then
			Dim col As New Collection
			pAddCol(col, "ENCRYPTION")
			pAddCol(col, "ORDER")
			pAddCol(col, "ADD")
			pAddCol(col, "END")
			pAddCol(col, "OUTER")
			pAddCol(col, "ALL")
			pAddCol(col, "ERRLVL")
			pAddCol(col, "OVER")
			pAddCol(col, "ALTER")
			pAddCol(col, "ESCAPE")
			pAddCol(col, "PERCENT")
			pAddCol(col, "AND")
			pAddCol(col, "EXCEPT")
			pAddCol(col, "PLAN")
			pAddCol(col, "ANY")
			pAddCol(col, "EXEC")
			pAddCol(col, "PRECISION")
			pAddCol(col, "AS")
			pAddCol(col, "EXECUTE")
			pAddCol(col, "PRIMARY")
			pAddCol(col, "ASC")
			pAddCol(col, "EXISTS")
			pAddCol(col, "PRINT")
			pAddCol(col, "AUTHORIZATION")
			pAddCol(col, "EXIT")
			pAddCol(col, "PROC")
			pAddCol(col, "AVG")
			pAddCol(col, "EXPRESSION")
			pAddCol(col, "PROCEDURE")
			pAddCol(col, "BACKUP")
			pAddCol(col, "FETCH")
			pAddCol(col, "PUBLIC")
			pAddCol(col, "BEGIN")
			pAddCol(col, "RAISERROR")
			pAddCol(col, "BETWEEN")
			pAddCol(col, "FILLFACTOR")
			pAddCol(col, "READ")
			pAddCol(col, "BREAK")
			pAddCol(col, "FOR")
			pAddCol(col, "READTEXT")
			pAddCol(col, "BROWSE")
			pAddCol(col, "FOREIGN")
			pAddCol(col, "RECONFIGURE")
			pAddCol(col, "BULK")
			pAddCol(col, "FREETEXT")
			pAddCol(col, "REFERENCES")
			pAddCol(col, "BY")
			pAddCol(col, "FREETEXTTABLE")
			pAddCol(col, "REPLICATION")
			pAddCol(col, "CASCADE")
			pAddCol(col, "FROM")
			pAddCol(col, "RESTORE")
			pAddCol(col, "CASE")
			pAddCol(col, "FULL")
			pAddCol(col, "CHECK")
			pAddCol(col, "FUNCTION")
			pAddCol(col, "RETURN")
			pAddCol(col, "CHECKPOINT")
			pAddCol(col, "GOTO")
			pAddCol(col, "REVOKE")
			pAddCol(col, "CLOSE")
			pAddCol(col, "GRANT")
			pAddCol(col, "RIGHT")
			pAddCol(col, "CLUSTERED")
			pAddCol(col, "GROUP")
			pAddCol(col, "ROLLBACK")
			pAddCol(col, "COALESCE")
			pAddCol(col, "HAVING")
			pAddCol(col, "ROWCOUNT")
			pAddCol(col, "COLLATE")
			pAddCol(col, "HOLDLOCK")
			pAddCol(col, "ROWGUIDCOL")
			pAddCol(col, "COLUMN")
			pAddCol(col, "IDENTITY")
			pAddCol(col, "RULE")
			pAddCol(col, "COMMIT")
			pAddCol(col, "IDENTITY_INSERT")
			pAddCol(col, "SAVE")
			pAddCol(col, "COMPUTE")
			pAddCol(col, "IDENTITYCOL")
			pAddCol(col, "SCHEMA")
			pAddCol(col, "CONSTRAINT")
			pAddCol(col, "IF")
			pAddCol(col, "SELECT")
			pAddCol(col, "CONTAINS")
			pAddCol(col, "IN")
			pAddCol(col, "SESSION_USER")
			pAddCol(col, "CONTAINSTABLE")
			pAddCol(col, "INDEX")
			pAddCol(col, "SET")
			pAddCol(col, "CONTINUE")
			pAddCol(col, "INNER")
			pAddCol(col, "SETUSER")
			pAddCol(col, "CONVERT")
			pAddCol(col, "INSERT")
			pAddCol(col, "SHUTDOWN")
			pAddCol(col, "COUNT")
			pAddCol(col, "INTERSECT")
			pAddCol(col, "SOME")
			pAddCol(col, "CREATE")
			pAddCol(col, "INTO")
			pAddCol(col, "STATISTICS")
			pAddCol(col, "CROSS")
			pAddCol(col, "IS")
			pAddCol(col, "SUM")
			pAddCol(col, "CURRENT")
			pAddCol(col, "JOIN")
			pAddCol(col, "SYSTEM_USER")
			pAddCol(col, "CURRENT_DATE")
			pAddCol(col, "KEY")
			pAddCol(col, "TABLE")
			pAddCol(col, "CURRENT_TIME")
			pAddCol(col, "KILL")
			pAddCol(col, "TEXTSIZE")
			pAddCol(col, "CURRENT_TIMESTAMP")
			pAddCol(col, "LEFT")
			pAddCol(col, "THEN")
			pAddCol(col, "CURRENT_USER")
			pAddCol(col, "LIKE")
			pAddCol(col, "TO")
			pAddCol(col, "CURSOR")
			pAddCol(col, "LINENO")
			pAddCol(col, "TOP")
			pAddCol(col, "DATABASE")
			pAddCol(col, "LOAD")
			pAddCol(col, "TRAN")
			pAddCol(col, "DATABASEPASSWORD")
			pAddCol(col, "MAX")
			pAddCol(col, "TRANSACTION")
			pAddCol(col, "DATEADD")
			pAddCol(col, "MIN")
			pAddCol(col, "TRIGGER")
			pAddCol(col, "DATEDIFF")
			pAddCol(col, "NATIONAL")
			pAddCol(col, "TRUNCATE")
			pAddCol(col, "DATENAME")
			pAddCol(col, "NOCHECK")
			pAddCol(col, "TSEQUAL")
			pAddCol(col, "DATEPART")
			pAddCol(col, "NONCLUSTERED")
			pAddCol(col, "UNION")
			pAddCol(col, "DBCC")
			pAddCol(col, "NOT")
			pAddCol(col, "UNIQUE")
			pAddCol(col, "WHERE")
			pAddCol(col, "DEALLOCATE")
			pAddCol(col, "NULL")
			pAddCol(col, "UPDATE")
			pAddCol(col, "DECLARE")
			pAddCol(col, "NULLIF")
			pAddCol(col, "UPDATETEXT")
			pAddCol(col, "DEFAULT")
			pAddCol(col, "OF")
			pAddCol(col, "USE")
			pAddCol(col, "DELETE")
			pAddCol(col, "OFF")
			pAddCol(col, "USER")
			pAddCol(col, "DENY")
			pAddCol(col, "OFFSETS")
			pAddCol(col, "VALUES")
			pAddCol(col, "DESC")
			pAddCol(col, "ON")
			pAddCol(col, "VARYING")
			pAddCol(col, "DISK")
			pAddCol(col, "OPEN")
			pAddCol(col, "VIEW")
			pAddCol(col, "DISTINCT")
			pAddCol(col, "OPENDATASOURCE")
			pAddCol(col, "WAITFOR")
			pAddCol(col, "DISTRIBUTED")
			pAddCol(col, "OPENQUERY")
			pAddCol(col, "WHEN")
			pAddCol(col, "DOUBLE")
			pAddCol(col, "OPENROWSET")
			pAddCol(col, "DROP")
			pAddCol(col, "OPENXML")
			pAddCol(col, "WHILE")
			pAddCol(col, "DUMP")
			pAddCol(col, "OPTION")
			pAddCol(col, "WITH")
			pAddCol(col, "ELSE")
			pAddCol(col, "OR")
			pAddCol(col, "WRITETEXT")
			pAddCol(col, "PIPE")

			pAddCol(col, "DESCRIPTION")
			mcolReservedWords = col
		End If
		Return mcolReservedWords
	End Function

	Private Shared Sub pAddCol(ByVal vcol As Collection, ByVal vsWord As String)
		' The word is also the key, and Collection.Add throws on a duplicate key. A word must
		' not be listed twice, or building the list fails on first use.
		vcol.Add(vsWord, vsWord)
	End Sub

	''' <summary>
	''' Returns the native datatype name of a given field.
	''' </summary>
	''' <param name="voField">CustomField object to process</param>
	''' <param name="vsDefault">Default is the suggested datatype that should be returned.  This may be overriden or used directly</param>
	''' <param name="vnType">Specifies whether you want the basic type info, full datatype (with defaults), or just the defaults.</param>
	''' <returns>String repesenting fields datatype.</returns>
	''' <remarks>Should be overriden for each different DBMS that is supported and may be enhanced by each DBMS Specific class</remarks>
	Public Overrides Function GetFieldInfo(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vnType As DBServerGenHandler.FieldInfoType) As String
		' Types with no case below, such as Integer and Short, return the caller's suggested
		' type unchanged.
		Dim lsType As String
		lsType = vsDefault

		' This will only set the base type.  In some cases it will
		' also set the best-guess value.  It cannot fill in any
		' default values for fields.
		Select Case voField.DataType.ToString()
			Case GetType(String).ToString
				' The importer sets OriginalType to "sql_variant" together with the 2147483645
				' marker, so this is checked before any size test.
				If FieldDataType.OriginalType(voField, Me) = "sql_variant" Then
					Return "sql_variant"
				End If
				' These sizes are markers set by the importers' CorrectType, not real lengths:
				' Integer.MaxValue - 1 (2147483646) means xml and Integer.MaxValue - 2
				' (2147483645) means sql_variant. Keep both sides in step.
				If FieldDataType.ColumnSize(voField) = Integer.MaxValue Then
					Return "ntext"
				ElseIf FieldDataType.ColumnSize(voField) = Integer.MaxValue - 1 Then
					Return "xml"
				ElseIf FieldDataType.ColumnSize(voField) = Integer.MaxValue - 2 Then
					Return "sql_variant"
				ElseIf FieldDataType.ColumnSize(voField) > 8000 Then
					lsType = "text"
				Else
					' Sizes 1 to 8000 keep their length, so 50 gives varchar(50). A size of 0
					' means unlimited and gives varchar(max).
					lsType = "varchar"

					If FieldDataType.ColumnSize(voField) = 0 Then
						lsType &= "(max)"

					Else
						lsType &= "(" & FieldDataType.ColumnSize(voField) & ")"
					End If
				End If
			Case GetType(Boolean).ToString
				lsType = "bit"
			Case GetType(Double).ToString
				lsType = "float"
			Case GetType(Long).ToString, GetType(Long).ToString
				' Another Note for the import from RDBMS to SQL Server.
				' It might be best not to set the lsType here at all
				' and not do an automatic import
				lsType = "bigint"
			Case GetType(TimeSpan).ToString
				lsType = "DateTime"   'Normal Import
			Case GetType(Guid).ToString
				lsType = "uniqueidentifier"
			' smallint holds the full 0 to 255 range of a .NET Byte.
			Case GetType(Byte).ToString()
				lsType = "smallint"
			Case GetType(Decimal).ToString
				lsType = "numeric"

				' The bounds are strict, so a precision of exactly 38 or a scale of exactly 28
				' skips these clamps. For example, precision 40 with scale 30 gives
				' numeric(38, 28), and precision 40 with scale 10 gives numeric(38, 10).
				If FieldDataType.Precision(voField) > 38 And FieldDataType.Scale(voField) > 28 Then
					lsType &= "(38, 28)"
					OnWarning(New WarningEventArgs("A numeric datatype in SQL Server cannot have a size > 38 or a scale > 28.  Size changed to 38.  Scale changed to 28."))
				ElseIf FieldDataType.Precision(voField) > 38 And FieldDataType.Scale(voField) < 28 Then
					lsType &= "(38, " & FieldDataType.Scale(voField) & ")"
					OnWarning(New WarningEventArgs("A numeric datatype in SQL Server cannot have a size > 38.  Size changed to 38."))
				ElseIf FieldDataType.Precision(voField) < 38 And FieldDataType.Scale(voField) > 28 Then
					lsType &= "(" & FieldDataType.Precision(voField) & ", 28)"
					OnWarning(New WarningEventArgs("A numeric datatype in SQL Server cannot have a scale > 28.  Scale changed to 28."))
				ElseIf FieldDataType.Precision(voField) = 19 AndAlso FieldDataType.Scale(voField) = 4 Then
					lsType = "money"
				ElseIf FieldDataType.Precision(voField) = 10 AndAlso FieldDataType.Scale(voField) = 4 Then
					lsType = "smallmoney"
				Else
					lsType &= GetNumericQualifiers(voField)
				End If
			Case GetType(UInt64).ToString()
				OnWarning(New WarningEventArgs("Datatype 'unsignedlongint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'int'"))
				lsType = "int"
			Case GetType(UInt32).ToString()
				OnWarning(New WarningEventArgs("Datatype 'unsignedint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'int'"))
				lsType = "int"
			Case GetType(Single).ToString
				lsType = "real"
			' Over 8000 bytes gives Image, and 0 gives varbinary(max). Any other size is
			' appended to the suggested type, so "varbinary" with 16 gives varbinary(16).
			Case GetType(Byte()).ToString
				If FieldDataType.ColumnSize(voField) > 8000 Then
					lsType = "Image"
				ElseIf FieldDataType.ColumnSize(voField) = 0 Then
					lsType = "varbinary"
					lsType &= "(max)"

				Else
					lsType &= "(" & FieldDataType.ColumnSize(voField) & ")"
				End If
			Case GetType(DateTime).ToString()
				' 6 is the importer's smalldatetime marker. Any other DateTime keeps the
				' suggested type.
				If FieldDataType.ColumnSize(voField) = 6 Then
					lsType = "smalldatetime"
				End If
		End Select
		' Only the full form adds IDENTITY, NOT NULL and DEFAULT, in that order. For example,
		' seed 1 and step 1 on a non-null int give "int IDENTITY(1,1) NOT NULL". The default
		' value is appended verbatim, so it must already be SQL text.
		If vnType = FieldInfoType.CreationSyntax Then
			' Deal with defaults etc.
			If voField.AutoIncrement Then
				lsType &= " IDENTITY(" & voField.AutoIncrementSeed & "," & voField.AutoIncrementStep & ")"
			End If
			If Not voField.AllowDBNull Then
				lsType &= " NOT NULL"
			End If
			If FieldDataType.DefaultValue(voField) <> "" Then
				lsType &= " DEFAULT " & FieldDataType.DefaultValue(voField)
			End If
		End If
		Return lsType
	End Function


	''' <summary>
	''' The conventional name for the database server type.  For some, this is the
	''' same as the <see cref="ServerTypeProgName">program name</see>.  For others,
	''' like Oracle, the program name (Oracle) is more specific than the conventional
	''' name (Oracle Server).
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks>
	''' Used for user interface and general conversation relating to this
	''' database server.</remarks>
	Public Overrides Function ServerTypeName() As String
		Return "SQL Server"
	End Function

	''' <summary>
	''' The name to be used in program code to represent this database server type.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks>Should be polymorphically overiden in all classes derived from the
	''' base <see cref="DBServerGenHandler">DBServerGenHandler</see></remarks>
	Public Overrides Function ServerTypeProgName() As String
		Return "SQLServer"
	End Function


	''' <summary>
	''' Returns the SQL representation of a DataRow field
	''' </summary>
	''' <param name="voRow">DataRow of value</param>
	''' <param name="voCol">DataField containing value.</param>
	''' <returns>String containing SQL Representation of the value.</returns>
	''' <remarks>Correctly quotes and formats the value for use in SQL Statements</remarks>
	<Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
	Public Overrides Function SQLDataString( _
	 <Description("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, _
	  <Description("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String


		Dim lvData As Object
		Dim qt As String = "'"

		lvData = voRow(voCol)

		' DBNull is handled before the type switch, so every type, binary included, yields
		' unquoted null.
		If IsDBNull(lvData) Then
			Return "null"
		End If


		Dim dtTemp As Date

		Select Case voCol.DataType.ToString
			' After the warning this falls through to the final Return, so binary data comes
			' back as an empty string.
			Case GetType(Byte()).ToString
				Me.OnWarning(New DBServerGenHandler.WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))

			Case GetType(Boolean).ToString
				' bit columns take 1 and 0 rather than true and false.
				Return IIf(CBool(lvData), "1", "0")

			Case GetType(Date).ToString, GetType(TimeSpan).ToString
				If TypeOf lvData Is TimeSpan Then
					dtTemp = Date.MinValue.Add(DirectCast(lvData, TimeSpan))
					Return qt & Format(dtTemp, "HH:mm:ss") & qt
				End If
				dtTemp = CDate(lvData)
				' A value at midnight is written as a date only. Otherwise the fractional
				' seconds are dropped, so 14:30:15.250 is written as 14:30:15.
				If dtTemp.TimeOfDay.Equals(TimeSpan.Zero) Then
					Return qt & Format(dtTemp, "yyyy-MM-dd") & qt
				Else
					Return qt & Format(dtTemp, "yyyy-MM-dd HH:mm:ss") & qt
				End If


			Case GetType(Integer).ToString, _
				GetType(Long).ToString, _
				GetType(Short).ToString, _
				GetType(Byte).ToString, _
				GetType(Decimal).ToString, _
				GetType(Double).ToString, _
				GetType(UInt64).ToString, _
				GetType(UInt32).ToString, _
				GetType(Single).ToString

				Return Convert.ToString(lvData, System.Globalization.CultureInfo.InvariantCulture)

			Case GetType(Guid).ToString
				Return qt & lvData.ToString & qt

			Case Else
				' Embedded single quotes are doubled, so it's becomes 'it''s'.
				Return qt & Replace(lvData.ToString, qt, qt & qt) & qt

		End Select


		Return ""

	End Function

	''' <summary>
	''' Overriden to prevent 'DEV' and 'VAR' Statistical group bys
	''' </summary>
	''' <param name="voGroupByType"></param>
	''' <returns></returns>
	''' <remarks>
	''' <para>Returns the SQL Syntax representation of the grouped by type.</para>
	''' </remarks>
	Protected Overrides Function GetGroupByToken(ByVal voGroupByType As WhereClauseInfo.Field.GroupByType) As String
		' StdDev maps to StDev. VAR throws, and the message names it by the base class
		' token.
		Select Case voGroupByType
			Case WhereClauseInfo.Field.GroupByType.StdDev
				Return "StDev"
			Case WhereClauseInfo.Field.GroupByType.VAR
				Throw New ApplicationException("'" & MyBase.GetGroupByToken(voGroupByType) & "' is not available for " & Me.ServerTypeName)
			Case Else
				Return MyBase.GetGroupByToken(voGroupByType)
		End Select

	End Function

	Private Shared Function pbIsReservedWord(ByVal vsWord As String) As Boolean
		Try
			' Lookup by key throws when the word is absent, and that exception is the only
			' "not reserved" signal. The word is upper-cased first, and the list holds only
			' upper-case words.
			Dim s As String = pcReserved.Item(vsWord.ToUpper)
		Catch ex As Exception
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Converts a Table/Field name into a SQL compatable name.
	''' </summary>
	''' <param name="rsName">Name to convert and return</param>
	''' <param name="vnType">Is this a table name or a field name?</param>
	''' <remarks>
	''' <para>Names containing spaces, punctuation or special characters, names starting
	''' with a number and reserved words are enclosed in square brackets.</para>
	''' </remarks>
	<Description("Corrects a Table/Field name that is not compatable with the SQL for the current database server.")> _
	Protected Overrides Sub GetSQLFormattedName( _
	   <Description("The table/field name to be corrected")> ByRef rsName As String _
	   , ByVal vnType As DBServerGenHandler.ItemType _
	   )
		fGetSQLFormattedName(rsName, vnType)
	End Sub

	Friend Shared Sub fGetSQLFormattedName( _
	   <Description("The table/field name to be corrected")> ByRef rsName As String _
	   , ByVal vnType As DBServerGenHandler.ItemType _
	   )
		' SQL Server Has little to no reason to change the name.


		rsName = rsName.Trim()

		' If the name is already enclosed in square brackets, then do not modify the name
		If rsName.StartsWith("[") And rsName.EndsWith("]") Then
			' Do nothing
		Else
			' "*" is left alone so that SELECT * and Table.* still work.
			If rsName = "*" Then
				' Do nothing
			ElseIf rsName.IndexOfAny(mchBadChars) = -1 AndAlso Not (rsName.Length > 0 AndAlso Char.IsNumber(rsName.Chars(0))) AndAlso Not pbIsReservedWord(rsName) Then
				' Do nothing
			Else
				' A closing bracket inside the name is doubled, so a]b becomes [a]]b]. Names
				' starting with a digit, such as 2ndQtr, become [2ndQtr].
				rsName = "[" & rsName.Replace("]", "]]") & "]"
			End If
		End If
	End Sub

	''' <summary>
	''' Specifies how to correctly generate the SQL name of the specified table
	''' </summary>
	''' <param name="voTable">Specifies the table for which to create the SQL name.</param>
	''' <returns>A string that represents the SQL name of the specified table</returns>
	''' <remarks>This function is primarily used to in resolving the name of tables
	''' when writing the FROM clause of a SQL Select statement.</remarks>
	<Description("Returns the SQL representation of the name of the specified database table for the current database server.")> _
	Public Overrides Function GetSQLFormattedTableName( _
	 <Description("The specified database table")> ByVal voTable As DBTable.DataTableName _
	  ) As String

		Return fGetSQLFormattedTableName(voTable)
	End Function

	Friend Shared Function fGetSQLFormattedTableName( _
	 <Description("The specified database table")> ByVal voTable As DBTable.DataTableName _
	  ) As String

		Dim lsDBName As String
		Dim lsOwner As String
		Dim lsTableName As String


		lsDBName = voTable.DBName
		' Each part is bracketed separately, so a database and owner both given produce [My
		' DB].dbo.Orders.
		If lsDBName <> "" Then
			fGetSQLFormattedName(lsDBName, ItemType.TableName)
			lsDBName &= "."
		End If

		lsOwner = voTable.Owner
		' Once a database name is present, the owner and its dot are always written. An empty
		' owner therefore gives Sales..Orders.
		If lsOwner <> "" OrElse lsDBName <> "" Then
			fGetSQLFormattedName(lsOwner, ItemType.TableName)
			lsOwner &= "."
			lsDBName &= lsOwner
		End If

		lsTableName = voTable.TableName
		fGetSQLFormattedName(lsTableName, ItemType.TableName)

		Return lsDBName & lsTableName

	End Function


End Class


Public Class ServerOLEDBImportSQLServer2005
	Inherits DBServerOLEDBImportHandler

	''' <summary>
	''' Corrects import types as needed by the system
	''' </summary>
	''' <param name="roType">Type of field as originally returned from schema</param>
	''' <param name="rnPrecision">Precision of field as originally reported by the schema data table</param>
	''' <param name="rnScale">Scale of field as originally reported by the schema data table</param>
	''' <param name="rnColSize">Size of field as originally reported by the schema data table</param>
	''' <param name="voSchemaRow">Datarow of schema information relating to the field being analized</param>
	''' <param name="rsOrigType">The orginal type of the field being analyzed</param>
	''' <remarks>
	''' <para>This is not needed by editions of VisualScribe prior to 1.1</para>
	''' </remarks>
	Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As DataRow)
		' Select Case True runs only the first matching case. A timestamp recast to DateTime
		' above does not also pass through the DateTime coercion in this call.
		Select Case True
			Case roType Is GetType(Decimal)
				' An unreported scale of 255 becomes 4. A precision of 19 then maps to money
				' in GetFieldInfo, and a precision of 10 to smallmoney.
				If rnScale = 255 Then
					rnScale = 4
				End If
			Case roType Is GetType(Byte())
				If rnColSize = 8 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
					' Timestamp field type... (8 bytes)
					' Treat this the same as a DateTime type (for now, until DBCS gets implemented
					' (conversion of datetime to long)
					roType = GetType(DateTime)
				End If
			Case roType Is GetType(DateTime) 'Datetime Coersion.
				' Size and precision both 16 becomes 6, which GetFieldInfo emits as
				' smalldatetime. Every other DateTime is forced to 16, so 6 is only ever
				' produced here.
				If rnColSize = 16 And rnPrecision = 16 Then
					rnColSize = 6
				Else
					rnColSize = 16
				End If
			Case roType Is GetType(Object)
				If rnColSize = -1 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
					' This is the one of the maximum size field types. (xml, varchar(max), nvarchar(max), varbinary(max)
					' Recast this field to a string (for now, until DBCS gets implemented
					' (conversion of binary to long)
					roType = GetType(String)
					' 2147483646 is Integer.MaxValue - 1, which
					' ServerGenSQLServer.GetFieldInfo turns into "xml".
					rnColSize = 2147483646
				ElseIf rnColSize = 16 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
					' Is this a sql_variant field?
					' Treat this the same as a string type (for now, until DBCS gets implemented
					' (conversion of binary to long)
					roType = GetType(String)
					' 2147483645 is Integer.MaxValue - 2, which GetFieldInfo reads as
					' sql_variant, together with the original type set below.
					rnColSize = 2147483645
					rsOrigType = "sql_variant"
				End If

		End Select


		' Is this longer than 256?
		If roType Is GetType(String) AndAlso CBool(voSchemaRow("IsLong")) AndAlso CBool(voSchemaRow("ProviderType") = 202) Then
			'This is a fix for SQL2005 XML field Type
			roType = GetType(String)
			rnColSize = -1
			rnPrecision = 255
			rnScale = 255
			rnColSize = 2147483646
		End If

	End Sub

	<Description("Returns a list of existing views in the specified database as a string array of view names.")> _
	Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
		Return ServerOLEDBImportSQLServer2005.RemoveSystemTables(MyBase.ExistingViews(voFromDB))
	End Function

	Friend Shared Function RemoveSystemTables(ByVal voNames As DBTable.DataTableName()) As DBTable.DataTableName()
		Dim al As New ArrayList
		For Each name As DBTable.DataTableName In voNames
			' Select Case follows Option Compare Text, so SYS and Information_Schema are
			' dropped as well.
			Select Case name.Owner
				' The empty cases skip the name; only the Case Else adds it.
				Case "sys"
				Case "INFORMATION_SCHEMA"
				Case Else
					al.Add(name)
			End Select
		Next
		' Passing the element type makes ToArray build a typed array, which DirectCast needs.
		Return DirectCast(al.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
	End Function

	Public Overrides Function RelatedGenHandler() As DBServerGenHandler
		Return New ServerGenSQLServer
	End Function

	Public Overrides Function ImportServerName() As String
		Return "SQL Server 2005"
	End Function

	Public Overrides Function DBConnectionName(ByVal voDBConnection As System.Data.Common.DbConnection, ByVal vbForDisplay As Boolean) As String
		Dim lsName As String
		lsName = MyBase.DBConnectionName(voDBConnection, vbForDisplay)
		If vbForDisplay Then
			' The display form is DataSource\Database; the plain name is returned otherwise.
			Dim ds As String = Me.DatabaseInfo(voDBConnection).DataSource
			lsName = ds & "\" & lsName
		End If
		Return lsName
	End Function
End Class

Public Class ServerODBCImportSQLServer2005
	Inherits ServerODBCImportSQLServer

	Public Overrides Function ImportServerName() As String
		Return "SQL Server 2005 ODBC Importer"
	End Function

	<Description("Returns a list of existing views in the specified database as a string array of view names.")> _
	Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
		Return ServerOLEDBImportSQLServer2005.RemoveSystemTables(MyBase.ExistingViews(voFromDB))
	End Function

	Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As DataRow)
		' The base correction runs first, and the xml check then overrides its result. Under
		' Option Compare Text the TYPE_NAME match ignores case.
		MyBase.CorrectType(roType, rnPrecision, rnScale, rnColSize, rsOrigType, voSchemaRow)
		If roType Is GetType(String) AndAlso voSchemaRow("TYPE_NAME") = "xml" Then
			'This is a fix for SQL2005 XML field Type
			roType = GetType(String)
			rnColSize = -1
			rnPrecision = 255
			rnScale = 255
			rnColSize = 2147483646
		End If
	End Sub

End Class
