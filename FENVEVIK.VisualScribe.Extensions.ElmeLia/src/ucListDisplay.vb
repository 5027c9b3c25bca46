Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.ComponentModel

''' <summary>
''' This is a generic User Control that allows to auto display 
''' the Parser_selchecklist, Parser_selmultilist, Parser_selmultipick
''' Parser_selradlist, parser_selsection controls
''' </summary>
''' <remarks></remarks>
Public Class ucListDisplay
    Implements IDataDisplay
    ''' <summary>
    ''' Initialises the User control by providing it
    ''' with the data to be displayed
    ''' </summary>
    ''' <param name="voNode">The Node that contains the data to be displayed.</param>
    ''' <remarks></remarks>
    <Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements IDataDisplay.DisplayData
        ' Expects voNode.ValueObject to be a ListInfo, since the CType throws otherwise. Nodes are
        ' appended without clearing trvList, so a second call lists every item twice.
        Dim oList As ListBase
        Dim oItem As ListItem
        Dim oNode As TreeNode
        Dim oInfo As ListInfo

        oInfo = CType(voNode.ValueObject(), ListInfo)
        oList = oInfo.ListOfItems()

        ' SelectableListInfo is tested first, so an info that is also a SelectableListMultiInfo is
        ' marked by its single SelectedItem only.
        Dim bSelOne As Object = TypeOf oInfo Is SelectableListInfo
        Dim bSelMulti As Object = TypeOf oInfo Is SelectableListMultiInfo

        For Each oItem In oList
            oNode = New TreeNode(oItem.DisplayValue)
            oNode.Tag = oItem
            If bSelOne Then
                Dim oInf As SelectableListInfo = CType(oInfo, SelectableListInfo)
                ' This is a reference comparison, so an equal but separate ListItem is not
                ' highlighted.
                If oItem Is oInf.SelectedItem() Then
                    oNode.BackColor = Color.LightBlue
                End If
            ElseIf bSelMulti Then
                Dim oInf As SelectableListMultiInfo = CType(oInfo, SelectableListMultiInfo)
                If oInf.SelectedItems().Contains(oItem) Then
                    oNode.BackColor = Color.LightBlue
                End If
            End If


            trvList.Nodes.Add(oNode)
        Next


    End Sub

    Private Sub trvList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvList.AfterSelect
        Dim oNode As TreeNode
        Dim oItem As ListItem

        oNode = trvList.SelectedNode
        ' A Tag that is not a ListItem, or a failing value, is skipped silently and the previous
        ' tooltip stays.
        On Error Resume Next
        If Not oNode Is Nothing Then
            oItem = CType(oNode.Tag, ListItem)
            ToolTip1.SetToolTip(trvList, "Display: " & oItem.DisplayValue & vbCrLf & _
            "Value: " & oItem.ItemValue)
        End If

    End Sub
End Class
