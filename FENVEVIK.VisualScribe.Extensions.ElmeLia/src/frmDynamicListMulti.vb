' A modal checked-list dialog lets the user pick several entries from a list held in a
' DynamicListMultiInfo object, which is read from one property of an element. Edit fills lstFields
' with every list item and ticks those already in SelectedItems, then shows the form. On OK,
' pGetCheckedvalues rebuilds SelectedItems from the ticked rows and the info object is saved. The
' All and Deselect buttons tick or clear every row through pSelectAll. Any other way of closing
' leaves SelectedItems as it was.
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Public Class frmDynamicListMulti
       Inherits PositionSavableForm
       Dim moXML As System.Xml.XmlNode

       ''' <summary>
       ''' Set by Edit and read again by pGetCheckedvalues after the dialog closes, so
       ''' pGetCheckedvalues depends on Edit having run first.
       ''' </summary>
       Dim moInfo As DynamicListMultiInfo

       '////////////////////////////////////////////////////////////////////////////////////////
       Public Function Edit(ByVal voParent As System.Windows.Forms.Form, _
                               ByVal voVarDef As VarDefinition, _
                               ByVal voElem As Element) As Boolean

           Dim lobjListItem As ListItem

           ' DirectCast throws InvalidCastException here if the property value is not a
           ' DynamicListMultiInfo, and it does so before the list is touched.
           moInfo = DirectCast(voElem.PropertyNode(voVarDef.Name).ValueObject("SelectableListMulti"), DynamicListMultiInfo)

           ' Clearing first stops rows from an earlier Edit call on the same form from piling up.
           lstFields.Items.Clear()

           For Each lobjListItem In moInfo.ListOfItems
               ' Each row's tick comes from membership in SelectedItems; for a list A, B, C with
               ' only B selected, only B starts ticked.
               lstFields.Items.Add(lobjListItem, moInfo.SelectedItems.Contains(lobjListItem))
           Next

           Me.Text = voVarDef.Description

           ' The function returns True only when the dialog closes with OK.
           If Me.ShowDialog(voParent) = System.Windows.Forms.DialogResult.OK Then
               pGetCheckedvalues()
               moInfo.Save()
               Edit = True
           Else
               Edit = False
           End If

       End Function
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub pGetCheckedvalues()
           Dim lobjListItem As ListItem
           Dim liIndex As Integer
           Try
               ' Clearing and then refilling in index order leaves SelectedItems holding exactly
               ' the ticked rows in list order; for rows A, B, C with A and C ticked, the result
               ' is A, C.
               moInfo.SelectedItems.Clear()

               For liIndex = 0 To lstFields.Items.Count - 1
                   ' The rows are the ListItem objects added in Edit, so the cast gets the same
                   ' objects back.
                   lobjListItem = DirectCast(lstFields.Items(liIndex), ListItem)
                   If lstFields.GetItemChecked(liIndex) Then
                       moInfo.SelectedItems.Add(lobjListItem)
                   End If
               Next
           Catch loEx As Exception
               ShowError(loEx, "")
           End Try
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Public Property Caption() As String
           Get
               Caption = lblCaption.Text
           End Get
           Set(ByVal Value As String)
               lblCaption.Text = Value
           End Set
       End Property
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub cmdAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAll.Click
           Try
               pSelectAll(True)
           Catch loEx As Exception
               ShowError(loEx, "")
           End Try
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub pSelectAll(ByVal vbSelected As Boolean)
           Dim liIndex As Integer
           ' With an empty list the loop does not run at all.
           For liIndex = 0 To lstFields.Items.Count - 1
               lstFields.SetItemChecked(liIndex, vbSelected)
           Next
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub cmdDeselect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeselect.Click
           Try
               pSelectAll(False)
           Catch loEx As Exception
               ShowError(loEx, "")
           End Try
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
       Private Sub frmEditFieldSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           HelpProvider1.HelpNamespace = modBasic.ElmeLiaHelpFile
       End Sub
       '////////////////////////////////////////////////////////////////////////////////////////
   End Class
