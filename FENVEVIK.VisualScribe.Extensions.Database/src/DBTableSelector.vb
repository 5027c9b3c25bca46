' Parses the 'Database Table Selector' property type by extending the DBTable parser with a
' DBTableSelectorInfo value object. ObjectValue and TableInfo both hand out that object, so the
' inherited logic works on the selector's data. CastTo and CastFrom handle the base native type
' and a selectable list themselves. Every other type goes through the base parser first and its
' result is then converted. Init or InitFromValues must run first to fill the value object, and
' Generate adds a NONESELECTED script function on top of the base functions.
Option Compare Text
Option Strict On


Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia


<Description("Parser class for 'Database Table Selector' data type.")> Public Class DBTableSelector : Inherits DBTable

    ''' <summary>
    ''' Selector value object set by Init or InitFromValues; it is Nothing until one of them runs,
    ''' so ObjectValue, TableInfo and Generate depend on that order.
    ''' </summary>
    Private moTableInfo As DBTableSelectorInfo

    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo( _
                            <Description("The specified data type.")> ByVal vsDataType As String _
                            ) As Boolean

        'Supports Casting to strings
        Select Case vsDataType

            ' MyBase.NativeType is the base DBTable type name, not DBTableSelect, so this class
            ' casts directly only to the base type and to a selectable list of table names.
            Case MyBase.NativeType, _
                    "SelectableList"

                Return True

        End Select

        Return MyBase.CanCastTo(vsDataType)

    End Function

    Protected Overrides Function CanCastFrom(ByVal vsDataType As String) As Boolean

        Select Case vsDataType

            Case MyBase.NativeType

                Return True

        End Select

        Return MyBase.CanCastFrom(vsDataType)

    End Function

    <Description("Casts Data from the specified format to the native format.")> Protected Overrides Sub CastFrom( _
                            <Description("The type from which to cast the data.")> ByVal vsDataType As String, _
                            <Description("The Object data in the specified format.")> ByVal voCastForeignObject As ParserValueObject, _
                            <Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As ParserValueObject, _
                            <Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)

        'NB. Cast from all base types here as well -
        '       if they can cast to the supported types
        Select Case vsDataType
            ' Copies a base table value into a new DBTableInfo bound to the casting context's
            ' element, giving it a clone of the source's generate-for reference and the same
            ' Table.
            Case MyBase.NativeType

                Dim loSourceObject As DBTableInfo = CType(voCastForeignObject, DBTableInfo)
                Dim loNewObject As New DBTableInfo(voCastingContext.NodeOfElement, loSourceObject.GenerateForNodeRef.Clone)
                loNewObject.Table = loSourceObject.Table
                roCastNativeObject = loNewObject

            Case Else

                ' Any other type is first cast by the base parser into its native format; the
                ' second call then hits the first case and rebuilds that result as a new
                ' DBTableInfo for this context.
                MyBase.CastFrom(vsDataType, voCastForeignObject, roCastNativeObject, voCastingContext)
                Me.CastFrom(MyBase.NativeType, roCastNativeObject, roCastNativeObject, voCastingContext)

        End Select

    End Sub

    <Description("Casts Data from the Native format to the type specified.")> Protected Overrides Sub CastTo( _
                                <Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
                                <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
                                <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)


        Select Case vsDataType
            Case MyBase.NativeType

                ' For the base type the selector value is returned as it is, since a
                ' DBTableSelectorInfo converts to DBTableInfo, the same conversion TableInfo
                ' relies on.
                roCastObject = voCastFromObject

            Case "SelectableList"

                ' Builds one list entry per table in the source tables' DataSet, using the table
                ' name for both ListItem arguments; a missing SourceTables or DataSet gives an
                ' empty list rather than an error.
                Dim loItems As New DynamicListInfoItems
                Dim loSource As DBTableSelectorInfo = CType(voCastFromObject, DBTableSelectorInfo)
                If Not loSource.SourceTables Is Nothing Then
                    If Not loSource.SourceTables.Tables Is Nothing Then
                        For Each loTable As DataTable In loSource.SourceTables.Tables.Tables
                            Dim loItem As New ListItem(loTable.TableName, loTable.TableName)
                            loItems.Add(loItem)
                        Next
                    End If
                End If
                ' The selected entry is the current table's name, or an empty string when no table
                ' is chosen, so a selector on table Orders yields a list whose selection is
                ' Orders.
                Dim lsSelectedItem As String = ""
                If Not loSource.Table Is Nothing Then
                    lsSelectedItem = loSource.Table.TableName
                End If
                Dim loList As New DynamicListInfo(voCastFromObject.BelongsToElement, CType(loItems, ListBase), lsSelectedItem)
                roCastObject = loList

            Case Else

                ' The base parser casts to the requested type; the follow-up call takes the first
                ' case, which assigns roCastObject to itself, so the base result is what is
                ' returned.
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
                Me.CastTo(MyBase.NativeType, roCastObject, roCastObject, voCastingContext)

        End Select

    End Sub

    <Description("Returns a string collection of operators that can be used with this Parser.")> Public Overrides Function CanCalculateFromOperator() As Collection

        ' An empty collection means no operators are offered for calculations with this type;
        ' CanCalculateFromType does the same for data types.
        Return New Collection

    End Function

    <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> Public Overrides Function CanCalculateFromType() As Collection

        Return New Collection

    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return Me.HelpFileSuffix("dbtSel")

    End Function

    <Description("Gets the unique programmatic name of the Parser.")> Public Overrides Function NativeType() As String

        Return "DBTableSelect"

    End Function

    <Description("The User-readable name for the Data Type of the Parser.")> Public Overrides Function DisplayName() As String

        Return "Database Table Selector"

    End Function

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings

        Return New DBTableSelectorDesignTimeSettings(voPropertyVarDef)

    End Function

    Public Overrides Function DesignDataObject() As Object

        Return New ucDBTableSelectorDesign

    End Function

    Public Overrides Function EditDataObject() As Object

        Return New ucDBTableSelector

    End Function

    <Description("Initialises the Parser from Element Property Data.")> Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)

        ' The base Init runs first, then a new selector value object is built from the same
        ' element and property definition and becomes the value returned by ObjectValue and
        ' TableInfo.
        MyBase.Init(voSourceElement, voVarDef)
        Dim loGF As New DBTableSelectorInfo(voSourceElement, voVarDef)
        Me.moTableInfo = loGF

    End Sub

    <Description("Initialises the Parser from calculated Data.")> Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)

        MyBase.InitFromValues(voObject)
        ' CType throws InvalidCastException if the calculated value is not a DBTableSelectorInfo.
        Me.moTableInfo = CType(voObject, DBTableSelectorInfo)

    End Sub

    <Description("Gets the object that represents the data of the Parser.")> Public Overrides ReadOnly Property ObjectValue() As ParserValueObject

        Get
            Return Me.moTableInfo
        End Get

    End Property

    <Description("Returns the Parser value object.")> Protected Overrides ReadOnly Property TableInfo() As DBTableInfo

        Get
            Return Me.moTableInfo
        End Get

    End Property

    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection

        ' Starts from the base parser's functions and adds NONESELECTED, which Generate handles
        ' itself.
        Dim loFunctions As Collection = MyBase.FunctionName(voContextTemplate)

        loFunctions.Add(New ParserFunction("NONESELECTED", "Returns true if no table has been selected"))

        Return loFunctions

    End Function

    <Description("Generates the Output Script for a single function.")> Public Overrides Sub Generate( _
            <Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
            <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
            <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
            <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, _
            <Description("The target Output Script.")> ByVal voScript As ScriptOutput)

        Select Case vsFunction

            Case "NONESELECTED"

                ' Writes the negated selection flag as Boolean text: with no table selected,
                ' IsSelected is False and the script receives True.
                voScript.ScriptWrite(CStr(Not CType(Me.TableInfo, DBTableSelectorInfo).IsSelected))

            Case Else

                ' Every other function, including the base ones, is generated by the DBTable
                ' parser.
                MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)

        End Select


    End Sub

End Class
