' Defines the 'current table' data type, whose value is not stored with the element but is
' resolved from the table that a linked tables source currently has current. CurrentDBTable
' creates a CurrentDBTableInfo in Init and hands that one object out both as its value object and
' as the DBTableInfo its DBTable base works with. The design time settings declare a TABLESSOURCE
' reference. The value object follows it to a DBTablesInfo and also copies that source's
' generation target and connection references. Calculated data cannot initialise this type, so it
' cannot be used on input or output nodes.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel

Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utilities
Imports FENVEVIK.VisualScribe.Extensions.Helpers

<System.ComponentModel.Description("Parser class for 'Database Tables - Current Table' data type.")> _
Public Class CurrentDBTable
    Inherits DBTable

    ''' <summary>
    ''' Created in Init; ObjectValue and TableInfo both return it, so they return Nothing until Init
    ''' has run.
    ''' </summary>
    Private moInfo As CurrentDBTableInfo

    Public Overrides Function DesignDataObject() As Object
        Return New ucCurrentDBTableDesignControl
    End Function

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Tables - Current Table"
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("ctable")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTablesCurrentTable"
    End Function

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)

        MyBase.Init(voSourceElement, voVarDef)

        moInfo = New CurrentDBTableInfo(voSourceElement, voVarDef)

    End Sub

    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)

        ' Always throws, so this type can never be built from calculated data; the message names
        ' the base table type, through MyBase.DisplayName, as the one to use instead.
        Throw New ApplicationException("Use of " + DisplayName() + " is not allowed on Input or Output Nodes.  Use the " + MyBase.DisplayName + " instead.")

    End Sub

    Public Overrides Function EditDataObject() As Object

    End Function

    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return moInfo
        End Get
    End Property

    Protected Overrides ReadOnly Property TableInfo() As DBTableInfo
        Get
            Return moInfo
        End Get
    End Property

    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean

        ' A current table is a DBTableInfo, so a cast to plain 'DBTable' is accepted here; every
        ' other type is left to the base rules.
        Select Case vsDataType
            Case "DBTable"
                Return True
        End Select

        Return MyBase.CanCastTo(vsDataType)

    End Function

    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo( _
        <Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
        <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
        <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
        <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node _
        )

        ' For 'DBTable' the same value object is passed back unchanged, which works because
        ' CurrentDBTableInfo inherits DBTableInfo; a 'DBTable' consumer therefore reads Table
        ' through this object and still gets whatever table is current.
        Select Case vsDataType
            Case "DBTable"
                roCastObject = voCastFromObject
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select

    End Sub

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings

        Return New CurrentDBTableDesignTimeSettings(voPropertyVarDef)

    End Function

End Class

<System.ComponentModel.Description("'Database Tables - Current Table' data type design time settings.")> _
Public Class CurrentDBTableDesignTimeSettings
    Inherits DesignTimeSettings

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The Property VarDefinition for which this object is providing design time settings.")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voPropertyVarDef)

        Dim loNodeRefDef As VarDefinitionReference

        ' The key TABLESSOURCE is the one CurrentDBTableInfo.Tables and NodeReferences look up, so
        ' the spellings here and there must stay identical.
        loNodeRefDef = New VarDefinitionReference(voPropertyVarDef, "TABLESSOURCE", "Tables Source")
        References.Add(loNodeRefDef, "TABLESSOURCE")


    End Sub

    Protected Overrides Sub SaveToProperty()

        ' nothing to save
    End Sub

End Class

<Description("'Database Tables - Current Table' data type Value Object.")> _
Public Class CurrentDBTableInfo
    Inherits DBTableInfo

    ''' <summary>
    ''' Becomes True once GENTYPE and DB have been appended, so NodeReferences adds them on its
    ''' first call only.
    ''' </summary>
    Private mbExtraVardefsAdded As Boolean


    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                   <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

        mbExtraVardefsAdded = False

    End Sub

    <Description("Returns the source Tables to which this item is linked")> _
    Public Function Tables() As DBTablesInfo

        ' Follows the TABLESSOURCE reference to its node and reads that node's 'DBTables' value;
        ' because it goes through the overridden NodeReferences, the first call also adds GENTYPE
        ' and DB.
        Return NodeReferences("TABLESSOURCE").FindNodeRef().ValueObject("DBTables")

    End Function

    <Description("Returns current table. Read only.")> _
    Public Overrides Property Table() As System.Data.DataTable
        Get
            ' Nothing here means the tables source has no current table; the error tells the user
            ' to read this inside the property's TABLES loop, e.g. Src.TABLES for a property named
            ' Src.
            If Tables().CurrentTableInfo Is Nothing Then
                Throw New ApplicationException("The current table can only be accessed inside a " & Me.VarDefinition.Name & ".TABLES loop at Script Generation Time.")
            Else
                Return Tables.CurrentTableInfo.Table
            End If
        End Get
        Set(ByVal value As System.Data.DataTable)

        End Set
    End Property

    Public Overrides Function NodeReferences() As Engine.NodeReferenceDictionary

        Dim loGen As NodeReference
        Dim loTablesRef As NodeReference
        Dim loTablesInfo As DBTablesInfo

        ' On first use, clones of the tables source's generation-target and connection references
        ' are added as GENTYPE and DB, so lookups of those keys on this table reach the same nodes
        ' as on the source.
        If Not mbExtraVardefsAdded Then

            ' add in the DB and the GENTYPE
            loTablesRef = MyBase.NodeReferences("TABLESSOURCE")
            loTablesInfo = loTablesRef.FindNodeRef.ValueObject("DBTables")
            loGen = loTablesInfo.GenerateForNodeRef.Clone
            MyBase.NodeReferences.Add(loGen, "GENTYPE")
            loGen = loTablesInfo.DBConnectionNodeRef.Clone
            MyBase.NodeReferences.Add(loGen, "DB")

            mbExtraVardefsAdded = True

        End If

        Return MyBase.NodeReferences

    End Function

End Class
