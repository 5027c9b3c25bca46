' Shared helpers read and write extra metadata on a DataColumn: scale, precision, default value,
' size, and an original type name for each server. Each value is stored under a key in the
' column's ExtendedProperties, and each getter returns 0 or "" when its key is absent.
' RequiresPrecision and RequiresLength classify a data type by its full type name string.
' CopyColumn uses these helpers to build a copy of a column that is not attached to any table.
Option Explicit On 

Imports System.Collections.Generic
Imports System.ComponentModel

'''<summary>Provides useful functions for the setting/getting of column information for 'Database Table'compatible tables.</summary>
<Description("Provides useful functions for the setting/getting of column information for 'Database Table'compatible tables.")> _
Public Class FieldDataType

    ''Pseudo-static functions to get / set the column information
#Region " Columns - support for extended properties "

    '''<summary>Returns true if the specified data type requires a precision value.</summary>
    <Description("Returns true if the specified data type requires a precision value.")> _
    Public Shared Function RequiresPrecision(<Description("A string representing the name of the data type.")> ByVal vsTypeName As String) As Boolean
        ' The match is made against the full type name, for example "System.Decimal". Decimal is
        ' the only type that returns True here.
        Select Case vsTypeName
            Case GetType(Decimal).ToString
                'Requires Precision
                Return True
            Case Else
                Return False
        End Select
    End Function

    '''<summary>Returns true if the specified data type requires a precision value.</summary>
    <Description("Returns true if the specified data type requires a precision value.")> _
    Public Shared Function RequiresPrecision(<Description("The column whose data type is to be inspected.")> ByVal voCol As System.Data.DataColumn) As Boolean
        ' This overload passes DataType.ToString to the name overload, so a column and its type
        ' name always give the same answer.
        Return RequiresPrecision(voCol.DataType.ToString)
    End Function

    '''<summary>Returns true if the specified data type requires a length value.</summary>
    <Description("Returns true if the specified data type requires a length value.")> _
    Public Shared Function RequiresLength(<Description("A string representing the name of the data type.")> ByVal vsTypeName As String) As Boolean
        Select Case vsTypeName
            ' String, Byte() and Date need a length. For example, "System.String" returns True and
            ' "System.Int32" falls to Case Else and returns False.
            Case GetType(String).ToString, GetType(Byte()).ToString, GetType(Date).ToString
                'Requires Length
                Return True
            Case Else
                Return False
        End Select
    End Function

    '''<summary>Returns true if the specified data type requires a length value.</summary>
    <Description("Returns true if the specified data type requires a length value.")> _
    Public Shared Function RequiresLength(<Description("The column whose data type is to be inspected.")> ByVal voCol As System.Data.DataColumn) As Boolean
        Return RequiresLength(voCol.DataType.ToString)
    End Function

    '''<summary>Gets or sets the column's 'scale' property.</summary>
    Public Shared Property Scale(<Description("The field for which to set/get the scale.")> ByVal voField As System.Data.DataColumn) _
            As Integer
        Get
            ' A missing key reads as 0. A stored value is converted with CInt.
            If voField.ExtendedProperties.Item("Scale") IsNot Nothing Then
                Return CInt(voField.ExtendedProperties.Item("Scale"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            voField.ExtendedProperties.Item("Scale") = Value
        End Set
    End Property

    '''<summary>Gets or sets column's 'precision' property.</summary>
    Public Shared Property Precision(<Description("The field for which to set/get the scale.")> ByVal voField As System.Data.DataColumn) _
            As Integer
        Get
            If voField.ExtendedProperties.Item("Precision") IsNot Nothing Then
                Return CInt(voField.ExtendedProperties.Item("Precision"))
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            voField.ExtendedProperties.Item("Precision") = Value
        End Set
    End Property

    '''<summary>Gets or sets column's Default Value property.</summary>
    Public Shared Property DefaultValue(<Description("The field for which to set/get the Default Value.")> ByVal voField As System.Data.DataColumn) _
           As String
        Get
            ' A key that is either Nothing or DBNull reads as "". Together with the setter, this
            ' makes an empty default round-trip: setting "" stores DBNull, and reading it back
            ' returns "".
            If voField.ExtendedProperties.Item("DefaultValue") IsNot Nothing AndAlso _
                    voField.ExtendedProperties.Item("DefaultValue") IsNot System.DBNull.Value Then
                Return CStr(voField.ExtendedProperties.Item("DefaultValue"))
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' An empty string is stored as DBNull rather than "", so the extended property holds
            ' DBNull whenever there is no default.
            voField.ExtendedProperties.Item("DefaultValue") = IIf(Value = "", System.DBNull.Value, Value)
        End Set
    End Property


    '''<summary>Returns the size of the column (if applicable) for this datatype; ALWAYS 10 for boolean column.</summary>
    Public Shared Property ColumnSize(<Description("The field for which to set/get the column size.")> ByVal voCol As System.Data.DataColumn) As Integer
        Get
            Dim liSize As Integer

            liSize = 0
            ' The MaxLength read is wrapped in Try, so any exception leaves the size at 0.
            Try
                liSize = voCol.MaxLength
            Catch
            End Try

            ' A MaxLength of -1 means DataColumn imposes no limit. In that case the size comes
            ' from the "Size" extended property. For example, an Int32 column with Size 10 returns
            ' 10, and one without a Size key returns 0.
            If liSize = -1 Then
                If voCol.ExtendedProperties.Item("Size") Is Nothing Then
                    liSize = 0
                Else
                    liSize = CType(voCol.ExtendedProperties.Item("Size"), Integer)
                End If
            End If
            Return liSize
        End Get
        Set(ByVal Value As Integer)
            ' Setting -1 clears both the MaxLength limit and the Size key, so the getter
            ' afterwards returns 0.
            If Value = -1 Then
                Try
                    voCol.MaxLength = -1
                Catch
                End Try
                voCol.ExtendedProperties.Remove("Size")
            Else
                ' Any failure to set MaxLength is ignored. The Size extended property still
                ' records the value, so the getter can return it whenever MaxLength stays -1.
                Try
                    voCol.MaxLength = Value
                Catch
                End Try
                voCol.ExtendedProperties.Item("Size") = Value
            End If
        End Set
    End Property


    ''' <summary>Returns the original type name found in the server</summary>
    Public Shared Property OriginalType(<Description("The field for which to set/get the column size.")> ByVal voCol As System.Data.DataColumn, _
            <Description("The Server handler to which this original type name applies.")> ByVal voForGen As DBServerGenHandler) As String
        Get
            Dim lsPropName As String
            ' The key is prefixed with the handler's ServerTypeProgName. This lets each server
            ' keep its own original type name on the same column, and a server with no entry reads
            ' "".
            lsPropName = voForGen.ServerTypeProgName + "_OrigType"
            If voCol.ExtendedProperties.Item(lsPropName) Is Nothing Then
                Return ""
            Else
                Return CStr(voCol.ExtendedProperties.Item(lsPropName))
            End If
        End Get
        Set(ByVal value As String)
            Dim lsPropName As String
            lsPropName = voForGen.ServerTypeProgName + "_OrigType"
            voCol.ExtendedProperties.Item(lsPropName) = value
        End Set
    End Property


#End Region

    ''Table specific functions
#Region " Generic table accummulation functions "

    ''' <summary>Create an un-added copy of this column</summary>
    Public Shared Function CopyColumn(ByVal voFromCol As System.Data.DataColumn) As System.Data.DataColumn
        Dim loNewCol As System.Data.DataColumn
        Dim loDef As DictionaryEntry

        ' The new column is created with no table. The caller decides where to add it.
        loNewCol = New System.Data.DataColumn(voFromCol.ColumnName, voFromCol.DataType)
        '' Column properties
        If voFromCol.MaxLength = -1 AndAlso voFromCol.ExtendedProperties.Item("Size") Is Nothing Then
            FieldDataType.ColumnSize(loNewCol) = -1
        Else
            FieldDataType.ColumnSize(loNewCol) = FieldDataType.ColumnSize(voFromCol)
        End If
        ' Precision and scale are copied only for Decimal columns, the only type RequiresPrecision
        ' accepts.
        If FieldDataType.RequiresPrecision(voFromCol) Then
            FieldDataType.Precision(loNewCol) = FieldDataType.Precision(voFromCol)
            FieldDataType.Scale(loNewCol) = FieldDataType.Scale(voFromCol)
        End If
        FieldDataType.DefaultValue(loNewCol) = FieldDataType.DefaultValue(voFromCol)
        '' Capture VisualScribe extended properties
        loNewCol.ExtendedProperties.Clear()
        ' Clear has just removed the Size, Precision, Scale and DefaultValue keys set above, so
        ' the copy's extended properties now mirror the source's entries exactly. Of the earlier
        ' steps, only the MaxLength set through ColumnSize remains in effect.
        For Each loDef In voFromCol.ExtendedProperties
            loNewCol.ExtendedProperties.Add(loDef.Key, loDef.Value)
        Next
        '' Capture normal properties
        loNewCol.AutoIncrement = voFromCol.AutoIncrement
        ' Only auto-increment and null settings are taken from the standard DataColumn properties.
        ' The name and data type were already set by the constructor.
        loNewCol.AutoIncrementSeed = voFromCol.AutoIncrementSeed
        loNewCol.AutoIncrementStep = voFromCol.AutoIncrementStep
        loNewCol.AllowDBNull = voFromCol.AllowDBNull

        Return loNewCol
    End Function

#End Region

End Class
