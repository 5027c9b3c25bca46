' Provides the 'current join' data type, a current foreign key constraint parser with its own
' name, help context, casting and script functions. Option Compare Text makes the Select Case
' string tests below case-insensitive, so e.g. 'dbtablescurrentfkc' still matches the base native
' type. Init runs the base Init and then builds a CurrentFKConstraintInfo of its own, which
' ObjectValue and ConstraintInfo return. The type offers no operators or calculation types. Its
' script functions come from FKConstraint_Basics, and generation is handed to the base parser.
Option Compare Text

Imports System
Imports System.ComponentModel

Imports FENVEVIK.VisualScribe.Engine

<System.ComponentModel.Description("Parser class for 'Database Tables - Current Join' data type.")> _
Public Class CurrentJoin
    Inherits CurrentFKConstraint

    ''' <summary>
    ''' Separate from the private value object in CurrentFKConstraint; both overrides below return
    ''' this one, so callers never see the base's instance.
    ''' </summary>
    Private moInfo As CurrentFKConstraintInfo

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Tables - Current Join"
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("cj")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTablesCurrentJoin"
    End Function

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

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)

        MyBase.Init(voSourceElement, voVarDef)

        moInfo = New CurrentFKConstraintInfo(voSourceElement, voVarDef)
    End Sub

    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean

        Select Case vsDataType
            ' MyBase.NativeType is 'DBTablesCurrentFKC', so a join may be cast to the current
            ' foreign key constraint type; every other type goes to the base rules.
            Case MyBase.NativeType
                Return True
        End Select

        Return MyBase.CanCastTo(vsDataType)

    End Function

    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, _
                                   <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, _
                                   <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Engine.Node)

        Select Case vsDataType
            ' The same value object is returned as is, since both types use
            ' CurrentFKConstraintInfo.
            Case MyBase.NativeType
                roCastObject = voCastFromObject
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select
    End Sub

    <Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Collection

        ' No operator collection is offered for calculations with this type; CanCalculateFromType
        ' below does the same for data types.
        Return Nothing

    End Function

    <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
    Public Overrides Function CanCalculateFromType() As Collection

        Return Nothing

    End Function

    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection

        ' A fresh collection is filled on every call with the foreign key script functions from
        ' FKConstraint_Basics; the context template is not consulted.
        Dim lcolFunctions As New Collection
        FKConstraint_Basics.AddScriptFunctions(lcolFunctions, "", True)
        Return lcolFunctions

    End Function

    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Engine.Element, _
                                <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
                                <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
                                <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
                                <Description("The target Output Script.")> ByVal voScript As ScriptOutput)

        ' Generation is passed through unchanged with all its arguments.
        MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)

    End Sub


End Class
