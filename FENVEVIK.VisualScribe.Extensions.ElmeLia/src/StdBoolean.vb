' Implements the parser for the Boolean data type. It holds one StdBooleanInfo value object, which
' Init creates from an element property or InitFromValues adopts from a calculation. Generate,
' ObjectValue and SetParserValue all use that object, so one of those two calls must come first.
' Script generation writes the value or its negation. Combine evaluates AND, OR and XOR on two
' operands cast to Boolean. Casting out supports plain text only. Option Compare Text makes every
' string comparison here case-insensitive, including the Select Case labels.
Option Compare Text
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
<Description("Parser class for 'Boolean' data type.")>
Public Class StdBoolean
    Inherits ElmeLiaParser
    Implements ISetParserValue

    ''' <summary>
    ''' The value object for this parser. It is Nothing until Init or InitFromValues assigns it, so
    ''' Generate and SetParserValue need one of those to have run first.
    ''' </summary>
    Dim moInfo As StdBooleanInfo

    <Description("Returns true if the data of this type can be cast to the type specified.")>
    Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        ' Plain text is the only cast added to those the base parser allows. The label matches in
        ' any casing because of Option Compare Text.
        Select Case vsDataType
            Case "SIMPLETEXT"
                CanCastTo = True
            Case Else
                CanCastTo = MyBase.CanCastTo(vsDataType)
        End Select
    End Function

    <Description("Casts Data from the Native format to the type specified.")>
    Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                         <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
                         <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
                         <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
        Dim loFrom As StdBooleanInfo
        Dim loInfo As SimpleTextInfo

        ' Only the plain-text target is handled, and for any other type roCastObject is left as
        ' the caller passed it. This label differs in case from the one in CanCastTo but still
        ' matches under Option Compare Text.
        Select Case vsDataType
            Case "SimpleText"
                ' The source must be this parser's own value object, because DirectCast throws for
                ' any other type.
                loFrom = DirectCast(voCastFromObject, StdBooleanInfo)
                ' The new text object is tied to the same element as the Boolean it came from.
                loInfo = New SimpleTextInfo(loFrom.BelongsToElement)
                loInfo.TextValue = loFrom.Value
                roCastObject = loInfo

        End Select

    End Sub

    ''' <summary>
    ''' Each of the three control factories below returns a new control on every call rather than a
    ''' shared instance.
    ''' </summary>
    Public Overrides Function DesignDataObject() As Object
        DesignDataObject = New ucBoolDesignControl
    End Function
    Public Overrides Function DisplayDataObject() As Object
        DisplayDataObject = New ucBooleanDisplay

    End Function
    Public Overrides Function EditDataObject() As Object
        EditDataObject = New ucBoolean
    End Function
    <Description("The User-readable name for the Data Type of the Parser.")>
    Public Overrides Function DisplayName() As String
        DisplayName = "Boolean"
    End Function
    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")>
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        ' Starts from the base parser's functions and appends the two Boolean ones. Apart from the
        ' empty name, these are exactly the names Generate recognises.
        FunctionName = MyBase.FunctionName(voContextTemplate)

        FunctionName.Add(New ParserFunction("VALUE", "The boolean value ('true' or 'false')"))
        FunctionName.Add(New ParserFunction("NOT", "NOT the boolean value"))
    End Function

    <Description("Generates the Output Script for a single function.")>
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Engine.Element, _
                                  <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
                                  <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
                                  <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
                                  <Description("The target Output Script.")> ByVal voScript As ScriptOutput)
        'The only thing supported is the boolean value

        If (vcolScripts.Count > 0) Then
            ' Boolean functions take no inner scripts, so any parameter is reported as an error
            ' and nothing is written.
            voScript.ScriptError("Unexpected parameters")
            Exit Sub
        End If

        Dim lbValue As Boolean
        ' Reads the held value, which requires moInfo to have been set by Init or InitFromValues.
        lbValue = moInfo.Value

        Select Case vsFunction
            ' An empty function name is treated as VALUE. CStr gives "True" or "False", so a
            ' stored true writes True for VALUE and False for NOT.
            Case "VALUE", ""
                voScript.ScriptWrite(CStr(lbValue))
            Case "NOT"
                voScript.ScriptWrite(CStr((Not lbValue)))
            Case Else
                ' Unknown names are reported as a script error.
                voScript.ScriptError("Unrecognised function name")
        End Select
    End Sub

    Public Overrides Function HelpOverviewContext() As String
        HelpOverviewContext = HelpFileSuffix("boolean")
    End Function
    <Description("Gets the unique programmatic name of the Parser.")>
    Public Overrides Function NativeType() As String
        NativeType = "StdBoolean"
    End Function
    ''' -------------------------------------------------------------------
    ''' SUMMARY:    Returns and accepts operators
    ''' -------------------------------------------------------------------
    <Description("Returns a string collection of operators that can be used with this Parser.")>
    Public Overrides Function CanCalculateFromOperator() As Collection

        ' Extends the base operator list with exactly the three operators Combine evaluates. An
        ' operator added here without a matching Case in Combine would raise an error there.
        CanCalculateFromOperator = MyBase.CanCalculateFromOperator()

        CanCalculateFromOperator.Add("AND")
        CanCalculateFromOperator.Add("OR")
        CanCalculateFromOperator.Add("XOR")


    End Function

    <Description("Performs a calculation on two operands using the specified operator.")>
    Public Overrides Sub Combine(<Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
                                <Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, _
                                    <Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
                                    <Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
                                    <Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, _
                                    <Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
                                    <Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
                                    <Description("The context in which the Combination is taking place.")> ByVal voContext As Node)
        ' ------------------------------------------------------------------------------
        ' SUMMARY:  Combines the values of voObject1 and voObject2, as indicated by
        '           vsOperator.
        '           Called before any binding of the children, just allows derived
        '           parsers to have a crack at setting the roObjectOut directly
        ' ------------------------------------------------------------------------------
        Dim laValues(2) As StdBooleanInfo, loBool As StdBooleanInfo

        ' Both operands must be convertible to Boolean, otherwise roObjectOut is left untouched
        ' and no error is raised. Slot 0 of laValues is not used, and slots 1 and 2 receive the
        ' cast left and right operands.
        If CanCastDataFrom(voParser1) AndAlso CanCastDataFrom(voParser2) Then
            ' Cast the children objects
            CastDataFrom(voObject1, voParser1, laValues(1), voContext)
            '-----------------------
            CastDataFrom(voObject2, voParser2, laValues(2), voContext)
            '-----------------------
            ' Now perform any operation here
            loBool = New StdBooleanInfo(voContext.NodeOfElement)
            ' Example: with left true and right false, AND gives false, OR gives true and XOR
            ' gives true. Operator names match in any case.
            Select Case vsOperator
                Case "AND"
                    ' Cast the result.
                    loBool.Value = laValues(1).Value And laValues(2).Value
                Case "OR"
                    ' Cast the result.
                    loBool.Value = laValues(1).Value Or laValues(2).Value
                Case "XOR"
                    ' Cast the result.
                    loBool.Value = laValues(1).Value Xor laValues(2).Value
                Case Else
                    ' Any operator outside the three raises an error before roObjectOut is
                    ' assigned.
                    Err.Raise(vbObjectError, , "Unknown Boolean Operator '" & vsOperator & "'")
            End Select
            roObjectOut = loBool
        End If
        '-----------------------
        ' Our base does not have a business object.
    End Sub


    ' ----------------------------------------------------------------------------------------------
    <Description("Initialises the Parser from Element Property Data.")>
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, _
                              <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        ' Base initialisation runs first. The value object then loads the stored Boolean for this
        ' property, or the design-time default when none is stored.
        MyBase.Init(voSourceElement, voVarDef)

        moInfo = New StdBooleanInfo(voSourceElement, voVarDef)

    End Sub

    <Description("Initialises the Parser from calculated Data.")>
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
        ' ----------------------------------------------------------------------------------------------
        MyBase.InitFromValues(voObject)

        ' Adopts the calculated object by reference rather than copying it. CType throws if the
        ' object is not a StdBooleanInfo.
        moInfo = CType(voObject, StdBooleanInfo)
    End Sub

    <Description("Gets the object that represents the data of the Parser.")>
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            ' Returns the same instance the parser holds, so changes made through it affect this
            ' parser.
            ObjectValue = moInfo
        End Get
    End Property


    <Description("Called to set the boolean value.")>
    Public Sub SetParserValue(<Description("A string value. '1' or 'true' sets the value to true; otherwise false.")> ByVal vsInitString As String) Implements ISetParserValue.SetParserValue
        Dim lb As Boolean

        ' Only "1" and "true", in any casing, give true. Anything else, such as "0" or "yes",
        ' gives false.
        If vsInitString = "1" Or vsInitString = "true" Then
            lb = True
        Else
            lb = False
        End If
        ' The value is changed in memory and then saved at once, so every call persists.
        moInfo.Value = lb
        moInfo.Save()
    End Sub

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")>
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        ' A new settings object is built from the property definition on every call.
        DesignTimeSettings = New StdBooleanDesignTimeSettings(voPropertyVarDef)
    End Function

End Class
