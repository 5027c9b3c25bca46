Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine


''' -----------------------------------------------------------------------------
''' <summary>
''' 'Simple List (multi select)' data type Value Object.  Designed to hold with
''' list of elements with a selected status.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	6/04/2007	Created
'''	17/06/2007	Repaired SelectedItems function.
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("'Simple List (multi select)' data type Value Object.")> Public MustInherit Class SelectableListMultiInfo
    Inherits ListInfo

#Region " Constructor(s) "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	17/06/2007	Tidied up.  Removed SelectedItems property.
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Creates a new instance for Property instances.")> Public Sub New(<System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As FENVEVIK.VisualScribe.Engine.Element, <System.ComponentModel.Description("The Node definition to which this value belongs.")> Optional ByVal voPropertyVarDef As VarDefinition = Nothing)
        ' Leaving out the property definition passes Nothing to the base, which is how values are
        ' built outside a Property. The class is MustInherit, so each subclass has to supply
        ' SelectedItems; SelectableListMulti reads it for every count, test and loop it generates.
        MyBase.New(voBelongsToElement, voPropertyVarDef)
    End Sub

#End Region

#Region " Properties "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the list of selected items.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	6/04/2007	Created
    '''	17/06/2007	Removed OnSave function (wrong place), and created
    '''								an InitFromValues function to process the passed
    '''								object correctly.
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Returns the list of selected Items.")> Public MustOverride Function SelectedItems() As SelectedListItems

#End Region

End Class
