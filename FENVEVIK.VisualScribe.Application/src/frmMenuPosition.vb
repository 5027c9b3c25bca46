' Lets the user view and edit a chain of MenuPosition objects, each linked to the next through
' SubMenu, shown as a path of nested tree nodes. EditMenu stores the root and builds the tree,
' then shows the form modally. Selecting a node loads its text into the edit box, and typing
' writes the text back to both the tagged object and the node. Add and Remove always act on the
' deepest item and then rebuild the whole tree from the root, so moMenu must be set before either
' button is used.
Option Strict On
Option Explicit On 

Imports FENVEVIK.VisualScribe.Engine

Friend Class frmMenuPosition
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private moMenu As MenuPosition
    Private moCurMenu As MenuPosition
    Private mbShowExisting As Boolean
    ''' <summary>
    ''' Returns True only when the dialog closes with OK. vsDefault is only display text for items
    ''' whose MenuText is empty.
    ''' </summary>
    Public Function EditMenu(ByVal vfrmParent As Form, ByVal voMenu As MenuPosition, ByVal vsDefault As String, ByVal vbShowExisting As Boolean) As Boolean
        mbShowExisting = vbShowExisting
        moMenu = voMenu
        Call pShowMenu(vsDefault)

        Return (Me.ShowDialog(vfrmParent) = System.Windows.Forms.DialogResult.OK)
    End Function

#Region " Menu Tree View Sub Routines "

    ''' <summary>
    ''' Clears and rebuilds the tree from moMenu. Each item becomes the child of the previous node,
    ''' so a chain of three items gives a path three nodes deep. Each node's Tag holds its
    ''' MenuPosition, and the deepest node ends up selected, which raises AfterSelect.
    ''' </summary>
    Private Sub pShowMenu(ByVal vsDefault As String)

        Dim loCurMenu As MenuPosition
        Dim loNode As TreeNode
        Dim loParentNode As TreeNode = Nothing

        loCurMenu = moMenu

        Me.trvMenu.Nodes.Clear()
        While Not loCurMenu Is Nothing
            Dim lsText As String
            lsText = loCurMenu.MenuText
            ' Only the node text changes here; the item's own MenuText stays empty.
            If lsText = "" Then lsText = vsDefault
            If loParentNode Is Nothing Then
                loNode = Me.trvMenu.Nodes.Add(lsText)
            Else
                loNode = loParentNode.Nodes.Add(lsText)
            End If
            loNode.EnsureVisible()

            loNode.Tag = loCurMenu

            loParentNode = loNode

            Me.trvMenu.SelectedNode = loParentNode

            loCurMenu = loCurMenu.SubMenu
        End While

    End Sub

    Private Sub trvMenu_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvMenu.AfterSelect

        Dim loNode As TreeNode
        loNode = e.Node
        Try
            If loNode Is Nothing Then
                Me.pnlEdit.Visible = False
            Else
                ' Clearing this first means the TextChanged raised by filling the box cannot write
                ' into the previously selected item.
                moCurMenu = Nothing
                Me.txtMenuText.Text = loNode.Text
                moCurMenu = CType(loNode.Tag, MenuPosition)
                Me.pnlEdit.Visible = True
                Me.txtMenuText.Focus()
                Me.txtMenuText.SelectAll()

            End If
        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub txtMenuText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMenuText.TextChanged

        Try
            ' Keeps the tagged object and the node label in step while the user types.
            If Not moCurMenu Is Nothing Then
                moCurMenu.MenuText = Me.txtMenuText.Text
            End If
            If Not Me.trvMenu.SelectedNode Is Nothing Then
                Me.trvMenu.SelectedNode.Text = Me.txtMenuText.Text
            End If
        Catch ex As Exception
            Call ShowError(ex, "")
        End Try

    End Sub

#End Region

#Region " Add / Remove submenu "

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim loItem As MenuPosition

        Try
            ' The new item is appended below the deepest one, never inserted mid-chain.
            loItem = poBottomItem()
            loItem.AddSubMenu("New Menu Item")
            Call pShowMenu("New Menu Item")
        Catch ex As Exception
            Call ShowError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Follows SubMenu from the root to the last item; for a single-item chain it returns the root
    ''' itself.
    ''' </summary>
    Private Function poBottomItem() As MenuPosition

        Dim loItem As MenuPosition
        Dim loLast As MenuPosition

        loItem = moMenu
        Do Until loItem.SubMenu Is Nothing
            loItem = loItem.SubMenu
        Loop
        loLast = loItem
        Return loLast

    End Function


    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        Dim loItem As MenuPosition

        Try
            loItem = poBottomItem()
            ' The root has no Parent, so it can never be removed; with one item the click does
            ' nothing.
            If Not loItem.Parent Is Nothing Then
                loItem.Parent.DeleteSubMenu()
                Call pShowMenu("")
            End If
        Catch ex As Exception
            Call ShowError(ex, "")
        End Try
    End Sub

#End Region

End Class
