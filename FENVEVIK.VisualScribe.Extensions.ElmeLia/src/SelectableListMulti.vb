Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine

''' -----------------------------------------------------------------------------
''' <summary>
''' Parser class for 'Simple List (multi select)' data type. 
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	8/03/2007	Created
'''	15/06/2007	All non-deprecated, non-specified functions are now
'''								passed to SimpleList as listed in help.
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("Parser class for 'Simple List (multi select)' data type.")> _
Public Class SelectableListMulti
    Inherits SimpleList


#Region " Constructor(s) "


#End Region

#Region " Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the ListInfo object as a SelectableListMultiInfo object
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Protected Overridable Function SelectedListInfo() As SelectableListMultiInfo
        ' Throws InvalidCastException if ListInfo holds any other kind of list info; a Nothing
        ' ListInfo comes back as Nothing.
        Return CType(Me.ListInfo, SelectableListMultiInfo)
    End Function

#End Region

#Region " Overrides "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adds other functions to those of the Simple List Parser class.  See help for
    ''' information on these functions.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
	Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
		' Starts from the inherited Simple List functions so they stay available, then appends the
		' multi-select ones after them.
		Dim colFunctions As Collection = MyBase.FunctionName(voContextTemplate)
		With colFunctions
            ' These names must match the Case labels in Generate; Option Compare Text makes that
            ' match case-insensitive, so "selcount" is handled as SELCOUNT.
            .Add(New ParserFunction("NONESELECTED", "'True' if no item has been selected"))
            .Add(New ParserFunction("ALLSELECTED", "'True' if all items have been selected"))
            .Add(New ParserFunction("SELCOUNT", "The number of selected items"))
            .Add(New ParserFunction("ITEM.ISSELECTED", "'True' if the current item in the loop is selected."))
            .Add(New ParserFunction("SELECTEDITEMS", "Loops through only the selected items."))
        End With
        Return colFunctions
	End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns nothing as there is no dialog associated with this custom element
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
	Overrides Function EditDataObject() As Object
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Displays the value of the object as a list with checkboxes indicating
    ''' the selected status of the list elements.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
	Overrides Function DisplayDataObject() As Object
        Return New ucListDisplay
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Generates the script for a Parser 
	''' </summary>
	''' <remarks>
    ''' 
    ''' Deprecated functions are:
    '''     LISTOFSELECTED              superseded by SELECTEDITEMS
    '''     ITEMS.ISSELECTED	        superseded by ITEM.ISSELECTED
    ''' 
	''' </remarks>
	''' <history>
	''' 	15/06/2007	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	Public Overrides Sub Generate(ByVal voContextElement As Element, ByVal voContextVarDef As VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As ScriptOutput)

		' Every case below reads SelectedListInfo, which depends on ListInfo being set.
		If Me.ListInfo Is Nothing Then
			voScript.ScriptError("Unable to locate the List definition")
		End If

		' With Option Compare Text this Select Case ignores case; anything not matched here goes
		' to the Simple List parser.
		Select Case vsFunction

            Case "NONESELECTED"
                ' CStr of a Boolean writes "True" or "False", the values the function descriptions
                ' promise.
                voScript.ScriptWrite(CStr(Me.SelectedListInfo.SelectedItems.Count = 0))

            Case "ALLSELECTED"
                ' Only the counts are compared; e.g. 3 selected out of 3 items gives True, and an
                ' empty list with no selection also gives True (0 = 0).
                voScript.ScriptWrite(CStr(Me.SelectedListInfo.SelectedItems.Count = Me.SelectedListInfo.ListOfItems.Count))

            Case "SELCOUNT"
                voScript.ScriptWrite(CStr(Me.SelectedListInfo.SelectedItems.Count))

            Case "SELECTEDITEMS"
                ' The single parameter is the script body that is repeated once per selected item.
                If vcolScripts.Count <> 1 Then
                    voScript.ScriptError(voContextElement.Name & ".SELECTEDITEMS must be used with one parameter")
                End If
                ' Collection is 1-based, so Item(1) is the first and only script.
                Dim oScript As Xml.XmlNode = CType(vcolScripts.Item(1), System.Xml.XmlNode)

                ' The outer iteration state is saved so that a loop nested inside another ITEMS or
                ' SELECTEDITEMS loop hands back the outer item and number when it finishes.
                Dim oOldListItem As ListItem = Me.moIterationItem
                Dim nOldIterationNum As Integer = Me.mnIterationNum
                Dim oListBase As ListBase = Me.moIterationItems
                Try
                    ' Numbering restarts at 1 for the first selected item because the counter is
                    ' incremented before each body is generated.
                    mnIterationNum = 0
                    moIterationItems = Me.SelectedListInfo.SelectedItems
                    ' The loop variable is the field itself, so functions inside the body, such as
                    ' ITEM.ISSELECTED, see the current item through moIterationItem.
                    For Each moIterationItem In moIterationItems
                        mnIterationNum += 1
                        voContextElement.GenerateScript(oScript)
                    Next
                Catch oE As Exception
                    Call LogAndThrow(oE)
                Finally
                    ' Restored in Finally so the outer loop state comes back even when generating
                    ' the body throws.
                    Me.moIterationItem = oOldListItem
                    Me.mnIterationNum = nOldIterationNum
                    Me.moIterationItems = oListBase
                End Try

            Case "ITEM.ISSELECTED"
                ' Nothing here means no enclosing loop has set a current item.
                If moIterationItem Is Nothing Then
                    voScript.ScriptError(voContextVarDef.Name & "." & vsFunction & " can only be used inside a .ITEMS or .SELECTEDITEMS function")
                End If
                ' Inside SELECTEDITEMS the current item is taken from SelectedItems itself, so the
                ' test only tells items apart inside an ITEMS loop.
                voScript.ScriptWrite(CStr(Me.SelectedListInfo.SelectedItems.Contains(Me.moIterationItem)))

            Case Else    ' Otherwise, the function will be passed to the Simple List Parser
                MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)

        End Select

    End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
    ''' Returns true if the data type can be cast to the given data type.  This 
    ''' Parser can be cast to any data type that Simple List can, as well as the 
    ''' List data type.
	''' </summary>
    ''' <param name="vsDataType"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	15/06/2007	Created
	''' </history>
	''' -----------------------------------------------------------------------------
    Protected Overrides Function CanCastTo(ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            ' Must stay in step with CastTo, which is the only place a "List" value is actually
            ' produced.
            Case "List"
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select
    End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
    ''' Casts Data from this data type to the given data type.  The only new 
    ''' cast allowed is the creation of a SimpleListInfo object from the 
    ''' SelectableListMultiInfo object.  Otherwise the function is delegated to 
    ''' SimpleList.
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	15/06/2007	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Casts Data from the Native format to the type specified.")> Protected Overrides Sub CastTo(<System.ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
		<System.ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
		<System.ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
		<System.ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)

        Dim oNewObject As SimpleListInfo

        ' A "List" cast keeps only the selected items; unselected items of the source list are not
        ' carried into the new SimpleListInfo.
        Select Case vsDataType
            Case "List"
                ' Fails if the value being cast is not a SelectableListMultiInfo.
                With CType(voCastFromObject, SelectableListMultiInfo)
                    oNewObject = New SimpleListInfo(.BelongsToElement, .SelectedItems)
                End With
                roCastObject = oNewObject
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select

	End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the main Help topic.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
	Overrides Function HelpOverviewContext() As String
		HelpOverviewContext = Me.HelpFileSuffix("slms")
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
    ''' Returns the Native Data Type as 'SelectableListMulti'.
	''' </summary>
	''' <remarks>
    ''' 
	''' </remarks>
	''' <history>
	''' 	15/06/2007	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	Overrides Function NativeType() As String
		NativeType = "SelectableListMulti"
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the Data Type Name for this Parser.
    ''' </summary>
    ''' <returns>
    ''' [string]   The Data Type Name for this Parser.
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
	Overrides Function DisplayName() As String
		DisplayName = "Simple List (multi select)"
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Returns a string collection of operators that can be used with this Parser.
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	15/06/2007	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Returns a string collection of operators that can be used with this Parser.")> Overrides Function CanCalculateFromOperator() As Collection
		' An empty collection means no operators can be used with this data type.
		CanCalculateFromOperator = New Collection
	End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Makes sure a SelectableListMulti cannot be used as a Property.
    ''' </summary>
    ''' <param name="voSourceElement"></param>
    ''' <param name="voVarDef"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> Public Overrides Sub Init(<System.ComponentModel.Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <System.ComponentModel.Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        ' Compares the exact runtime type, so subclasses of SelectableListMulti skip this check
        ' and go on to the base initialisation.
        If MyClass.GetType Is GetType(SelectableListMulti) Then
            Throw New System.ApplicationException("You cannot use the 'Simple List (multi select)' data type as a Property.")
        Else
            MyBase.Init(voSourceElement, voVarDef)
        End If
    End Sub

#End Region

End Class
