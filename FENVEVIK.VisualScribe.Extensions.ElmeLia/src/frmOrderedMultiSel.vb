' A modal dialog that moves items from an available list into an ordered selection, where they can
' be removed or moved up and down. bEdit stores the list object in moList, fills both controls and
' shows the dialog. Every add, remove and move changes moList.SelectedItems directly and then
' rebuilds the list view from it. OK calls Save on the list object and Cancel calls Restore, so
' that object holds the commit and revert logic. The width of the right-hand panel is saved as a
' percentage in the form-position XML and reapplied on restore.
Imports System.Xml

Friend Class frmOrderedMultiSel

    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

#Region "Private Members"

    ''' <summary>
    ''' Set by bEdit and used by every handler, so bEdit must run before any handler can fire.
    ''' </summary>
    Private moList As DynamicListMultiOrderedInfo

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Methods"
    Public Function bEdit(ByVal vfrmParent As Form, _
                          ByVal voList As DynamicListMultiOrderedInfo, _
                          ByVal vsDesc As String) As Boolean

        Me.Text = vsDesc
        moList = voList

        pPopulateLists()

        ' Blocks until the dialog closes, and returns True only when the result is OK.
        Return (ShowDialog(vfrmParent) = DialogResult.OK)

    End Function

    Private Sub pPopulateLists()

        lstItems.Items.Clear()

        ' Only items not already in SelectedItems are offered, so no item appears in both
        ' controls.
        For Each loItem As ListItem In moList.ListOfItems
            If Not moList.SelectedItems.Contains(loItem) Then
                lstItems.Items.Add(loItem)
            End If
        Next

        pPopulateSelectedList()

    End Sub

    Private Sub pPopulateSelectedList()

        lvSelected.BeginUpdate()
        lvSelected.Items.Clear()

        Dim loItem As ListItem
        Dim loList As ListViewItem

        For Each loItem In moList.SelectedItems

            ' The first column holds the 1-based position, so the third selected item shows "3".
            ' Tag keeps the ListItem so handlers can map a row back to its item.
            loList = New ListViewItem(lvSelected.Items.Count + 1)
            loList.Tag = loItem

            loList.SubItems.Add(loItem.DisplayValue)
            lvSelected.Items.Add(loList)

        Next loItem

        lvSelected.EndUpdate()

    End Sub
#End Region

#Region "Event Handlers"


    Private Sub lvSelected_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSelected.Resize
        On Error Resume Next
        ' The description column takes the width left after the index column, a vertical scrollbar
        ' and one pixel. Any error while resizing is ignored.
        colDesc.Width = lvSelected.Width - colIndex.Width - SystemInformation.VerticalScrollBarWidth - 1

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click, _
                                                                                                 lstItems.DoubleClick

        Try
            Dim loItem As ListItem

            loItem = CType(lstItems.SelectedItem, ListItem)
            If Not (loItem Is Nothing) Then
                moList.SelectedItems.Add(loItem)
                lstItems.Items.Remove(loItem)

                pPopulateSelectedList()
                ' After the rebuild, the added item is the last row, so it is highlighted there.
                lvSelected.Items(lvSelected.Items.Count - 1).Selected = True

            End If

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub lstItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstItems.SelectedIndexChanged

        ' Add is enabled only while an available item is selected, matching the Nothing check in
        ' cmdAdd_Click.
        cmdAdd.Enabled = Not (lstItems.SelectedItem Is Nothing)

    End Sub

    Private Sub lvSelected_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSelected.SelectedIndexChanged

        cmdRemove.Enabled = (lvSelected.SelectedItems.Count <> 0)
        cmdUp.Enabled = cmdRemove.Enabled
        cmdDown.Enabled = cmdRemove.Enabled

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click, _
                                                                                                    lvSelected.DoubleClick

        Try

            Dim loItem As ListItem
            Dim loList As ListViewItem

            ' Every highlighted row is dropped from the selection. pPopulateLists then rebuilds
            ' both controls, so the removed items reappear in the available list in ListOfItems
            ' order.
            For Each loList In lvSelected.SelectedItems
                loItem = CType(loList.Tag, ListItem)
                moList.SelectedItems.Remove(loItem)
            Next

            pPopulateLists()

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            moList.Save()
            Close()

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try

            moList.Restore()
            Close()

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click

        Try

            ' Keyed by ItemValue. A duplicate key makes Add throw, and the handler reports that
            ' through ShowError.
            Dim lcolItems As Collection = New Collection

            Dim loItem As ListItem
            Dim loList As ListViewItem

            For Each loList In lvSelected.SelectedItems

                loItem = CType(loList.Tag, ListItem)
                lcolItems.Add(loItem, loItem.ItemValue)

                ' If any selected row is already at the top, the move is abandoned before anything
                ' changes.
                If loList.Index = 0 Then Exit Sub

            Next loList

            ' Items are moved in list order, top row first.
            For Each loItem In lcolItems
                CType(moList.SelectedItems, DLMOISelectedItems).MoveUp(loItem)
            Next loItem

            pPopulateSelectedList()
            ' The rebuild clears the highlight, so the moved items are selected again by key.
            pReselectItems(lcolItems)

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub pReselectItems(ByVal vcolItems As Collection)

        Dim loItem As ListItem
        Dim loList As ListViewItem
        Dim loTemp As Object

        For Each loList In lvSelected.Items

            loItem = CType(loList.Tag, ListItem)

            Try
                ' A lookup by a missing key throws, and that exception marks the row as not
                ' selected.
                loTemp = vcolItems(loItem.ItemValue)
                loList.Selected = True
            Catch loEx As Exception
                ' Not selected
            End Try

        Next loList

    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click

        Try

            Dim lcolItems As Collection = New Collection

            Dim loItem As ListItem
            Dim loList As ListViewItem

            For Each loList In lvSelected.SelectedItems

                loItem = CType(loList.Tag, ListItem)
                If lcolItems.Count = 0 Then
                    lcolItems.Add(loItem, loItem.ItemValue)
                Else
                    ' Each later item is inserted at the front, which reverses the order. With
                    ' rows 4 and 5 selected, the collection becomes [5, 4], so the lower row moves
                    ' first.
                    lcolItems.Add(loItem, loItem.ItemValue, 1)
                End If

                ' If any selected row is already last, nothing is moved.
                If loList.Index = lvSelected.Items.Count - 1 Then Exit Sub

            Next loList

            For Each loItem In lcolItems
                CType(moList.SelectedItems, DLMOISelectedItems).MoveDown(loItem)
            Next loItem

            pPopulateSelectedList()
            pReselectItems(lcolItems)

        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub frmOrderedMultiSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()

    End Sub

#End Region

    Protected Overrides Sub SaveFormPosDetails(ByVal voSaveToNode As System.Xml.XmlNode)
        MyBase.SaveFormPosDetails(voSaveToNode)

        Dim loSpecificNode As XmlNode = AddSingleNode(voSaveToNode, "SPECIFIC")

        Dim loRHPanel As XmlNode = AddSingleNode(loSpecificNode, "RHWIDTH")
        ' Stored as attribute W of SPECIFIC/RHWIDTH, converted by WidthCoordToPercent.
        SetAttribute(loRHPanel, "W", WidthCoordToPercent(pnlRHPanel.Width))

    End Sub

    Protected Overrides Sub RestoreFormPosDetails(ByVal voFromNode As System.Xml.XmlNode)
        MyBase.RestoreFormPosDetails(voFromNode)

        Dim loSpecificNode As XmlNode

        ' If the attribute is missing, the panel keeps its current width. Val turns non-numeric
        ' text into 0.
        loSpecificNode = voFromNode.SelectSingleNode("SPECIFIC/RHWIDTH/@W")
        If Not loSpecificNode Is Nothing Then
            pnlRHPanel.Width = PercentToWidthCoord(Val(loSpecificNode.InnerText))
        End If

    End Sub

End Class
