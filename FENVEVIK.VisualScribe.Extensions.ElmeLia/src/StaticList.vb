' Implements a list data type whose items are fixed at design time and whose value is the single
' item the user picks. StaticList is the parser. It builds a StaticListInfo value object from its
' element and property definition on first use, or takes one handed in through InitFromValues, and
' treats that value as a SelectableList for casting. StaticListInfo keeps the selected item in
' memory and mirrors its ItemValue into the SELECTEDVALUE node of the property XML on save and
' restore. StaticListDesignTimeSettings reads the item list, hide flag and default item value from
' the property configuration and writes them back, with StaticListList turning ITEMS/ITEM nodes
' into list items and back again. Option Compare Text makes the string comparisons in this file
' case-insensitive, including item-value matching and the cast type names.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml.XPath
Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility

#Region "Parser that asks the user to select an item from a static list"
<ComponentModel.Description("Parser class for 'Static List' data type.")> _
Public Class StaticList
    Inherits SelectableList

    ''' <summary>
    ''' Cached value object; Nothing until ObjectValue first builds it or InitFromValues supplies
    ''' one.
    ''' </summary>
    Private moInfo As StaticListInfo

    Public Overrides Function DesignDataObject() As Object
        Return New ucStaticListDesignControl
    End Function

    <ComponentModel.Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Static List"
    End Function

    Public Overrides Function EditDataObject() As Object
        Return New ucStaticList
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("staticlist")
    End Function

#Region "Properties"
    <ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "StaticList"
    End Function

#End Region

#Region "Instance methods"
    <ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<ComponentModel.Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, _
                              <ComponentModel.Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
    End Sub

    <ComponentModel.Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<ComponentModel.Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)

        ' Replaces any value built earlier with the supplied one; the CType fails at run time if
        ' the object is not a StaticListInfo.
        moInfo = CType(voObject, StaticListInfo)
    End Sub

    <ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            ' Built on first access from SourceElement and SourceVarDef, which Init hands to the
            ' base class; later reads return the same instance.
            If moInfo Is Nothing Then
                moInfo = New StaticListInfo(SourceElement, SourceVarDef)
            End If

            Return moInfo

        End Get
    End Property

    Protected Overrides Function ListInfo() As ListInfo
        Return ObjectValue
    End Function

    <ComponentModel.Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<ComponentModel.Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        ' Only the SelectableList target is handled here and other type names go to the base
        ' class; under Option Compare Text the match ignores case.
        Select Case vsDataType
            Case "SelectableList"
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select
    End Function

    <ComponentModel.Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
                                   <ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
                                   <ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
        Select Case vsDataType
            Case "SelectableList"
                ' No conversion is needed because StaticListInfo is itself a SelectableListInfo,
                ' so the same object reference is returned.
                roCastObject = voCastFromObject
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select
    End Sub

    <ComponentModel.Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<ComponentModel.Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As Engine.DesignTimeSettings
        ' A new settings object is built on each call, so each call re-reads the property
        ' configuration.
        Return New StaticListDesignTimeSettings(voPropertyVarDef)
    End Function
#End Region

End Class
#End Region

