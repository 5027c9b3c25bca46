''' <summary>
''' Walks the tree of frmSelectTables (databases, then their Tables/Views lists, then the table
''' items) and raises an event for each table item, one database after another.
''' </summary>
Friend Class TableItemLoop

    ''' <summary>
    ''' The Tag of a Tables or Views list node.
    ''' </summary>
    Public Class TablesTagItem
        Public List As ImportTableList
        Public Expander As NodeExpander
    End Class

    Public Class TableItemLoopEventArgs
        Inherits EventArgs

        Public ReadOnly Node As TreeNode
        Public ReadOnly Item As frmSelectTables.TableAddItem

        Public Sub New(ByVal voNode As TreeNode)
            Node = voNode
            Item = CType(voNode.Tag, frmSelectTables.TableAddItem)
        End Sub
    End Class

    Public Event TableItemFound(ByVal sender As Object, ByVal e As TableItemLoopEventArgs)
    ''' <summary>
    ''' Raised when the loop reaches a database, after CurrentDB is set to it.
    ''' </summary>
    Public Event CurrentDBChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Finished(ByVal sender As Object, ByVal e As EventArgs)

    Private moTree As TreeView
    Private moCurrentDB As DBConnectionInfo

    Public StringData As String = ""

    Public Sub New(ByVal voTree As TreeView)
        moTree = voTree
    End Sub

    Public ReadOnly Property CurrentDB() As DBConnectionInfo
        Get
            Return moCurrentDB
        End Get
    End Property

    Public Sub DoLoop()
        For Each loDBNode As TreeNode In moTree.Nodes
            moCurrentDB = CType(loDBNode.Tag, DBConnectionInfo)
            RaiseEvent CurrentDBChanged(Me, EventArgs.Empty)
            For Each loListNode As TreeNode In loDBNode.Nodes
                For Each loNode As TreeNode In loListNode.Nodes
                    If TypeOf loNode.Tag Is frmSelectTables.TableAddItem Then
                        RaiseEvent TableItemFound(Me, New TableItemLoopEventArgs(loNode))
                    End If
                Next
            Next
        Next
        RaiseEvent Finished(Me, EventArgs.Empty)
    End Sub

End Class
