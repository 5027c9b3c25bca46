Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine

''' -----------------------------------------------------------------------------
''' <summary>
''' Maintains a list of items selected from a source list.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	15/06/2007	Created
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("Maintains a list of items selected from a source list.")> Public Class SelectedListItems
    Inherits ListBase

    ''' <summary>
    ''' Source list against which every added item is checked; it is set only in the constructor.
    ''' </summary>
    Private moBaseList As ListInfo


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    ''' <param name="voBaseList">The source list that supplies the items to be selected.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The source list that supplies the items to be selected.")> ByVal voBaseList As ListInfo)
        ' The source list is not checked here; Add dereferences it, so a Nothing source list fails
        ' on the first Add.
        Me.moBaseList = voBaseList
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' The source list that supplies the items to be selected.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("The source list that supplies the items to be selected.")> Protected Overridable Function BaseList() As ListInfo
        ' Overridable so that a subclass can supply the source list that Add validates against.
        Return Me.moBaseList
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adds an item to the list of selected items.
    ''' </summary>
    ''' <param name="voItem">The item to be added to the list of selected items.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Adds a selected item.")> Public Overridable Overloads Sub Add(<System.ComponentModel.Description("The item to be added to the list of selected items.")> ByVal voItem As ListItem)
        ' An item can only be selected if it is in the source list's ListOfItems; anything else
        ' throws before the selection changes.
        If Not (BaseList.ListOfItems.Contains(voItem)) Then
            Throw New System.ApplicationException("Item to be Selected is not in the list")
        Else
            Me.List.Add(voItem)
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Removes an item from the list of selected items.
    ''' </summary>
    ''' <param name="voItem">The item to be removed from the list of selected items.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	15/06/2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Removes an item from the list of selected items.")> Public Overridable Overloads Sub Remove(<System.ComponentModel.Description("The item to be removed from the list of selected items.")> ByVal voItem As ListItem)
        ' Unlike Add, removal does not consult the source list.
        Call MyBase.List.Remove(voItem)
    End Sub

End Class
