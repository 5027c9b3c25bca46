' Maps ADO.NET column types to Access column type names and renders row values as SQL literals,
' overriding hooks of DBServerHandler. CorrectType adjusts schema-reported precision and scale.
' GetFieldType chooses a type name from a column's data type, and from the size, precision and
' scale that the base class reports. SQLDataString formats one cell of a row. When a type or value
' can't be expressed exactly, OnWarning is raised and a nearby type or an empty string is returned
' instead of an exception.
Option Explicit On
Option Strict On
Option Compare Text
Imports System.Data
Imports System.ComponentModel

<DescriptionAttribute("Handles OLE DB Provider Microsoft.Jet.OLEDB.4.0 and Generates for Ms-Access syntax")> _
Public Class ServerTypeAccess
    Inherits DBServerHandler

#Region "Public Methods"

    Public Overrides Sub CorrectType(ByRef roType As Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer)
        ' Access seems to return a scale of 255 for numeric columns with precision specified
        ' The truth of the matter is that the ReturnedScale is not defined by  the Schema, but is sometimes set to 0xff which
        '   COULD mean that the returned scale should be ignored.
        If roType Is GetType(Decimal) AndAlso rnScale = &HFF Then rnScale = 4
    End Sub

    'Returns the name of the Column Datatype
    Public Overrides Function GetFieldType(voField As DataColumn, vsDefault As String, vbFullDef As Boolean) As String
        ' Any data type not matched below returns this default name unchanged.
        Dim vsType As String = vsDefault    ' Asume no change
        Select Case voField.DataType.ToString
            Case GetType(String).ToString
                ' A size of &H1FFFFFFE or more gives memo, and a size from 255 up to that gives
                ' longtext; a size of 50 gives text, or text(50) when vbFullDef is set.
                Select Case ColumnSize(voField)
                    Case Is >= &H1FFFFFFE : vsType = "memo"
                    Case Is >= &HFF : vsType = "longtext"
                    Case Else
                        vsType = "text"
                        If vbFullDef Then vsType &= "(" & ColumnSize(voField) & ")"
                End Select
            Case GetType(Boolean).ToString : vsType = "bit"
            Case GetType(Double).ToString : vsType = "float"
            Case GetType(Long).ToString, GetType(Short).ToString : vsType = "number"
            Case GetType(Integer).ToString : vsType = "number"
            Case GetType(TimeSpan).ToString, GetType(Date).ToString : vsType = "DateTime"
            Case GetType(Guid).ToString : vsType = "guid"
            Case GetType(Byte).ToString : vsType = "byte"
            Case GetType(Decimal).ToString
                ' Only precision 19 with scale 4 yields money; any other decimal becomes plain
                ' numeric, and its qualifiers are reported in a warning because none are emitted.
                If Precision(voField) = 19 And Scale(voField) = 4 Then
                    vsType = "money"
                Else
                    vsType = "numeric"
                    OnWarning(New WarningEventArgs("Unable to specify Precision and Scale " & GetNumericQualifiers(voField) & " for this field in MS-Access"))
                End If
            ' Both unsigned types become number, and each raises a warning.
            Case GetType(System.UInt64).ToString
                OnWarning(New WarningEventArgs("Datatype 'unsignedlongint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'number'"))
                vsType = "number"
            Case GetType(System.UInt32).ToString
                OnWarning(New WarningEventArgs("Datatype 'unsignedint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'number'"))
                vsType = "number"
            Case GetType(Single).ToString : vsType = "real"
            Case GetType(Byte()).ToString
                ' Arrays of 511 bytes or more become longbinary; smaller ones keep the default
                ' name, with the size appended when vbFullDef is set.
                If ColumnSize(voField) >= &H1FF Then
                    vsType = "longbinary"
                ElseIf vbFullDef Then
                    vsType &= "(" & ColumnSize(voField) & ")"
                End If
        End Select
        Return vsType
    End Function

    Public Overrides Function ServerTypeName() As String
        Return "Access"
    End Function

    <DescriptionAttribute("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString( _
                    <DescriptionAttribute("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, _
                    <DescriptionAttribute("The column identifying the item of Data")> ByVal voCol As DataColumn) As String

        Dim vsQ As String = "'"
        Dim voVal As Object = voRow(voCol)
        ' DBNull gives an unquoted null for every column type.
        If IsDBNull(voVal) Then Return "null"
        Select Case voCol.DataType.ToString
            Case GetType(Byte()).ToString
                OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
                Return ""
            Case GetType(Boolean).ToString
                ' Booleans are written as 1 or 0.
                Return CType(IIf(CType(voVal, Boolean), "1", "0"), String)
            Case GetType(Date).ToString, GetType(TimeSpan).ToString
                ' A TimeSpan uses its own text form, so 90 minutes becomes '01:30:00'.
                If TypeOf voVal Is TimeSpan Then Return vsQ & CType(voVal, TimeSpan).ToString & vsQ
                ' Dates use a fixed quoted pattern, such as '2000-01-31 13:05:00'.
                Return vsQ & Format(voVal, "yyyy-MM-dd HH:mm:ss") & vsQ
            Case GetType(Integer).ToString, GetType(Long).ToString, GetType(Short).ToString, GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, GetType(System.UInt64).ToString, GetType(System.UInt32).ToString, GetType(Single).ToString
                ' Invariant culture keeps the decimal point as a period, so 1.5 never becomes 1,5.
                Return Convert.ToString(voVal, System.Globalization.CultureInfo.InvariantCulture)
            Case GetType(Guid).ToString
                Return vsQ & voVal.ToString & vsQ
            Case Else
                ' Embedded single quotes are doubled, so it's becomes 'it''s'.
                Return vsQ & Replace(voVal.ToString, vsQ, vsQ & vsQ) & vsQ
        End Select
    End Function

#End Region

End Class
