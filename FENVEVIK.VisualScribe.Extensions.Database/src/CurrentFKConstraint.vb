' Provides the 'current foreign key constraint' data type, whose value is the foreign key a linked
' tables source currently exposes, not one saved with the element. CurrentFKConstraint builds a
' CurrentFKConstraintInfo in Init and returns it both as its value object and as the
' FKConstraintInfo its base works with. The value object gets its DBTablesInfo in one of two ways:
' through the TABLESSOURCE node reference, or from a DBTablesInfo passed to its second
' constructor. It then reads the constraint and the generation target from that source on every
' access.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data

Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utilities

<System.ComponentModel.Description("Parser class for 'Database Tables - Current Foreign Key Constraint' data type.")> _
Public Class CurrentFKConstraint
    Inherits FKConstraint

    ''' <summary>
    ''' Created in Init; ObjectValue and ConstraintInfo both return it, so both are Nothing before
    ''' Init.
    ''' </summary>
    Private moInfo As CurrentFKConstraintInfo

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Tables - Current Foreign Key Constraint"
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("cfk")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTablesCurrentFKC"
    End Function

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)

        MyBase.Init(voSourceElement, voVarDef)

        moInfo = New CurrentFKConstraintInfo(voSourceElement, voVarDef)

    End Sub

    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)

        ' Always throws, so this type cannot be built from calculated data; the message names the
        ' base constraint type as the one to use.
        Throw New ApplicationException("Use of " + DisplayName() + " is not allowed on Input or Output Nodes.  Use the " + MyBase.DisplayName + " instead.")

    End Sub

    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return moInfo
        End Get
    End Property

    Public Overrides Function DesignDataObject() As Object
        Return New ucCurrentFKCDesignControl
    End Function

    Protected Overrides Function ConstraintInfo() As FKConstraintInfo
        Return moInfo
    End Function

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        ' Reuses the current-table settings, which declare the TABLESSOURCE reference that
        ' CurrentFKConstraintInfo.Tables follows.
        Return New CurrentDBTableDesignTimeSettings(voPropertyVarDef)
    End Function


End Class

''' <summary>
''' Adds nothing to the current-table settings it inherits, so it carries the same single
''' TABLESSOURCE reference.
''' </summary>
<System.ComponentModel.Description("'Database Tables - Current Foreign Key Constraint' data type design time settings.")> _
Public Class CurrentFKConstraintDesignTimeSettings
    Inherits CurrentDBTableDesignTimeSettings

    <Description("Creates a new instance.")> _
    Sub New(<Description("The Property VarDefinition for which this object is providing design time settings.")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voPropertyVarDef)

    End Sub

End Class

<Description("'Database Tables - Current Table' data type Value Object.")> _
Public Class CurrentFKConstraintInfo
    Inherits FKConstraintInfo

    ''' <summary>
    ''' Set only by the constructor that takes a DBTablesInfo; while it is Nothing, Tables falls
    ''' back to resolving the TABLESSOURCE reference.
    ''' </summary>
    Private moTablesInfo As DBTablesInfo

    <Description("Creates a new instance of the class")> _
    Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
            <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

    End Sub


    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                   <Description("The Tables Info object to which the constraint is related.")> ByVal voTablesInfo As DBTablesInfo)

        ' No property definition exists for this instance, so Nothing is passed; a non-null
        ' voTablesInfo is what lets Tables skip node references.
        MyBase.New(voBelongsToElement, Nothing)

        moTablesInfo = voTablesInfo

    End Sub


    <Description("Returns the source Tables to which this item is linked")> _
    Public Function Tables() As DBTablesInfo

        If moTablesInfo Is Nothing Then
            Return NodeReferences("TABLESSOURCE").FindNodeRef().ValueObject("DBTables")
        Else
            Return moTablesInfo
        End If

    End Function

    <Description("Returns the current foreign key constraint")> _
    Public Overrides ReadOnly Property Constraint() As System.Data.ForeignKeyConstraint
        Get
            ' Read afresh on each access, so the result follows whichever foreign key the tables
            ' source has current at that moment.
            Return Tables.CurrentForeignKey
        End Get
    End Property


    Public Overrides Function GenerateFor() As FENVEVIK.VisualScribe.Extensions.Database.GenerateForInfo
        ' The generation target comes from the same tables source as the constraint.
        Return Tables.GenerateFor

    End Function

    ''' <summary>
    ''' Nothing is restored or saved because both the constraint and the generation target are
    ''' derived from the tables source on each access.
    ''' </summary>
    Protected Overrides Sub OnRestoreFromPropertyXML()
        '   do nothing
    End Sub

    Protected Overrides Sub OnSave()
        ' do nothing

    End Sub
End Class
