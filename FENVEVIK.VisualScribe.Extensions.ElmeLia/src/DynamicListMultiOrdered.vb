Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Utility


''' <summary>Parser class for 'Dynamic List (multiple select ordered)' data type.</summary>    
Public Class DynamicListMultiOrdered

    Inherits DynamicListMulti


    '------------
    ' Properties
    '------------

    ' Overrides
    ''' <summary>The User-readable name for the Data Type of the Parser.</summary>
    Public Overrides Function DisplayName() As String
        Return "Dynamic List (multiple select ordered)"
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("dlmo")
    End Function

    ''' <summary>Gets the unique programmatic name of the Parser.</summary>    
    Public Overrides Function NativeType() As String
        Return "DynamicListMultiOrdered"
    End Function


    ''' <summary>Returns the default object that is displayed in VisualScribe at design time.</summary>
    ''' <remarks>This is required only to return an object.  It is not required that this actually display anything.  A Microsoft .NET User Control is recommended for any design-time object, to get full RAD compatibility.</remarks>        
    Public Overrides Function DesignDataObject() As Object
        Return New ucDLMOrderedDesignControl
    End Function

    ''' <summary>Initialises the Parser from Element Property Data.</summary>
    ''' <param name="voSourceElement">The Element of which the Parser represents a Property.</param>
    ''' <param name="voVarDef">The Property represented by this Parser.</param>        
    Public Overrides Sub Init(ByVal voSourceElement As Engine.Element, ByVal voVarDef As VarDefinition)

        MyBase.Init(voSourceElement, voVarDef)

    End Sub

    ''' <summary>Initialises the Parser from calculated Data.</summary>
    ''' <param name="voObject">The custom object defined by this Parser.</param>
    ''' <remarks>This is used, among other things, when a fully-initialised Parser needs to be used for intellisense purposes only.</remarks>        
    Public Overrides Sub InitFromValues(ByVal voObject As ParserValueObject)

        MyBase.InitFromValues(voObject)

        ' Stored after the base init so that ObjectValue returns this object rather than
        ' building a new one. The object must be a DynamicListMultiOrderedInfo, or the
        ' implicit conversion fails.
        moInfo = voObject

    End Sub

    Private moInfo As DynamicListMultiOrderedInfo

    ''' <summary>Gets the object that represents the data of the Parser.</summary>
    Public Overrides ReadOnly Property ObjectValue() As Engine.ParserValueObject
        Get

            ' Created lazily from the source element and definition when InitFromValues has
            ' not supplied one.
            If moInfo Is Nothing Then
                moInfo = New DynamicListMultiOrderedInfo(SourceElement(), SourceVarDef())
            End If

            Return moInfo

        End Get
    End Property


    Protected Overrides Function ListInfo() As ListInfo

        Return ObjectValue()

    End Function

    ' Overrides        
    ''' <summary>Returns true if the data of this type can be cast to the type specified.</summary>
    ''' <param name="vsDataType">The specified data type.</param>                        
    Protected Overrides Function CanCastTo(ByVal vsDataType As String) As Boolean

        Select Case vsDataType
            Case "DynamicListMulti"
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select

    End Function

    ''' <summary>Casts Data from the Native format to the type specified.</summary>
    ''' <param name="vsDataType">The Data Type to which to data is to be cast.</param>
    ''' <param name="voCastFromObject">The Object Data in Native format.</param>
    ''' <param name="roCastObject">The Object Data to be returned in the new format.</param>
    ''' <param name="voCastingContext">The Context in which the casting takes place.</param>        
    Protected Overrides Sub CastTo(ByVal vsDataType As String, ByVal voCastFromObject As ParserValueObject, ByRef roCastObject As ParserValueObject, ByVal voCastingContext As Node)

        Select Case vsDataType

            Case "DynamicListMulti"

                ' The ordered value object derives from DynamicListMultiInfo, so it is passed
                ' through as it is rather than converted.
                roCastObject = voCastFromObject

            Case Else

                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)

        End Select

    End Sub

    ' Overridables                
    ''' <summary>Returns the default object that is displayed in VisualScribe when this data can be edited.</summary>
    ''' <remarks>This is required only to return an object.  It is not required that this actually display anything.  A Microsoft .NET User Control is recommended for any design-time object, to get full RAD compatibility.</remarks>        
    Public Overrides Function EditDataObject() As Object

        Return New ucMultiSelectOrdered

    End Function


    ''' <summary>Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.</summary>
    ''' <param name="voPropertyVarDef">The specified Property definition</param>
    Public Overrides Function DesignTimeSettings(ByVal voPropertyVarDef As Engine.VarDefinition) As Engine.DesignTimeSettings

        Return New DynamicListMultiOrderedDesignTimeSettings(voPropertyVarDef)

    End Function

    Protected Overrides Function SelectedListInfo() As SelectableListMultiInfo

        ' Both ListInfo and this method return the same value object, converted implicitly to
        ' the requested base type.
        Return ListInfo()

    End Function
End Class


''' <summary>'Dynamic List (multiple select ordered)' data type design time settings.</summary>
Public Class DynamicListMultiOrderedDesignTimeSettings

    Inherits DynamicListMultiDesignTimeSettings

    Private moMaxAllowed As CustomProperty
    Private mnMaxAllowed As Integer

    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voPropertyVarDef">The Property definition for which to obtain the design time settings.</param>
    Public Sub New(ByVal voPropertyVarDef As Engine.VarDefinition)

        MyBase.New(voPropertyVarDef)

        moMaxAllowed = voPropertyVarDef.Configuration.SubItem("MAXSELECTED")
        ' Val reads leading digits and returns 0 for text without any. "5 items" gives 5,
        ' "2.6" rounds to 3, and unreadable text gives 0, which means no limit.
        mnMaxAllowed = Val(moMaxAllowed.Value("Value"))

    End Sub

    ''' <summary>Sets/gets the maximum number of items that can be selected at any time.</summary>
    Public Property MaxAllowed() As Integer
        Get
            Return mnMaxAllowed
        End Get
        Set(ByVal Value As Integer)
            mnMaxAllowed = Value
        End Set
    End Property

    Protected Overrides Sub SaveToProperty()

        MyBase.SaveToProperty()

        ' The base settings are written first, then the limit goes back into the MAXSELECTED
        ' configuration value.
        moMaxAllowed.Value("Value") = mnMaxAllowed

    End Sub
End Class

''' <summary>'Dynamic List (multiple select ordered)' data type Value Object.</summary>
Public Class DynamicListMultiOrderedInfo

    Inherits DynamicListMultiInfo

    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voBelongsToElement">The Element to which the data belongs to.</param>
    ''' <param name="voPropertyVarDef">The definition of the Node to which the data belongs to.</param>
    Public Sub New(ByVal voBelongsToElement As Element, ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

    End Sub

    Private moSelItems As SelectedListItems
    Private mnMaxItemsAllowed As Integer

    Public Overrides Function SelectedItems() As SelectedListItems

        ' Built once and cached until OnRestoreFromPropertyXML clears it.
        If moSelItems Is Nothing Then
            Dim mboInitialiseList As Boolean

            With CType(DesignTimeSettings(), DynamicListMultiOrderedDesignTimeSettings)
                Dim oSelXML As System.Xml.XmlNode = PropertyXML().SelectSingleNode("SELECTEDITEMS")

                mboInitialiseList = oSelXML Is Nothing AndAlso Not .DefaultUnSelected
                moSelItems = New DLMOISelectedItems(Me)

                pSelItemsInit(moSelItems)

            End With
        End If

        Return moSelItems

    End Function

    Private Sub pSelItemsInit(ByVal voSelList As DLMOISelectedItems)
        Dim oItem As ListItem
        Dim oItemCol As New Collection
        Dim boInitialiseList As Boolean

        voSelList.Clear()

        With CType(DesignTimeSettings(), DynamicListMultiOrderedDesignTimeSettings)
            Dim oSelXML As System.Xml.XmlNode = PropertyXML().SelectSingleNode("SELECTEDITEMS")

            ' Every item starts selected only when nothing has been saved yet and the settings
            ' do not ask for items to start unselected.
            boInitialiseList = oSelXML Is Nothing AndAlso Not .DefaultUnSelected

            For Each oItem In ListOfItems()

                Try
                    ' Collection.Add throws on a repeated key, and keys compare without regard
                    ' to case. The later item is skipped and, when initialising, is not
                    ' selected either.
                    oItemCol.Add(oItem, oItem.ItemValue)
                    If boInitialiseList Then voSelList.Add(oItem)
                Catch oErr As Exception

                End Try


            Next

            If Not boInitialiseList Then

                Dim mnItemCount As Integer = 0
                Dim mnCurrItem As Integer = 0
                ' ITEM nodes without an Index attribute are neither counted nor loaded.
                If oSelXML IsNot Nothing Then mnItemCount = oSelXML.SelectNodes("ITEM[@Index]").Count
                ' Want to load items in correct order
                mnCurrItem = 1
                Dim oXML As XmlNode
                Dim oMultiOptItem As ListItem
                ' Indexes are probed upward from 1 and the count drops only when a node is
                ' found, so gaps in the numbering are stepped over: Index 1, 3 and 4 take four
                ' passes.
                Do While mnItemCount > 0
                    oXML = poGetNode(oSelXML, mnCurrItem)
                    If oXML IsNot Nothing Then
                        oMultiOptItem = Nothing
                        Try
                            ' A saved value no longer in the list throws here and is caught,
                            ' so stale selections are dropped while the rest keep their order.
                            oMultiOptItem = oItemCol.Item(GetAttribute(oXML, "Value"))
                        Catch oE As Exception

                        End Try
                        If oMultiOptItem IsNot Nothing Then voSelList.Add(oMultiOptItem)
                        mnItemCount -= 1
                    End If
                    mnCurrItem += 1
                Loop
            End If

            ' Set list to have Max Items property
            voSelList.MaxAllowed = .MaxAllowed

        End With
    End Sub

    Private Function poGetNode(ByVal voSelXML As XmlNode, ByVal vnIndex As Integer) As XmlNode

        If voSelXML IsNot Nothing Then Return voSelXML.SelectSingleNode("ITEM[@Index='" & CStr(vnIndex) & "']")

    End Function

    Protected Overrides Sub OnSave()

        Dim oSelXML As System.Xml.XmlNode = AddSingleNode(PropertyXML, "SELECTEDITEMS")

        ' Clears the previous ITEM children so deselected items do not linger.
        oSelXML.RemoveAll()

        ' Positions are written from 1 in the current order, matching how pSelItemsInit reads
        ' them back. Selecting C then A saves Index 1 as C and Index 2 as A.
        Dim mnIndex As Integer = 1

        For Each oItem As ListItem In SelectedItems()

            Dim oItemXML As XmlNode = AddUniqueNode(oSelXML, "ITEM", "Index", CStr(mnIndex))

            SetAttribute(oItemXML, "Value", oItem.ItemValue)

            mnIndex += 1

        Next
    End Sub

    Protected Overrides Sub OnRestoreFromPropertyXML()

        MyBase.OnRestoreFromPropertyXML()
        ' Dropping the cached list makes the next SelectedItems call rebuild it from the
        ' restored XML.
        moSelItems = Nothing

    End Sub
End Class

''' <summary>Allows a Selected ListBase collection to be constructed, but with a limited number of selected items.</summary>
Public Class SelectedListItemsLimited

    Inherits SelectedListItems

    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voBaseList">The base list from which items are to be selected.</param>
    Public Sub New(ByVal voBaseList As ListInfo)

        MyBase.New(voBaseList)

    End Sub

    Private mnMaxItemsAllowed As Integer = 0

    ''' <summary>Sets/gets the maximum number of items allowed to be selected.</summary>
    Public Property MaxAllowed() As Integer
        Get
            Return mnMaxItemsAllowed
        End Get
        Set(ByVal Value As Integer)
            mnMaxItemsAllowed = Value
        End Set
    End Property

    Public Overrides Sub Add(ByVal voItem As ListItem)

        ' A limit of zero or less means unlimited. With a limit of 3 and three items already
        ' selected, a fourth Add throws and the list is left unchanged.
        If mnMaxItemsAllowed > 0 AndAlso List.Count >= mnMaxItemsAllowed Then Throw New ApplicationException("Unable to select another item - maximum of " & mnMaxItemsAllowed.ToString & " items reached")

        MyBase.Add(voItem)
    End Sub
End Class

''' <summary>Allows a limited, ordered list of selected items to be constructed.</summary>    
Public Class DLMOISelectedItems

    Inherits SelectedListItemsLimited

    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voBaseList">The base list from which items are to be selected.</param>        
    Public Sub New(ByVal voBaseList As SelectableListMultiInfo)

        MyBase.New(voBaseList)

    End Sub

    ''' <summary>Moves the specified item up one position in the ordered list.</summary>
    ''' <param name="voItem">The item to be moved up.</param>        
    Public Overridable Sub MoveUp(ByVal voItem As ListItem)

        ' Checked first because IndexOf would return -1 for an item not in the list.
        If Not Me.List.Contains(voItem) Then Throw New ApplicationException("Specified item is not one of the selected items")

        Dim mnIndex As Integer = Me.List.IndexOf(voItem)

        ' The first item stays where it is. After the removal, position mnIndex - 1 still
        ' exists, so the insert puts the item one place earlier.
        If mnIndex > 0 Then
            Me.List.Remove(voItem)
            Me.List.Insert(mnIndex - 1, voItem)
        End If

    End Sub

    ''' <summary>Moves the specified item down one position in the ordered list.</summary>
    ''' <param name="voItem">The item to be moved down.</param>        
    Public Overridable Sub MoveDown(ByVal voItem As ListItem)

        If Not Me.List.Contains(voItem) Then Throw New ApplicationException("Specified item is not one of the selected items")

        Dim mnIndex As Integer = Me.List.IndexOf(voItem)

        ' The last item stays where it is. For example, MoveDown(A) on [A, B, C] removes A to
        ' give [B, C], then inserts at 1 to give [B, A, C].
        If mnIndex < (Me.List.Count - 1) Then

            Me.List.Remove(voItem)
            Me.List.Insert(mnIndex + 1, voItem)

        End If


    End Sub

    ''' <summary>Returns the (0-based) position of the specified item.</summary>
    ''' <param name="voItem">The list item the determine the position of.</param>        
    Public Overridable Function IndexOf(ByVal voItem As ListItem) As Integer

        Return Me.List.IndexOf(voItem)

    End Function
End Class
