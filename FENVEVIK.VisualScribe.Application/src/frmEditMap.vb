''' <summary>
''' Edits an Engine.OutputMap, which holds numbered input names, numbered output names and, for each
''' output, the inputs that feed it. The two list views and the name boxes work on 1-based map
''' indexes kept in mnCurInp and mnCurOut. The mapping tree is rebuilt from each output's "+"-joined
''' OutputItems string, and drag-and-drop rearranges nodes and then writes those strings back
''' through pGetDataFromMapNodes. InitForm must be called before any refresh runs, because every
''' refresh reads moMap. mbChanged records edits, and Changed reports them to the caller.
''' </summary>
Friend Class frmEditMap

#Region "Types"
    ''' <summary>
    ''' The values are used as image indexes for both the list view items and the tree nodes.
    ''' </summary>
    Private Enum ImageItems
        iiUnassigned = 0
        iiTemplate = 1
        iiScriptOutput = 2
    End Enum
#End Region

#Region "Member Variables"
    Private moMap As Engine.OutputMap
    ''' <summary>
    ''' 1-based indexes of the selected input and output, where 0 means nothing is selected;
    ''' pSelectNode forces any out-of-range value back to 0.
    ''' </summary>
    Private mnCurInp, mnCurOut As Short
    ''' <summary>
    ''' Set in ItemDrag; DragEnter and DragDrop ignore the drag while this is Nothing.
    ''' </summary>
    Private moDragNode As TreeNode
    Private mbMouseDown As Boolean
    Private mbIsEditable As Boolean
    Private mbChanged As Boolean
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Functions"
    Public Function Changed() As Boolean
        Changed = mbChanged
    End Function

    ''' <summary>
    ''' Resets the selection, fills the lists, and enables the editing controls and the tree's drop
    ''' target only when vbIsEditable is set. mbChanged is cleared last so the form starts unchanged
    ''' whatever the refresh triggered.
    ''' </summary>
    Public Sub InitForm(ByVal voMap As Engine.OutputMap, ByVal vbIsEditable As Boolean)
        moMap = voMap
        mnCurInp = 0
        mnCurOut = 0
        pRefresh()
        cmdInputAdd.Enabled = vbIsEditable
        cmdInputRemove.Enabled = vbIsEditable
        cmdOutputAdd.Enabled = vbIsEditable
        cmdOutputRemove.Enabled = vbIsEditable
        trvMap.AllowDrop = vbIsEditable
        txtInpName.Enabled = vbIsEditable
        txtOutputName.Enabled = vbIsEditable
        mbIsEditable = vbIsEditable
        mbChanged = False
    End Sub
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Rebuilds both lists from the map, so list position is always the map index minus 1.
    ''' Selecting the current item raises SelectedIndexChanged, and pSelectNode then syncs the name
    ''' boxes.
    ''' </summary>
    Private Sub pRefresh()
        Dim ls As ListViewItem
        Dim nIndex As Short

        With lvInputName
            .BeginUpdate()
            .Items.Clear()
            'Input Names
            For nIndex = 1 To moMap.Inputs
                ls = .Items.Add(moMap.InputName(nIndex), CType(ImageItems.iiTemplate, Integer))
                If nIndex = mnCurInp Then
                    ls.Selected = True
                End If
            Next nIndex
            .EndUpdate()
        End With

        'Output Names
        With lvOutputName
            .Items.Clear()
            For nIndex = 1 To moMap.Outputs
                ls = .Items.Add(moMap.OutputName(nIndex), CType(ImageItems.iiScriptOutput, Integer))
                If nIndex = mnCurOut Then
                    ls.Selected = True
                End If
            Next nIndex
        End With

        'Select respective nodes
        pSelectNode()
    End Sub

    ''' <summary>
    ''' Every input is first placed under the "&lt;Unassigned&gt;" root. Each output root then pulls
    ''' in the inputs named in its OutputItems string; for example, "2+3" moves inputs 2 and 3. An
    ''' input already moved is no longer under Unassigned, so the first output that lists it keeps
    ''' it and later repeats are ignored.
    ''' </summary>
    Private Sub pBuildMapTree()
        Dim nNode, nUnassigned As TreeNode
        Dim nInp As TreeNode
        Dim nIndex As Short
        Dim nInpIndex As Integer
        Dim asItems() As String
        Dim sItems As String
        Dim nInpOut As Short

        trvMap.Nodes.Clear()
        nUnassigned = trvMap.Nodes.Add("<Unassigned>")
        nUnassigned.ImageIndex = CType(ImageItems.iiUnassigned, Integer)
        nUnassigned.SelectedImageIndex = nUnassigned.ImageIndex
        ' -1 marks the Unassigned root; pGetDataFromMapNodes skips it by starting from the root's
        ' next sibling.
        nUnassigned.Tag = CInt(-1)
        For nIndex = 1 To moMap.Inputs
            nNode = nUnassigned.Nodes.Add(moMap.InputName(nIndex))
            nNode.ImageIndex = CType(ImageItems.iiTemplate, Integer)
            nNode.SelectedImageIndex = nNode.ImageIndex
            nNode.Tag = nIndex
            nNode.EnsureVisible()
        Next nIndex

        For nIndex = 1 To moMap.Outputs
            nNode = trvMap.Nodes.Add(moMap.OutputName(nIndex))
            nNode.ImageIndex = CType(ImageItems.iiScriptOutput, Integer)
            nNode.SelectedImageIndex = nNode.ImageIndex
            nNode.Tag = nIndex

            sItems = moMap.OutputItems(nIndex)
            asItems = Split(sItems, "+")
            For nInpIndex = LBound(asItems) To UBound(asItems)
                If asItems(nInpIndex) <> "" Then
                    ' Val reads only a leading number, so a non-numeric entry gives 0 and is
                    ' dropped by the range check below, as are indexes beyond the input count.
                    nInpOut = Val(asItems(nInpIndex))
                    If nInpOut > 0 AndAlso nInpOut <= moMap.Inputs Then
                        'Find the respective input in Unassigned
                        Dim nSub As Integer
                        For nSub = 0 To nUnassigned.Nodes.Count - 1
                            nInp = nUnassigned.Nodes.Item(nSub)
                            ' Tags are compared as strings because Tag holds a boxed number.
                            If CStr(nInp.Tag) = CStr(nInpOut) Then
                                'Move it to current output node
                                nUnassigned.Nodes.Remove(nInp)
                                nNode.Nodes.Add(nInp)
                                nInp.EnsureVisible()
                                Exit For
                            End If
                        Next nSub
                    End If
                End If
            Next nInpIndex
        Next nIndex
    End Sub

    ''' <summary>
    ''' Setting a text box's Text raises TextChanged, which sets mbChanged, so the flag is saved
    ''' here and restored at the end. Merely selecting an item therefore does not count as an edit.
    ''' </summary>
    Private Sub pSelectNode()
        Dim bChanged As Boolean = mbChanged
        If mnCurInp > 0 And mnCurInp <= moMap.Inputs Then
            txtInpName.Text = moMap.InputName(mnCurInp)
            pnlInputName.Visible = True
        Else
            pnlInputName.Visible = False
            mnCurInp = 0
        End If

        If mnCurOut > 0 And mnCurOut <= moMap.Outputs Then
            txtOutputName.Text = moMap.OutputName(mnCurOut)
            pnlOutputName.Visible = True
        Else
            pnlOutputName.Visible = False
            mnCurOut = 0
        End If
        mbChanged = bChanged
    End Sub
