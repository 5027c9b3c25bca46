''' <summary>
''' Gives a tree node a placeholder child, so it shows as expandable, and raises PopulateChildren
''' the first time the node is expanded, after the placeholder is removed.
''' </summary>
Friend Class NodeExpander

    Public Event PopulateChildren(ByVal sender As Object, ByVal e As EventArgs)

    Private moNode As TreeNode
    Private mbPopulated As Boolean = False

    Public Sub New(ByVal voNode As TreeNode)
        moNode = voNode
    End Sub

    Public ReadOnly Property BaseNode() As TreeNode
        Get
            Return moNode
        End Get
    End Property

    ''' <summary>
    ''' With vbExpandable, adds the placeholder child. The node must already be in its tree.
    ''' </summary>
    Public Sub InitNode(ByVal vbExpandable As Boolean)
        If vbExpandable Then moNode.Nodes.Add(New TreeNode("..."))
        AddHandler moNode.TreeView.BeforeExpand, AddressOf Tree_BeforeExpand
    End Sub

    ''' <summary>
    ''' Fills the node's children, once.
    ''' </summary>
    Public Sub ExpandNode()
        If Not mbPopulated Then
            mbPopulated = True
            moNode.Nodes.Clear()
            RaiseEvent PopulateChildren(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub Tree_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        If e.Node Is moNode Then ExpandNode()
    End Sub

End Class
