''' <summary>
''' Provides the data-type column for a grid of database columns. A fixed list of fifteen type items
''' pairs a display name such as int with a stored value, the .NET type's full name such as
''' System.Int32. The column binds that list as its combo data source, and shared helpers key the
''' same list three ways: stored name to display name, display name to type, and stored name to
''' type. DataGridDBTypeCell uses two of those maps to convert between stored and displayed values,
''' and DataGridDataTypeText shows the same names read-only in a classic DataGrid.
''' </summary>
Friend Class DataGridDBType
    Inherits DataGridViewComboBoxColumn

    Private components As System.ComponentModel.IContainer

    Private mcolTypes As Collection

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        pInit()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Private Sub pInit()
        Dim aryTypes As ArrayList = GetArray()
        ' The custom cell template makes every cell translate values; ValueMember Value is the
        ' full type name and DisplayMember Display the short name.
        MyBase.CellTemplate = New DataGridDBTypeCell
        MyBase.DataSource = aryTypes
        MyBase.ValueMember = "Value"
        MyBase.DisplayMember = "Display"
        mcolTypes = pcolGetTypeNames(aryTypes)
    End Sub

    ''' <summary>
    ''' Maps stored type name to Type. VB Collection keys ignore case and a duplicate key makes Add
    ''' throw; the empty Catch keeps the first item for each key.
    ''' </summary>
    Private Shared Function pcolGetTypes(ByVal aryTypes As ArrayList) As Collection
        Dim col As New Collection
        Dim idx As Integer
        For idx = 0 To aryTypes.Count - 1
            Dim oItem As DataGridComboBoxTypeItem = DirectCast(aryTypes.Item(idx), DataGridComboBoxTypeItem)
            Try
                col.Add(oItem.Type, oItem.Value)
            Catch
            End Try
        Next idx
        Return col
    End Function

    ''' <summary>
    ''' Maps display name to Type, e.g. datetime to DateTime, with the same duplicate handling.
    ''' </summary>
    Private Shared Function pcolGetDisplayTypes(ByVal aryTypes As ArrayList) As Collection
        Dim col As New Collection
        Dim idx As Integer
        For idx = 0 To aryTypes.Count - 1
            Dim oItem As DataGridComboBoxTypeItem = DirectCast(aryTypes.Item(idx), DataGridComboBoxTypeItem)
            Try
                col.Add(oItem.Type, oItem.Display)
            Catch
            End Try
        Next idx
        Return col
    End Function

    ''' <summary>
    ''' Maps stored type name to display name, e.g. System.Int64 to longint; unlike the two maps
    ''' above, a duplicate key here throws to the caller. The cast to the base item class works for
    ''' every type item.
    ''' </summary>
    Private Shared Function pcolGetTypeNames(ByVal aryTypes As ArrayList) As Collection
        Dim col As New Collection
        Dim idx As Integer
        For idx = 0 To aryTypes.Count - 1
            Dim oItem As DataGridComboBoxItem = CType(aryTypes.Item(idx), DataGridComboBoxItem)
            col.Add(oItem.Display, oItem.Value)
        Next idx
        Return col
    End Function

    ''' <summary>
    ''' Each call builds a new list and collection, so callers never share one.
    ''' </summary>
    Public Shared Function GetTypeNames() As Collection
        Dim aryTypes As ArrayList = GetArray()
        Return pcolGetTypeNames(aryTypes)
    End Function

    Public Shared Function GetTypes() As Collection
        Dim aryTypes As ArrayList = GetArray()
        Return pcolGetTypes(aryTypes)
    End Function

    Public Shared Function GetDisplayTypes() As Collection
        Dim aryTypes As ArrayList = GetArray()
        Return pcolGetDisplayTypes(aryTypes)
    End Function

    Private Shared Function GetArray() As ArrayList
        Dim aryTypes As New ArrayList
        ' The byte array type is stored as System.Byte[].
        aryTypes.Add(New DataGridComboBoxTypeItem("binary", GetType(Byte())))
        aryTypes.Add(New DataGridComboBoxTypeItem("boolean", GetType(Boolean)))
        aryTypes.Add(New DataGridComboBoxTypeItem("datetime", GetType(DateTime)))
        aryTypes.Add(New DataGridComboBoxTypeItem("decimal", GetType(Decimal)))
        aryTypes.Add(New DataGridComboBoxTypeItem("double", GetType(Double)))
        aryTypes.Add(New DataGridComboBoxTypeItem("int", GetType(Int32)))
        aryTypes.Add(New DataGridComboBoxTypeItem("longint", GetType(Int64)))
        aryTypes.Add(New DataGridComboBoxTypeItem("single", GetType(Single)))
        aryTypes.Add(New DataGridComboBoxTypeItem("smallint", GetType(Int16)))
        aryTypes.Add(New DataGridComboBoxTypeItem("timespan", GetType(TimeSpan)))
        aryTypes.Add(New DataGridComboBoxTypeItem("tinyint", GetType(Byte)))
        aryTypes.Add(New DataGridComboBoxTypeItem("uniqueID", GetType(Guid)))
        aryTypes.Add(New DataGridComboBoxTypeItem("unsignedlongint", GetType(UInt64)))
        aryTypes.Add(New DataGridComboBoxTypeItem("unsignedint", GetType(UInt32)))
        aryTypes.Add(New DataGridComboBoxTypeItem("varchar", GetType(String)))
        Return aryTypes
    End Function
End Class

''' <summary>
''' The cell of DataGridDBType. Mono's combo cell neither shows the display name of a stored type
''' name nor stores the type name of a picked display name; this cell does both from the type list,
''' as the combo cell does under .NET.
''' </summary>
Friend Class DataGridDBTypeCell
    Inherits DataGridViewComboBoxCell

    ''' <summary>
    ''' Built once for the class and shared by every cell.
    ''' </summary>
    Private Shared ReadOnly mcolDisplayByName As Collection = DataGridDBType.GetTypeNames
    Private Shared ReadOnly mcolTypeByDisplay As Collection = DataGridDBType.GetDisplayTypes

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' Example: a stored System.Double is shown as double; anything not in the map goes to the
        ' base combo cell.
        If TypeOf value Is String AndAlso mcolDisplayByName.Contains(CStr(value)) Then Return mcolDisplayByName.Item(CStr(value))
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
        ' Example: picking tinyint stores GetType(Byte).ToString, which is System.Byte, the same
        ' text the column's ValueMember produces.
        If TypeOf formattedValue Is String AndAlso mcolTypeByDisplay.Contains(CStr(formattedValue)) Then Return mcolTypeByDisplay.Item(CStr(formattedValue)).ToString
        Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
    End Function
End Class

Friend Class DataGridComboBoxItem
    Protected moDisplay As String
    Protected moValue As Object

    Public Sub New(ByVal voDisplay As String, ByVal voValue As Object)
        moDisplay = voDisplay
        moValue = voValue
    End Sub

    ''' <summary>
    ''' Without a separate value, the display text is also the value.
    ''' </summary>
    Public Sub New(ByVal voDisplay As String)
        moDisplay = voDisplay
        moValue = voDisplay
    End Sub

    Public ReadOnly Property Display() As String
        Get
            Return moDisplay
        End Get
    End Property

    ''' <summary>
    ''' CStr works for string values; the type item overrides this because CStr cannot convert a
    ''' Type object.
    ''' </summary>
    Public Overridable ReadOnly Property Value() As String
        Get
            Return CStr(moValue)
        End Get
    End Property
