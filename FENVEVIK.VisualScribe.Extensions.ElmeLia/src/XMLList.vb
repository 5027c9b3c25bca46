' Adapts the XML List data type to the parser framework on top of SimpleList. Init or
' InitFromValues sets a single XMLListInfo value object, and ObjectValue and ListInfo both return
' it, so the base list logic and callers share one instance. A cast to "List" turns that object
' into a plain SimpleListInfo built from its parsed items. Design-time settings and the editor
' control come from the companion XMLListDesignTimeSettings and ucXMLListDesign types.
Option Compare Text
Imports System.ComponentModel
Imports System.Xml
<Description("Parser class for 'XML List' data type.")> _
Public Class XMLList
    Inherits SimpleList

    Private moInfo As XMLListInfo

    Protected Overrides Function CanCastTo(ByVal vsDataType As String) As Boolean
        ' Option Compare Text makes this match case-insensitive, so "list" or "LIST" is also
        ' accepted; any other type name falls through to the base rules.
        Select Case vsDataType
            Case "List"
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select
    End Function

    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <Description("The Object Data in Native format.")> ByVal voCastFromObject As VisualScribe.Engine.ParserValueObject, _
                                   <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As VisualScribe.Engine.ParserValueObject, _
                                   <Description("The Context in which the casting takes place.")> ByVal voCastingContext As VisualScribe.Engine.Node)

        Dim loInfo As XMLListInfo
        Dim loListInfo As SimpleListInfo
        Select Case vsDataType
            Case "List"
                ' The source must be an XMLListInfo, or DirectCast throws InvalidCastException.
                ' ListOfItems parses the XML on first use, so this cast can also raise the parse
                ' error from XMLListInfo.SourceXML.
                loInfo = DirectCast(voCastFromObject, XMLListInfo)
                loListInfo = New SimpleListInfo(DirectCast(voCastFromObject, XMLListInfo).BelongsToElement, loInfo.ListOfItems())
                roCastObject = loListInfo
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select
    End Sub

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("xmlscript")
    End Function

    Public Overrides Function NativeType() As String
        Return "XMLList"
    End Function

    Public Overrides Function DisplayName() As String
        Return "XML List"
    End Function

    <Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Collection
        ' Returns an empty collection, so no operators are offered for this type.
        Dim loColl As New Collection
        Return loColl
    End Function

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As VisualScribe.Engine.Element, _
                              <Description("The Property represented by this Parser.")> ByVal voVarDef As VisualScribe.Engine.VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
        ' Replaces any earlier value object; the new one holds no parsed XML or list until
        ' ListOfItems is first called.
        Me.moInfo = New XMLListInfo(voSourceElement, voVarDef)

    End Sub

    Public Overrides Function DesignTimeSettings(ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition) As VisualScribe.Engine.DesignTimeSettings
        Return New XMLListDesignTimeSettings(voPropertyVarDef)
    End Function

    Public Overrides Function DesignDataObject() As Object
        Return New ucXMLListDesign
    End Function

    Public Overrides Sub InitFromValues(ByVal voObject As VisualScribe.Engine.ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' Adopts the supplied object as the shared value; anything that is not an XMLListInfo
        ' makes DirectCast throw.
        Me.moInfo = DirectCast(voObject, XMLListInfo)
    End Sub

    Public Overrides ReadOnly Property ObjectValue() As VisualScribe.Engine.ParserValueObject
        Get
            Return Me.moInfo

        End Get
    End Property

    Protected Overrides Function ListInfo() As ListInfo
        Return Me.moInfo
    End Function

End Class
