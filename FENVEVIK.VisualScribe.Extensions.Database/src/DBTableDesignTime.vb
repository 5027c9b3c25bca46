' Parses the "Database Table (Design Time)" data type, whose table is fixed at design time rather
' than chosen at run time. Init builds a DBTableDesignTimeInfo, and that one object serves both as
' the TableInfo the base DBTable works with and as the exposed ObjectValue. Init must therefore
' run before either property is read, or both return Nothing. Design-time editing uses a
' ucTableDTDesignControl, and settings come from a DBTableDesignTimeDesignTimeSettings built for
' the property definition. Casting to the base parser's native type passes the value through
' unchanged, and every other cast is left to DBTable.
Option Compare Text


<System.ComponentModel.Description("Parser class for 'Database Table (Design Time)' data type.")> _
Public Class DBTableDesignTime
    Inherits DBTable

#Region "  Member Variables  "
    Private moInfo As DBTableDesignTimeInfo
#End Region

    Public Overrides Function HelpOverviewContext() As String
        HelpOverviewContext = HelpFileSuffix("DBTableDt")
    End Function

    <System.ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        ' This differs from MyBase.NativeType, which is the type the cast methods below treat as a
        ' pass-through.
        NativeType = "DBTableDT"
    End Function
    <System.ComponentModel.Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        DisplayName = "Database Table (Design Time)"
    End Function

    <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<System.ComponentModel.Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As VisualScribe.Engine.Element, _
                              <System.ComponentModel.Description("The Property represented by this Parser.")> ByVal voVarDef As VisualScribe.Engine.VarDefinition)
        ' Each call replaces the value object, so TableInfo and ObjectValue reflect only the
        ' latest Init.
        moInfo = New DBTableDesignTimeInfo(voSourceElement, voVarDef)
    End Sub
    <System.ComponentModel.Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<System.ComponentModel.Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        ' Under Option Compare Text this Select matches type names case-insensitively.
        Select Case vsDataType
            ' The value object derives from DBTableInfo, so it already fits the base parser's type
            ' and needs no conversion.
            Case MyBase.NativeType
                Return True

        End Select
        Return MyBase.CanCastTo(vsDataType)
    End Function

    <System.ComponentModel.Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<System.ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <System.ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As VisualScribe.Engine.ParserValueObject, _
                                   <System.ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As VisualScribe.Engine.ParserValueObject, _
                                   <System.ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As VisualScribe.Engine.Node)
        Select Case vsDataType
            Case MyBase.NativeType
                ' The same object is handed back, not a copy, so changes through either reference
                ' are shared.
                roCastObject = voCastFromObject
            Case Else
                ' Any other target type, including unknown ones, is decided by the base parser.
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select
    End Sub

    Public Overrides Function DesignDataObject() As Object
        ' Each call creates a fresh design control instance.
        DesignDataObject = New ucTableDTDesignControl()
    End Function
    Public Overrides Function EditDataObject() As Object

    End Function

    <System.ComponentModel.Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overloads Overrides Function DesignTimeSettings(<System.ComponentModel.Description("The specified Property definition")> ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition) As VisualScribe.Engine.DesignTimeSettings
        ' A new settings object is created on every call, bound to the given property definition.
        Return New DBTableDesignTimeDesignTimeSettings(voPropertyVarDef)
    End Function

    Protected Overrides ReadOnly Property TableInfo() As DBTableInfo
        Get
            ' TableInfo and ObjectValue return the same moInfo instance.
            Return moInfo
        End Get
    End Property

    <System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As VisualScribe.Engine.ParserValueObject
        Get
            Return moInfo
        End Get
    End Property
End Class
