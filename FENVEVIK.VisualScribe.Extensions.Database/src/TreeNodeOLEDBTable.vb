Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Node for a single table. Dragging it opens the same selection form with only this table
''' preselected.
''' </summary>
Friend Class TreeNodeOLEDBTable
    Inherits TreeNodeOLEDBTables
    Private moSelTable As frmSelectTables.TableAddItem

    'The importtablelist can come fully or partially populated with 
    'database table names. The DBConnectInfo object controls this

    Public Sub New(ByVal voDBNode As Node, ByVal voNames As ImportTableList, ByVal voElem As Element, _
                  ByVal voImageRef As ImageReference, ByVal vcmnMenu As ContextMenu, _
                  ByVal voSelTable As frmSelectTables.TableAddItem)

        MyBase.New(voDBNode, voNames, voElem, voImageRef, vcmnMenu)
        moSelTable = voSelTable
    End Sub

    ''' <summary>
    ''' A one-entry array, so the list is neither loaded nor walked here.
    ''' </summary>
    Protected Overrides Function GetSelectedItems() As frmSelectTables.TableAddItem()
        Dim cSelected(0) As frmSelectTables.TableAddItem
        cSelected(0) = moSelTable
        Return cSelected

    End Function


End Class