End Class

Friend Class DataGridComboBoxTypeItem
    Inherits DataGridComboBoxItem

    Public Sub New(ByVal voDisplay As String, ByVal voType As Type)
        MyBase.New(voDisplay, voType)

    End Sub

    Public ReadOnly Property Type() As Type
        Get
            Return CType(moValue, Type)
        End Get
    End Property

    Public Overrides ReadOnly Property Value() As String
        Get
            ' A Type's ToString is its full name, e.g. System.Guid for uniqueID.
            Return moValue.ToString
        End Get
    End Property


End Class

Friend Class DataGridDataTypeText
    Inherits DataGridTextBoxColumn

    Private mcolDataTypes As Collection

    Public Sub New()
        MyBase.New()
        mcolDataTypes = DataGridDBType.GetTypeNames
    End Sub

    Protected Overrides Sub SetColumnValueAtRow(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal value As Object)
        ' Every write raises an error, which keeps the column read-only.
        Err.Raise(vbObjectError, , "This column is a read-only column")
    End Sub

    Protected Overrides Function GetColumnValueAtRow(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Object
        Dim oVal As Object = Nothing
        Dim oValue As Object = MyBase.GetColumnValueAtRow(source, rowNum)
        oVal = oValue
        If Not oValue Is Nothing Then
            Try
                ' The stored type name is looked up as a key to get its display name; if the
                ' lookup fails, the value is returned as stored.
                oVal = mcolDataTypes.Item(oValue)
            Catch
                ' Ignore
            End Try
        End If
        Return oVal
    End Function

End Class

Public Class DataGridRestrictedTextColumn
    Inherits DataGridTextBoxColumn

    Public Sub New()
        MyBase.New()


    End Sub

    ''' <summary>
    ''' The key filter is attached here, not in the constructor, so Init must be called before it
    ''' takes effect; Dispose removes it again.
    ''' </summary>
    Public Sub Init()

        AddHandler Me.TextBox.KeyPress, AddressOf textBox_KeyPress
    End Sub

    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Letters, digits and control keys such as Backspace pass; anything else, e.g. a space or
        ' an underscore, is dropped by setting Handled.
        If Not (Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Remove event handler   
            RemoveHandler Me.TextBox.KeyPress, AddressOf textBox_KeyPress
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

Public Class DataGridWhereText
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        MyBase.New()

    End Sub
End Class
