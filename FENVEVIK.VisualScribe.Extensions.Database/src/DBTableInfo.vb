' Acts as the value object for a table property. It keeps a DataTable that is loaded lazily from
' the property XML and written back to it on save. Node references keyed "GENTYPE" and "DB" are
' resolved to the generate-for selection and the OLE DB connection value objects. Friend
' properties let other code in the assembly set a primary key, a collection of unique keys and
' current key and index numbers. CurrentUniqueKey reads from that state.
Option Compare Text
Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports FENVEVIK.VisualScribe.Dialect.VB6

<Description("'Database Table' data type Value Object.")> Public Class DBTableInfo
    Inherits ParserValueObject

    ''' <summary>
    ''' Builds an instance for a property node; the base class stores both the element and the
    ''' definition.
    ''' </summary>
    <Description("Creates a new instance of the class")> _
    Public Sub New( _
    <Description("The Element to which this Value belongs")> _
    ByVal voBelongsToElement As Element, _
    <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> _
    ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

    End Sub

    ''' <summary>
    ''' Builds an instance with no property definition. Only the "GENTYPE" reference is added here,
    ''' so GenerateFor and GenerateForNodeRef work through it.
    ''' </summary>
    <Description("Creates a new instance.")> _
    Public Sub New( _
    <Description("The Element to which this value belongs.")> ByVal voBelongToElement As Element, _
    <Description("Node reference to a 'Database Type Selection' Node.")> ByVal voGenFor As NodeReference)

        MyBase.New(voBelongToElement, Nothing)

        Me.NodeReferences.Add(voGenFor.Clone(), "GENTYPE")

    End Sub

    ''' <summary>
    ''' Both numbers start at -1 until they are set through UniqueKeyNo and CurrentIndexNo.
    ''' </summary>
    Private mnCurrentUK As Integer = -1
    Private mnCurrentIndex As Integer = -1
    Private mcolUniqueKeys As Collection
    Private moPrimaryKey As UniqueConstraint

    Friend Property UniqueKeyNo() As Integer
        Get
            Return mnCurrentUK
        End Get
        Set(ByVal Value As Integer)
            mnCurrentUK = Value
        End Set
    End Property

    Friend Property CurrentIndexNo() As Integer
        Get
            Return mnCurrentIndex
        End Get
        Set(ByVal Value As Integer)
            mnCurrentIndex = Value
        End Set
    End Property

    Friend Property PrimaryKey() As UniqueConstraint
        Get
            Return moPrimaryKey
        End Get
        Set(ByVal Value As UniqueConstraint)
            moPrimaryKey = Value
        End Set
    End Property

    Friend Property UniqueKeys() As Collection
        Get
            Return mcolUniqueKeys
        End Get
        Set(ByVal Value As Collection)
            mcolUniqueKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' A set primary key always wins. Otherwise the key at position UniqueKeyNo in the unique-key
    ''' collection is returned.
    ''' </summary>
    <Description("Returns the current unique key.")> _
    Public Function CurrentUniqueKey() As UniqueConstraint

        ' Errors are swallowed and the function result stays Nothing. For example, with no primary
        ' key and UniqueKeyNo still -1, Item(-1) fails and Nothing is returned. The same happens
        ' if the collection was never assigned.
        On Error Resume Next

        If moPrimaryKey Is Nothing Then
            CurrentUniqueKey = CType(mcolUniqueKeys.Item(mnCurrentUK), UniqueConstraint)
        Else
            CurrentUniqueKey = moPrimaryKey
        End If

    End Function

    Private moTable As DataTable

    ''' <summary>
    ''' Rebuilds the table from the property XML, falling back to an empty table named "Table" when
    ''' nothing is returned.
    ''' </summary>
    Private Sub pGetTable()

        moTable = GetTableFromXML(PropertyXML)
        If moTable Is Nothing Then
            moTable = New DataTable("Table")
        End If

    End Sub

    <Description("Sets/Gets the database table.")> _
    Public Overridable Property Table() As DataTable
        Get
            ' The table is loaded on first read, so the getter never returns Nothing unless
            ' Nothing was assigned through the setter.
            If moTable Is Nothing Then pGetTable()
            Return moTable
        End Get
        Set(ByVal Value As DataTable)
            moTable = Value
        End Set
    End Property

    <Description("Returns the item that specifies which database to generate for.")> _
    Public Overridable Function GenerateFor() As GenerateForInfo
        ' Resolves the reference to its node and casts that node's "DBSelection" value object.
        Return CType(GenerateForNodeRef.FindNodeRef().ValueObject("DBSelection"), GenerateForInfo)
    End Function

    <Description("Returns a node reference that refers to the item that specifies which database to generate for.")> _
    Public Overridable Function GenerateForNodeRef() As NodeReference
        Return Me.NodeReferences.Item("GENTYPE")
    End Function

    <Description("Returns a database connection.")> _
    Public Overridable Function DBConnection() As DBConnectionInfo
        Return CType(DBConnectionNodeRef.FindNodeRef().ValueObject("OLEDBConnection"), DBConnectionInfo)
    End Function

    <Description("Returns a node reference to a database connection.")> _
    Public Overridable Function DBConnectionNodeRef() As NodeReference
        Return Me.NodeReferences.Item("DB")
    End Function

    ''' <summary>
    ''' Restoring always reloads from the XML, replacing any table assigned through the setter.
    ''' </summary>
    Protected Overrides Sub OnRestoreFromPropertyXML()
        pGetTable()
    End Sub

    Protected Overrides Sub OnSave()
        ' Goes through the Table property rather than the field, so a table that was never read is
        ' loaded before it is saved.
        SaveTableToXML(PropertyXML, Table)
    End Sub
End Class