#End Region

#Region "UI Event Handlers"
    Private Sub cmdInputAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputAdd.Click
        Try
            ' AddInput returns the new input's index; pRefresh then selects that item and shows
            ' its default name for editing.
            mnCurInp = moMap.AddInput()
            mbChanged = True

            'Set some default name for the new input
            moMap.InputName(mnCurInp) = "<New Input Template>"
            pRefresh()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdOutputAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOutputAdd.Click
        Try
            mnCurOut = moMap.AddOutput()
            mbChanged = True
            moMap.OutputName(mnCurOut) = "<New Output Script>"
            pRefresh()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdInputRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputRemove.Click
        Try
            ' Deleting can shift input indexes, so the lists and tree are rebuilt. The output
            ' strings are then rewritten from the tree, which drops references to inputs that are
            ' out of range.
            moMap.DeleteInput()
            pRefresh()
            pBuildMapTree()
            pGetDataFromMapNodes()
            pSelectNode()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdOutputRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOutputRemove.Click
        Try
            moMap.DeleteOutput()
            pRefresh()
            pBuildMapTree()
            pGetDataFromMapNodes()
            pSelectNode()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub txtInpName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInpName.TextChanged
        ' On Error Resume Next skips a failing line and runs the rest; for example, with mnCurInp
        ' at 0 the item index is -1, yet mbChanged is still set.
        On Error Resume Next
        lvInputName.Items(mnCurInp - 1).Text = txtInpName.Text
        moMap.InputName(mnCurInp) = txtInpName.Text
        mbChanged = True
    End Sub

    Private Sub txtOutputName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutputName.TextChanged
        On Error Resume Next
        lvOutputName.Items(mnCurOut - 1).Text = txtOutputName.Text
        moMap.OutputName(mnCurOut) = txtOutputName.Text
        mbChanged = True
    End Sub

    ''' <summary>
    ''' The tree is rebuilt on each visit to the mapping tab, so it shows the names and counts
    ''' currently in the lists.
    ''' </summary>
    Private Sub tabMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.Click
        Try
            If tabMain.SelectedTab Is tpMapping Then
                pBuildMapTree()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub trvMap_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvMap.BeforeCollapse
        ' Cancelling every collapse keeps all nodes visible as drop targets.
        e.Cancel = True
    End Sub

