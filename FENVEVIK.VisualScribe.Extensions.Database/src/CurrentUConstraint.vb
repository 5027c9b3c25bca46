' Provides the 'current unique key constraint' data type, whose value is the unique key a linked
' database table currently exposes rather than one stored with the element. CurrentUConstraint
' creates a CurrentUConstraintInfo in Init and returns it as both its value object and the
' UConstraintInfo its base uses. The design time settings declare a TABLESOURCE reference. The
' value object follows that reference to a 'DBTable' value unless it was handed a DBTableInfo
' directly, and it reads the constraint and generation target from that table on each access.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data

Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utilities

<System.ComponentModel.Description("Parser class for 'Database Tables - Current Unique Key Constraint' data type.")> _
Public Class CurrentUConstraint
    Inherits UConstraint

    ''' <summary>
    ''' Created in Init; until then ObjectValue and ConstraintInfo return Nothing.
    ''' </summary>
    Private moInfo As CurrentUConstraintInfo

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Table - Current Unique Key Constraint"
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("cuk")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTablesCurrentUKC"
    End Function

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)

        MyBase.Init(voSourceElement, voVarDef)

        moInfo = New CurrentUConstraintInfo(voSourceElement, voVarDef)

    End Sub

    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)

        ' Always throws, so the type cannot be built from calculated data; the message names the
        ' base unique key type to use instead.
        Throw New ApplicationException("Use of " + DisplayName() + " is not allowed on Input or Output Nodes.  Use the " + MyBase.DisplayName + " instead.")

    End Sub

    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return moInfo
        End Get
    End Property

    Public Overrides Function DesignDataObject() As Object
        Return New ucCurrentUConstraintDesignControl
    End Function

    Protected Overrides Function ConstraintInfo() As UConstraintInfo
        Return moInfo
    End Function

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        Return New CurrentUConstraintDesignTimeSettings(voPropertyVarDef)
    End Function

End Class



<Description("'Database Tables - Current Unique Key Constraint' data type design time settings.")> _
Public Class CurrentUConstraintDesignTimeSettings
    Inherits DesignTimeSettings

    Sub New(ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        Dim loNodeRefDef As VarDefinitionReference

        ' This key is TABLESOURCE, with one S, unlike the TABLESSOURCE key of the table types;
        ' CurrentUConstraintInfo.Table looks up exactly this spelling.
        loNodeRefDef = New VarDefinitionReference(voPropertyVarDef, "TABLESOURCE", "Table Source")
        References.Add(loNodeRefDef, "TABLESOURCE")

    End Sub


    Protected Overrides Sub SaveToProperty()
        ' nothing to save
    End Sub


End Class

<Description("'Database Tables - Current Unique Key Constraint' data type Value Object.")> _
Public Class CurrentUConstraintInfo
    Inherits UConstraintInfo

    ''' <summary>
    ''' Set only by the constructor that takes a DBTableInfo; while it is Nothing, Table resolves
    ''' the TABLESOURCE reference instead.
    ''' </summary>
    Private moTableInfo As DBTableInfo

    <Description("Creates a new instance for Property instances.")> _
    Sub New(<Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
            <Description("The Node definition to which this value belongs.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
    End Sub


    <Description("Creates a new instance for Property instances.")> _
    Public Sub New(<Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
                   <Description("The Table for which to obtain the current unique key.")> ByVal voTableInfo As DBTableInfo)
        ' No property definition is passed, so this instance relies on the supplied table rather
        ' than node references.
        MyBase.New(voBelongsToElement, Nothing)

        moTableInfo = voTableInfo
    End Sub

    <Description("Returns the table from which to provide the current unique key.")> _
    Public Function Table() As DBTableInfo

        If moTableInfo Is Nothing Then
            ' Reads the 'DBTable' value of the referenced node, i.e. a single table rather than a
            ' tables source.
            Return NodeReferences("TABLESOURCE").FindNodeRef().ValueObject("DBTable")
        Else
            Return moTableInfo
        End If
    End Function

    Public Overrides ReadOnly Property Constraint() As System.Data.UniqueConstraint
        Get
            ' Read on every access, so it reflects the unique key the table has current at that
            ' moment.
            Return Table.CurrentUniqueKey
        End Get
    End Property


    Public Overrides Function GenerateFor() As FENVEVIK.VisualScribe.Extensions.Database.GenerateForInfo
        Return Table.GenerateFor

    End Function

    ''' <summary>
    ''' Nothing is restored or saved; the constraint and the generation target both come from the
    ''' table.
    ''' </summary>
    Protected Overrides Sub OnRestoreFromPropertyXML()
        '   do nothing
    End Sub

    Protected Overrides Sub OnSave()
        ' do nothing
    End Sub

End Class