#Region "Value Object class"
<ComponentModel.Description("'Static List' data type Value Object.")> _
Public Class StaticListInfo
    Inherits SelectableListInfo

    Private moConfigXML As XmlNode
    Private moSelItem As ListItem
    ''' <summary>
    ''' SELECTEDVALUE node in the property XML, bound by pInit; psSelValue reads and writes through
    ''' it.
    ''' </summary>
    Private moSelValueXML As XmlNode
    ''' <summary>
    ''' Stays Nothing for instances built from an explicit list, in which case no default item
    ''' applies.
    ''' </summary>
    Private moDesignSettings As StaticListDesignTimeSettings
    Private moList As ListBase


    <ComponentModel.Description("Creates a new instance.")> _
    Public Sub New(<ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
                   <ComponentModel.Description("A List of Items.")> ByVal voList As ListBase, _
                   <ComponentModel.Description("The Item Value that identifies the selected item.")> ByVal vsSelectedValue As String)
        ' No property definition is passed, so this instance has no design settings and no
        ' SELECTEDVALUE node; the selection comes only from matching vsSelectedValue against
        ' voList.
        MyBase.New(voBelongsToElement, Nothing)
        Me.moList = voList
        pInitSelItem(vsSelectedValue)
    End Sub
    <ComponentModel.Description("Creates a new instance (Property Node values).")> _
    Public Sub New(<ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
                   <ComponentModel.Description("The Node definition to which this value belongs.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
        ' The property's design settings supply both the item list and the default item value used
        ' by pInitSelItem.
        moDesignSettings = voPropertyVarDef.DesignTimeSettings
        moList = moDesignSettings.StaticList
        pInit()
    End Sub

    Private Sub pInit()
        ' Binds to the SELECTEDVALUE node before reading the stored value, because psSelValue
        ' works through moSelValueXML.
        moSelValueXML = AddSingleNode(Me.PropertyXML, "SELECTEDVALUE")
        pInitSelItem(psSelValue)
    End Sub


    Private Sub pInitSelItem(ByVal vsSelValue As String)
        Dim oTempItem As ListItem
        ' An empty stored value falls back to the design-time default. For example, a stored ""
        ' with DefaultItemValue "B" selects the item whose ItemValue is "B". Without design
        ' settings no default is applied.
        If vsSelValue = "" AndAlso CBool(Not moDesignSettings Is Nothing) Then
            vsSelValue = moDesignSettings.DefaultItemValue
        End If
        If vsSelValue <> "" Then
            ' Scans the whole list without stopping, so if several items share the value the last
            ' one is kept; if none match, moSelItem is left unchanged.
            For Each oTempItem In moList
                If oTempItem.ItemValue = vsSelValue Then
                    moSelItem = oTempItem
                End If
            Next
        End If
    End Sub

    Private Property psSelValue() As String
        Get
            Return GetAttribute(moSelValueXML, "Value")
        End Get
        Set(ByVal s As String)
            SetAttribute(moSelValueXML, "Value", s)
        End Set
    End Property


    Public Overrides Function SelectedItem() As ListItem
        Return moSelItem
    End Function

    Public Overrides Sub SetSelectedValue(ByVal vsSelectedValue As String)
        Dim oItem As ListItem
        ' Clears the selection first, so an unmatched value leaves nothing selected; unlike
        ' pInitSelItem, the first matching item wins here.
        Me.moSelItem = Nothing
        For Each oItem In ListOfItems()
            If oItem.ItemValue = vsSelectedValue Then
                Me.moSelItem = oItem
                Exit For
            End If
        Next
    End Sub

    Public Overrides Function ListOfItems() As ListBase
        ' Falls back to the design settings' list when no explicit list was given.
        If moList Is Nothing Then
            Return moDesignSettings.StaticList
        Else
            Return moList
        End If
    End Function

    Protected Overrides Sub OnSave()
        ' Writes an empty string when nothing is selected, so the stored value is cleared rather
        ' than left holding the previous item.
        If SelectedItem() Is Nothing Then
            psSelValue = ""
        Else
            psSelValue = SelectedItem().ItemValue
        End If
    End Sub


    Protected Overrides Sub OnRestoreFromPropertyXML()
        ' Drops the in-memory selection before re-reading, so a missing or unmatched stored value
        ' with no usable default leaves nothing selected.
        moSelItem = Nothing
        pInit()
    End Sub

End Class
#End Region

#Region "Design object and class"

<ComponentModel.Description("'Static List' data type design time settings.")> _
Public Class StaticListDesignTimeSettings
    Inherits DesignTimeSettings

    Private moList As StaticListList

    Private moHide As CustomProperty
    Private mbHide As Boolean

    Private moDefault As CustomProperty
    Private msDefault As String = ""

    <ComponentModel.Description("Creates a new instance.")> _
     Public Sub New(<ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)
        ' The item list is read from ITEMS/ITEM under the property's configuration node.
        moList = New StaticListList(voPropertyVarDef.Configuration.XMLNode)

        moHide = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("HIDE")
        ' Any value that Val reads as non-zero counts as hidden. For example, "1" gives True,
        ' while "" or "0" give False.
        mbHide = Not (Val(moHide.Value("Value")) = 0)

        moDefault = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("ITEMVALUE")
        ' Item value that StaticListInfo falls back to when no selection has been stored.
        msDefault = moDefault.Value("Value")

    End Sub

    <ComponentModel.Description("Sets/gets a value the indicates if any interface is presented to the user at Script Building Time.")> _
    Public Property HideFromUser() As Boolean
        Get
            Return mbHide
        End Get
        Set(ByVal Value As Boolean)
            mbHide = Value
        End Set
    End Property

    <ComponentModel.Description("Sets/gets a value the indicates if any interface is presented to the user at Script Building Time.")> _
    Public Property DefaultItemValue() As String
        Get
            Return msDefault
        End Get
        Set(ByVal Value As String)
            msDefault = Value
        End Set
    End Property

    <ComponentModel.Description("Returns the list of items created at design time.")> _
             Public ReadOnly Property StaticList() As StaticListList
        Get
            Return moList
        End Get
    End Property

    Protected Overrides Sub SaveToProperty()

        ' Writes the hide flag as "1" or "0" to match how the constructor parses it, then writes
        ' the default value and the item list back to the configuration.
        moHide.Value("Value") = IIf(mbHide, "1", "0")
        moDefault.Value("Value") = msDefault

        Me.moList.Save()


    End Sub

End Class

#End Region

#Region "Value object list class for creating list items at design time"
<ComponentModel.Description("A ListBase list created at design time for the 'Static List' parser.")> _
Public Class StaticListList
    Inherits ListBase

    Private moConfigXML As XmlNode

    ''' <summary>
    ''' Loads one ListItem per ITEMS/ITEM node in document order, taking its Display and ItemValue
    ''' attributes.
    ''' </summary>
    Friend Sub New(ByVal voConfigXML As XmlNode)
        Me.moConfigXML = voConfigXML

        Dim oItem As XmlNode

        For Each oItem In moConfigXML.SelectNodes("ITEMS/ITEM")
            List.Add(New ListItem(GetAttribute(oItem, "Display"), _
                                  GetAttribute(oItem, "ItemValue")))
        Next
    End Sub

    <ComponentModel.Description("Adds a list item to the list.")> _
    Public Overloads Sub Add(<ComponentModel.Description("The item to be added.")> ByVal voItem As ListItem)
        ' Changes only the in-memory list; the configuration XML is updated only when Save runs.
        Me.List.Add(voItem)
    End Sub

    <ComponentModel.Description("Removes a list item from the list.")> _
    Public Sub Remove(<ComponentModel.Description("The item to be remove.")> ByVal voItem As ListItem)
        Me.List.Remove(voItem)
    End Sub

    Friend Sub Save()
        OnSave()
    End Sub

    Protected Function XML() As XmlNode
        Return moConfigXML
    End Function

    Protected Overridable Sub OnSave()
        Dim oItem As ListItem
        Dim oSettingsNode As XmlNode
        Dim oXMLItem As XmlNode

        ' RemoveAll empties the ITEMS node, which is then rebuilt with one ITEM per current list
        ' entry, so removed items disappear from the XML and the order follows the list.
        oSettingsNode = AddSingleNode(Me.moConfigXML, "ITEMS")
        oSettingsNode.RemoveAll()

        For Each oItem In Me
            oXMLItem = AddNode(oSettingsNode, "ITEM")
            SetAttribute(oXMLItem, "Display", oItem.DisplayValue)
            SetAttribute(oXMLItem, "ItemValue", oItem.ItemValue)
        Next
    End Sub

End Class
#End Region