#End Region

#Region "Listview Event Handlers"
    Private Sub lvInputName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvInputName.SelectedIndexChanged
        ' When the selection is cleared, SelectedItems(0) fails, ls stays Nothing, mnCurInp keeps
        ' its value, and pSelectNode still runs.
        On Error Resume Next
        Dim ls As ListViewItem
        ls = lvInputName.SelectedItems(0)
        ' List position 0 corresponds to map index 1.
        mnCurInp = ls.Index + 1
        pSelectNode()
        txtInpName.Focus()
    End Sub

    Private Sub lvOutputName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOutputName.SelectedIndexChanged
        On Error Resume Next
        Dim ls As ListViewItem
        ls = lvOutputName.SelectedItems(0)
        mnCurOut = ls.Index + 1
        pSelectNode()
        txtOutputName.Focus()
    End Sub
#End Region

    Private Sub trvMap_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvMap.DragEnter
        If Not moDragNode Is Nothing Then
            ' Only accepts drags carrying the "TRVMAP" text that ItemDrag sets, so other text
            ' drops get no effect.
            If CStr(e.Data.GetData(System.Windows.Forms.DataFormats.Text)) = "TRVMAP" Then
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub trvMap_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvMap.DragOver
        Dim pnt As Point
        Dim notn As TreeNode

        Try
            ' e.X and e.Y are screen coordinates and must be converted to tree client coordinates
            ' before hit-testing; the node under the cursor is highlighted as the target.
            pnt = New Point(e.X, e.Y)
            notn = trvMap.GetNodeAt(trvMap.PointToClient(pnt))
            trvMap.SelectedNode = notn
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub trvMap_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvMap.ItemDrag
        Dim notn As TreeNode

        Try
            If mbIsEditable Then
                notn = CType(e.Item, TreeNode)
                If Not notn Is Nothing Then
                    ' Root nodes (Unassigned and the outputs) have no parent, so only input nodes
                    ' can be dragged.
                    If Not notn.Parent Is Nothing Then
                        trvMap.SelectedNode = notn
                        moDragNode = notn
                        lblDrag.DoDragDrop("TRVMAP", DragDropEffects.Move)
                    End If
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub trvMap_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvMap.DragDrop
        Dim pnt As Point
        Dim notn As TreeNode

        pnt = New Point(e.X, e.Y)

        Try
            If Not moDragNode Is Nothing Then
                If CStr(e.Data.GetData(System.Windows.Forms.DataFormats.Text)) = "TRVMAP" Then
                    notn = trvMap.GetNodeAt(trvMap.PointToClient(pnt))
                    If Not notn Is Nothing Then
                        moMap.CheckChange()
                        ' Dropping onto a root appends the input under it. Dropping onto another
                        ' input inserts it just before that input in the same parent, which also
                        ' sets its position in the saved string; for example, dropping input 3
                        ' onto input 1 under an output gives "3+1".
                        If notn.Parent Is Nothing Then
                            moDragNode.Remove()
                            notn.Nodes.Add(moDragNode)
                            moDragNode.EnsureVisible()
                            pGetDataFromMapNodes()
                        ElseIf notn IsNot moDragNode Then
                            moDragNode.Remove()
                            notn.Parent.Nodes.Insert(notn.Index, moDragNode)
                            moDragNode.EnsureVisible()
                            pGetDataFromMapNodes()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
            ' After a failure the tree is rebuilt from the map to discard a half-finished move;
            ' errors from the rebuild itself are swallowed.
            Try
                pBuildMapTree()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Walks each output root after Unassigned, joins its child input tags with "+" in tree order,
    ''' and stores the result as that output's OutputItems. An output with no children gets an empty
    ''' string, and inputs left under Unassigned are written nowhere.
    ''' </summary>
    Private Sub pGetDataFromMapNodes()
        Dim nNode As TreeNode
        Dim nSubInp As TreeNode
        Dim sItems As String

        nNode = trvMap.Nodes(0)
        nNode = nNode.NextNode()
        Do While Not nNode Is Nothing
            sItems = ""
            nSubInp = nNode.FirstNode
            Do While Not nSubInp Is Nothing
                sItems = sItems & CStr(IIf(sItems = "", "", "+")) & CStr(nSubInp.Tag)
                nSubInp = nSubInp.NextNode()
            Loop
            ' The output root's Tag is its 1-based map index, set in pBuildMapTree.
            moMap.OutputItems(CShort(nNode.Tag)) = sItems
            nNode = nNode.NextNode()
        Loop
        mbChanged = True
    End Sub
End Class
