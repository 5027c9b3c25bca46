Imports System.ComponentModel

''' <summary>
''' Base for the per-server SQL text generators. Subclasses must supply names, data literals, field
''' syntax and table names; quoting, identifier bracketing and aggregate tokens have overridable
''' defaults here.
''' </summary>
<Description("The base class for any Implemented Database Server Type handler")> _
Public MustInherit Class DBServerGenHandler

    ''' <summary>
    '''  The type of information relating to a field
    ''' </summary>
    <Description("The type of information relating to a field")> _
    Public Enum FieldInfoType
        ''' <summary>
        ''' Return only the Field data type, and the size/precision (depending on the data type)
        ''' </summary>
        <Description("Return only the Field data type, and the size/precision (depending on the data type)")> _
        TypeAndSize

        ''' <summary>
        ''' Return the full specification of the field to be used in a CREATE TABLE statement, including default, null and identity information
        ''' </summary>
        <Description("Return the full specification of the field to be used in a CREATE TABLE statement, including default, null and identity information")> _
        CreationSyntax
    End Enum

    ''' <summary>
    ''' The type of the item required to be converted to an SQL string
    ''' </summary>
    <Description("The type of the item required to be converted to an SQL string")> _
    Public Enum ItemType
        ''' <summary>
        '''A Qualified table name
        ''' </summary>
        <Description("A Qualified table name")> _
        TableName
        ''' <summary>
        '''An Index Name
        ''' </summary>
        <Description("An Index Name")> _
        IndexName
        ''' <summary>
        '''An Constraint Name
        ''' </summary>
        <Description("An Constraint Name")> _
        ConstraintName
        ''' <summary>
        '''A Field name
        ''' </summary>
        <Description("A Field name")> _
        FieldName
    End Enum

    ''' <summary>
    ''' Returns a string representation of the specified aggregate function
    ''' </summary>
    ''' <param name="voGroupByType">The aggregate function to be converted to a string</param>
    ''' <returns>The string representation of the aggregate function</returns>
    <Description("Returns a string representation of the specified aggregate function")> _
    Protected Overridable Function GetGroupByToken( _
                <Description("The aggregate function to be converted to a string")> ByVal voGroupByType As WhereClauseInfo.Field.GroupByType _
                ) As String

        ' CountDistinct shares the Count token, and GetGroupByName adds the distinct keyword.
        ' GroupBy has no function name; GetGroupByName returns early for it and never uses this
        ' token. A value not listed here falls out of the Select and returns Nothing.
        Select Case voGroupByType
            Case WhereClauseInfo.Field.GroupByType.Avg
                Return "Avg"
            Case WhereClauseInfo.Field.GroupByType.Count
                Return "Count"
            Case WhereClauseInfo.Field.GroupByType.CountDistinct
                Return "Count"
            Case WhereClauseInfo.Field.GroupByType.First
                Return "First"
            Case WhereClauseInfo.Field.GroupByType.GroupBy
                Return ""
            Case WhereClauseInfo.Field.GroupByType.Last
                Return "Last"
            Case WhereClauseInfo.Field.GroupByType.Max
                Return "Max"
            Case WhereClauseInfo.Field.GroupByType.Min
                Return "Min"
            Case WhereClauseInfo.Field.GroupByType.StdDev
                Return "StdDev"
            Case WhereClauseInfo.Field.GroupByType.Sum
                Return "Sum"
            Case WhereClauseInfo.Field.GroupByType.Var
                Return "Var"
        End Select
    End Function

    ''' <summary>
    ''' When overridden, provides a display string description of the Database Server handler being Implemented
    ''' </summary>
    <Description("When overridden, provides a display string description of the Database Server handler being Implemented")> _
    Public MustOverride Function ServerTypeName() As String

    ''' <summary>
    ''' When overridden, provides a programmatic string description of the Database Server handler being Implemented
    ''' </summary>
    <Description("When overridden, provides a programmatic string description of the Database Server handler being Implemented")> _
    Public MustOverride Function ServerTypeProgName() As String

    ''' <summary>
    ''' When overridden, returns a string representing the data from the Column in the Data Row provided
    ''' </summary>
    <Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public MustOverride Function SQLDataString( _
                    <Description("The row containing the required item of data")> ByVal voDataRow As DataRow, _
                    <Description("The column identifying the item of Data")> ByVal voColumn As DataColumn) As String

    ''' <summary>
    ''' When overridden, returns a string value that represents the syntax used in a CREATE TABLE statement for the specified field.
    ''' </summary>
    ''' <param name="voField">The Database Field for which to provide the string representation</param>
    ''' <param name="vsDefault">A default representation</param>
    ''' <returns>The SQL formatted representation, such as 'CHAR(20) NOT NULL' for a Field of DataType String, Size 20</returns>
    <Description("When overridden, returns a string value that represents the syntax used in a CREATE TABLE statement for the specified field.")> _
    Public MustOverride Function GetFieldInfo( _
                    <Description("The Database Field for which to provide the string representation")> ByVal voField As DataColumn, _
                    <Description("A default representation")> ByVal vsDefault As String, _
                    <Description("The type of information to return about the field, such as field name, size, precision, scale.")> ByVal vnType As FieldInfoType) As String

    ''' <summary>
    ''' Returns a string representing the enclosing quotes for a string value
    ''' </summary>
    <Description("Returns a string representing the enclosing quotes for a string value")> _
    Protected Overridable Function Delimiter() As String
        ' The same string wraps text values and escapes them in SQLDataString, where each
        ' occurrence inside a value is doubled, so overriding it changes both.
        Return "'"
    End Function

    ''' <summary>
    ''' Returns the SQL representation of the name of the specified database table for the current database server.
    ''' </summary>
    ''' <param name="voTable">The specified database table</param>
    ''' <returns>The SQL formatted version of the name of the database table.</returns>
    <Description("Returns the SQL representation of the name of the specified database table for the current database server.")> _
    Public MustOverride Function GetSQLFormattedTableName( _
                    <Description("The specified database table")> ByVal voTable As DBTable.DataTableName _
                    ) As String

    ''' <summary>
    ''' Returns the SQL formatted aggregate function for the specified field
    ''' </summary>
    ''' <param name="voField">The field for which to obtain the Group by name</param>
    ''' <param name="vnGroupByType">The type of Group By/aggregate function</param>
    ''' <returns>The string representation of the aggregate function</returns>
    <Description("Returns the SQL formatted aggregate function for the specified field")> _
    Public Overridable Function GetGroupByName( _
                    <Description("The field for which to obtain the Group by name")> ByVal voField As WhereClauseInfo.ColumnInfoBase, _
                    <Description("The type of Group By/aggregate function")> ByVal vnGroupByType As WhereClauseInfo.Field.GroupByType) As String
        ' Example: Count on field "*" gives Count(*); CountDistinct on Amount of table Orders
        ' gives Count(distinct Orders.Amount); Max on a column not bound to a table wraps its
        ' FieldString text.
        Dim sField, sGroupByName As String
        Select Case vnGroupByType
            ' GroupBy returns the plain column reference at once, so sGroupByName and sField are
            ' only set on the aggregate path.
            Case WhereClauseInfo.Field.GroupByType.GroupBy
                Return psGetGroupByString(voField)
            Case Else
                sGroupByName = GetGroupByToken(vnGroupByType)
                ' The star is passed through only for the two count forms; any other aggregate
                ' over "*" is formatted like a normal field.
                If voField.EditFieldString = "*" AndAlso _
                            (vnGroupByType = WhereClauseInfo.Field.GroupByType.Count OrElse _
                                vnGroupByType = WhereClauseInfo.Field.GroupByType.CountDistinct) Then
                    sField = "*"
                ElseIf TypeOf voField Is WhereClauseInfo.ColumnInfoTableBase Then
                    Dim voTHelper As New DBTable.DataTableHelper(CType(voField, WhereClauseInfo.ColumnInfoTableBase).Table)
                    sField = GetSQLFormattedQualifiedFieldName(voTHelper, voField.FieldString(Me, False))
                Else
                    sField = voField.FieldString(Me, True)
                End If
        End Select
        If vnGroupByType = WhereClauseInfo.Field.GroupByType.CountDistinct Then
            Return sGroupByName & "(" & "distinct " & sField & ")"
        Else
            Return sGroupByName & "(" & sField & ")"
        End If

    End Function

    ''' <summary>
    ''' Formats a column the same way as the aggregate path of GetGroupByName, only without a
    ''' function around it.
    ''' </summary>
    Private Function psGetGroupByString(ByVal voField As WhereClauseInfo.ColumnInfoBase) As String

        Select Case True
            Case TypeOf voField Is WhereClauseInfo.ColumnInfoTableBase
                With CType(voField, WhereClauseInfo.ColumnInfoTableBase)
                    Return GetSQLFormattedQualifiedFieldName( _
                                New DBTable.DataTableHelper(.Table), _
                                .FieldString(Me, False))
                End With
            Case Else
                Return voField.FieldString(Me, True)
        End Select

    End Function

    ''' <summary>
    ''' Provides an sQL formated column names as it would appear in a 
    ''' CREATE INDEX xxx (ColumnName1, ColumnName2) statement.
    ''' </summary>
    ''' <param name="voColumn">The column</param>
    ''' <returns>The SQL representation of the column name.</returns>
    <Description("Provides an sQL formated column names as it would appear in a CREATE INDEX xxx (ColumnName1, ColumnName2) statement.")> _
    Public Overridable Function GetSQLFormattedIndexColumn( _
                <Description("The column")> ByRef voColumn As DataColumn) As String
        Dim sColumnName As String = voColumn.ColumnName
        GetSQLFormattedFieldName(sColumnName, ItemType.FieldName)
        Return sColumnName
    End Function

    ''' <summary>
    ''' Corrects a Field name that is not compatable with the SQL for the current database server.
    ''' </summary>
    ''' <param name="rsFieldName">The field name to be corrected</param>
    <Description("Corrects a Field name that is not compatable with the SQL for the current database server.")> _
    Public Overridable Sub GetSQLFormattedFieldName( _
                <Description("The field name to be corrected")> ByRef rsFieldName As String, ByVal vnType As ItemType)
        ' Public entry for field and index names. It defers to the protected GetSQLFormattedName,
        ' so a server can override either level.
        GetSQLFormattedName(rsFieldName, vnType)
    End Sub

    ''' <summary>
    ''' Returns the SQL representation of the qualified field name, identified by the Table / field pair
    ''' </summary>
    ''' <param name="voTable">The specified database table</param>
    ''' <param name="vsFieldName">The field name</param>
    ''' <returns>The SQL formatted version of the qualified field name.</returns>
    <Description("Returns the SQL representation of the qualified field name, identified by the Table / field pair")> _
    Public Overridable Function GetSQLFormattedQualifiedFieldName( _
                <Description("The specified database table")> ByVal voTable As DBTable.DataTableName, _
                <Description("The field name")> ByVal vsFieldName As String) As String
        ' vsFieldName is ByVal, so the in-place formatting below changes only this local copy.
        ' Example: table dbo.Orders and field "Unit Price" give dbo.Orders.[Unit Price].
        Dim sField As String = GetSQLFormattedTableName(voTable)

        GetSQLFormattedName(vsFieldName, ItemType.FieldName)

        Return sField & "." & vsFieldName

    End Function

    ''' <summary>
    ''' Corrects a Table/Field name that is not compatable with the SQL for the current database server.
    ''' </summary>
    ''' <param name="rsName">The table/field name to be corrected</param>
    ''' <remarks>The Default version of this function puts the name in square brackets if it contains spaces</remarks>
    <Description("Corrects a Table/Field name that is not compatable with the SQL for the current database server.")> _
    Protected Overridable Sub GetSQLFormattedName( _
                <Description("The table/field name to be corrected")> ByRef rsName As String, ByVal vnType As ItemType)
        ' Trimming comes first, so surrounding spaces never trigger bracketing. Only a leading
        ' bracket is checked: "[A B]" is kept as is, while "A B" becomes "[A B]". Names without
        ' inner spaces are returned trimmed but unquoted.
        rsName = rsName.Trim
        If rsName.IndexOf(" ") > -1 AndAlso _
            Not rsName.StartsWith("[") Then
            rsName = "[" & rsName & "]"
        End If
    End Sub

    ''' <summary>
    ''' Returns a string in the format (Precision, Scale), or an empty string if not applicable for the specified field
    ''' </summary>
    ''' <param name="voField">The field to be converted to an SQL string</param>
    ''' <returns>The string information about the Numeric Qualifier</returns>
    <Description("Returns a string in the format (Precision, Scale), or an empty string if not applicable for the specified field")> _
    Protected Function GetNumericQualifiers(ByVal voField As DataColumn) As String
        ' A precision of zero means the type takes no qualifier. Example: precision 10 and scale 2
        ' give "(10, 2)".
        If FieldDataType.Precision(voField) <> 0 Then
            Return "(" & FieldDataType.Precision(voField) & _
                ", " & FieldDataType.Scale(voField) & ")"
        End If
        Return ""
    End Function

    Private Function pnGetNumericValue(ByVal voValue As Object, ByVal vnDefault As Integer) As Integer
        Try
            Return CInt(voValue)
        Catch
            Return vnDefault
        End Try
    End Function

    <Description("Provides notification that a Warning condition has occurred during a particular operation")> _
    Public Event Warning(ByVal sender As Object, ByVal e As WarningEventArgs)

    ''' <summary>
    ''' Raises the Warning event
    ''' </summary>
    ''' <param name="e">Warning event Parameters</param>
    <Description("Raises the Warning event")> _
    Protected Overridable Sub OnWarning( _
                <Description("Warning event Parameters")> ByVal e As WarningEventArgs)
        ' Handlers run synchronously on the calling thread before generation continues; an
        ' override that skips the base call stops the event.
        RaiseEvent Warning(Me, e)
    End Sub

    ''' <summary>
    ''' Carries only a message text, set once in the constructor and read-only after.
    ''' </summary>
    Public Class WarningEventArgs
        Inherits EventArgs
        Private msWarning As String
        Public Sub New(ByVal vsWarningMessage As String)
            msWarning = vsWarningMessage
        End Sub
        Public ReadOnly Property WarningMessage() As String
            Get
                Return msWarning
            End Get
        End Property
    End Class

End Class
