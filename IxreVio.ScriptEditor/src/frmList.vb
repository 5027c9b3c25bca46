Option Compare Text
Friend Class frmList : Inherits System.Windows.Forms.Form
    Private moDropDowns As DropDownItems
    Private mucEdit As ScriptEditControl
    Public Property EditControl() As ScriptEditControl
        Get
            Dim ucNothing As ScriptEditControl = Nothing
            Return ucNothing
        End Get
        Set(ByVal Value As ScriptEditControl)
            mucEdit = Value
        End Set
    End Property
    Public ReadOnly Property DropDownList() As DropDownItems
        Get
            Return moDropDowns
        End Get
    End Property
    ''' <summary>
    ''' Existing nodes are kept. The TreeView is Sorted, so node order follows the text, not the
    ''' list order.
    ''' </summary>
    Public Sub SetList(ByVal voDropdownList As DropDownItems)
        moDropDowns = voDropdownList
        Dim oItem As DropDownItem
        Dim oNode As System.Windows.Forms.TreeNode
        For Each oItem In moDropDowns
            oNode = TreeView1.Nodes.Add(oItem.sText)
            oNode.Tag = oItem
        Next
    End Sub
    Public Sub MatchStart(ByVal vsToken As String)
        'select the first item in the list that matches the
        'specified token
        Dim nCount As Integer
        Dim nThisNode As Integer
        Dim bFound As Boolean
        With TreeView1.Nodes
            ' Nodes are sorted, so the first prefix match is the alphabetically first one.
            For nThisNode = 0 To .Count - 1
                ' Option Compare Text makes Like case-insensitive, so "pr" matches "Print".
                ' Wildcard characters in the token act as a pattern.
                If .Item(nThisNode).Text Like vsToken & "*" Then
                    TreeView1.SelectedNode = .Item(nThisNode)
                    bFound = True
                    Exit For
                End If
            Next
        End With
        If Not bFound Then
            ' No match clears the selection, so ItemSelected then returns False.
            TreeView1.SelectedNode = Nothing
        End If
    End Sub
    Public Sub MatchExact(ByVal vsToken As String)
        'select the first item in the list that matches the
        'specified token
        Dim nCount As Integer
        Dim nThisNode As Integer
        Dim bFound As Boolean
        With TreeView1.Nodes
            For nThisNode = 0 To .Count - 1
                ' Option Compare Text makes this equality case-insensitive.
                If .Item(nThisNode).Text = vsToken Then
                    TreeView1.SelectedNode = .Item(nThisNode)
                    bFound = True
                    Exit For
                End If
            Next
        End With
        If Not bFound Then
            TreeView1.SelectedNode = Nothing
        End If
    End Sub
    Public Function oCurrentItem() As DropDownItem
        Dim sItem As String
        Dim oItem As DropDownItem
        oItem = Nothing
        If TreeView1.SelectedNode Is Nothing = False Then
            sItem = TreeView1.SelectedNode.Text
            ' The lookup is case-sensitive by node text and returns Nothing if the text is absent.
            oItem = moDropDowns.Item(sItem)
        End If
        Return oItem
    End Function

    Public Sub MoveSelectionUp()
        If TreeView1.SelectedNode Is Nothing = False Then
            ' Stops at the first node and does not wrap.
            If TreeView1.SelectedNode.Index > 0 Then
                TreeView1.SelectedNode = TreeView1.SelectedNode.PrevNode
            End If
        End If
    End Sub

    Public Function ItemSelected() As Boolean
        If TreeView1.SelectedNode Is Nothing = False Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub MoveSelectionDown()
        If TreeView1.SelectedNode Is Nothing = False Then
            ' Stops at the last node and does not wrap.
            If TreeView1.SelectedNode.Index < TreeView1.Nodes.Count - 1 Then
                TreeView1.SelectedNode = TreeView1.SelectedNode.NextNode
            End If
        End If

    End Sub
    Public Sub Deselect()
        TreeView1.SelectedNode = Nothing
    End Sub
    Public Function ItemCount() As Integer
        Return TreeView1.Nodes.Count
    End Function
    Private Sub lstItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.NodeMouseClick
        On Error Resume Next
        'User clicked our mouse down on the
        'list - set the focus back to the
        'edit control, which takes the clicked item:
        TreeView1.SelectedNode = CType(e, TreeNodeMouseClickEventArgs).Node
        mucEdit.Focus()
        mucEdit.PickListItem()
    End Sub


    Private Sub frmList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'make sure treeview is in focus:
        On Error Resume Next

        TreeView1.Focus()
    End Sub
    Public Sub SetWidth()
        'sets the width of the form to the width of the longest item

        Dim oGraphics As System.Drawing.Graphics
        Dim nThisWidth As Integer
        Dim nFormWidth As Integer
        Dim nNode As Integer
        oGraphics = TreeView1.CreateGraphics
        ' An empty list leaves the width unchanged.
        If TreeView1.Nodes.Count > 0 Then
            ' Starting from the current width means the form only grows here and never shrinks.
            nFormWidth = Me.Width

            With TreeView1.Nodes
                For nNode = 0 To .Count - 1
                    nThisWidth = CInt(oGraphics.MeasureString(TreeView1.Nodes(nNode).Text, Me.Font).Width)
                    ' Adds room for the scrollbar plus 4 pixels. For example, a 120-pixel text
                    ' with a 17-pixel scrollbar needs 141.
                    nThisWidth += System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 4
                    If nThisWidth > nFormWidth Then
                        nFormWidth = nThisWidth
                    End If
                Next
            End With

            Me.Width = nFormWidth
        End If
        oGraphics.Dispose()
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        'get our tooltip from the selected node's tag:
        On Error Resume Next
        Dim oItem As DropDownItem

        ' A Tag that is not a DropDownItem fails the cast. The error is skipped and oItem stays
        ' Nothing, which clears the tooltip.
        oItem = CType(e.Node.Tag, DropDownItem)

        If oItem Is Nothing Then
            ToolTip1.SetToolTip(TreeView1, "")
        Else
            ToolTip1.SetToolTip(TreeView1, oItem.Description)
        End If

    End Sub

    Public Sub SetFullStopInList(ByVal vbAdd As Boolean, Optional ByVal vsDescription As String = "")
        'special dropdown just used when user hits
        'the full stop char to indicate that they
        'want a dropdown of the current set.
        'We need just to indicate to the scipt control
        'that a full stop was inserted:
        Dim oControlNode As System.Windows.Forms.TreeNode
        Dim oFullStopnode As System.Windows.Forms.TreeNode

        ' Saved because MatchExact below moves the selection.
        oControlNode = TreeView1.SelectedNode
        'is there already a fullstop in the list?
        'to handle floats, user might hit a full stop once, then again
        'find the full stop if it exists by matching
        MatchExact(".")
        oFullStopnode = TreeView1.SelectedNode
        If vbAdd Then
            'add it in:
            If TreeView1.SelectedNode Is Nothing Then
                ' On the add path the earlier selection is not restored; the list ends with the
                ' full stop selected or with nothing selected.
                oFullStopnode = TreeView1.Nodes.Add(".")
            End If
            'and ALWAYS reset its' tag to make sure it is what we want:
            oFullStopnode.Tag = New DropDownItem(".", vsDescription, DropDownType.ddtObject)
        Else
            'remove it from the list
            If oFullStopnode Is Nothing = False Then
                TreeView1.Nodes.Remove(oFullStopnode)
            End If
            ' Restores the selection saved before MatchExact.
            TreeView1.SelectedNode = oControlNode
        End If

    End Sub
End Class
