' Provides the abstract base for unique key constraint parsers and the matching base for their
' value objects. A derived parser supplies its value object through ConstraintInfo. Generate wraps
' that object in a cached UKConstraint_Basics helper and passes the whole generation call to it,
' while FunctionName extends the inherited function list with the helper's script functions.
' Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

<Description("Base class for Unique Key constraint Parser classes.")> _
Public MustInherit Class UConstraint
    Inherits DalnoRexParser
    ''' <summary>
    ''' Created on the first Generate call and reused afterwards; it is Nothing until then.
    ''' </summary>
    Private moCInfoBasics As UKConstraint_Basics

    '@Description("Returns the Parser value object.")
    <Description("Returns the Parser value object.")> _
    Protected MustOverride Function ConstraintInfo() As UConstraintInfo

    Public Overrides Function DesignDataObject() As Object

    End Function

    Public Overrides Function DisplayDataObject() As Object

    End Function

    Public Overrides Function EditDataObject() As Object

    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("cuk")

    End Function

    Public Overrides Function DisplayName() As String
        Return "Unique Key Constraint"

    End Function

    '@Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")
    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        Dim voFunc As Collection

        ' Starts from the functions the base parser allows, then adds the unique key functions to
        ' the same collection, so the result holds both sets.
        voFunc = MyBase.FunctionName(voContextTemplate)

        Call UKConstraint_Basics.AddScriptFunctions(voFunc, "")

        FunctionName = voFunc

    End Function

    '@Description("Generates the Output Script for a single function.")
    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
                                  <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
                                  <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
                                  <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
                                  <Description("The target Output Script.")> ByVal voScript As ScriptOutput)

        ' ConstraintInfo() is compared by reference. If the derived class returns a different
        ' object from the one the helper holds, the helper is pointed at the new object rather
        ' than rebuilt, so ConstraintInfo may be called up to three times per Generate call.
        If moCInfoBasics Is Nothing Then
            moCInfoBasics = New UKConstraint_Basics(ConstraintInfo())

        ElseIf moCInfoBasics.ConstraintInfo IsNot ConstraintInfo() Then
            moCInfoBasics.ConstraintInfo = ConstraintInfo()

        End If

        ' All output is produced by the helper; this parser writes nothing to voScript itself.
        moCInfoBasics.GenerateUK(voContextElement, _
                                 voContextVarDef, _
                                 vsFunction, _
                                 vcolScripts, _
                                 voScript)

    End Sub

End Class

<Description("The base class for Parser value classes for Unique key constraint parsers.")> _
Public MustInherit Class UConstraintInfo
    Inherits ParserValueObject
    Private mnCurrentUKCol As Integer

    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                   <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> Optional ByVal voPropertyVarDef As VarDefinition = Nothing)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

        ' The column position starts at -1 and is read or changed only through the Friend
        ' CurrentUKCol property, so only code in this assembly can move it.
        mnCurrentUKCol = -1

    End Sub

    <Description("Returns the foreign key constraint.")> _
    Public MustOverride ReadOnly Property Constraint() As System.Data.UniqueConstraint

    <Description("Returns the item that specifies which database to generate for.")> _
    Public MustOverride Function GenerateFor() As GenerateForInfo

    Friend Property CurrentUKCol() As Integer
        Get
            CurrentUKCol = mnCurrentUKCol
        End Get
        Set(ByVal value As Integer)
            mnCurrentUKCol = value
        End Set
    End Property

End Class
