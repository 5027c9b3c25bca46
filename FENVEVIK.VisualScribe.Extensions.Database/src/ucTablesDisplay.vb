Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Imports System.Windows.Forms

Public Class ucTablesDisplay
	Implements IDataDisplay

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' Set by DisplayData and read by AfterSelect to build each table's info.
	''' </summary>
	Private moInfo As DBTablesInfo

	<System.ComponentModel.Description("Initialises the User control by providing it with the data to be displayed.")> _
	Public Sub DisplayData(<System.ComponentModel.Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements IDataDisplay.DisplayData
		'=========================================================
		'Purpose:
		'Initialises the User control by providing it with the data to be displayed
		'----------------------------
		'Assumptions:
		'Node contains a Data Object
		'which stores Database Tables
		'----------------------------
		'Effects:
		'Tables are displayed in tree
		'alphabetically order
		'=========================================================
		Dim loLI As GenericListItem
		Dim loTableNew As DataTable
		Dim loTableTreeNew As TreeNode

		' The node's value object must be a DBTablesInfo.
		moInfo = voNode.ValueObject

		'Clear Listboxes
		lstSort.Items.Clear()
		' Both lists are cleared so a repeated call does not duplicate tables.
		trvTables.Nodes.Clear()

		' The bottom panel height is a shared fraction of this control's height. For example, 0.5
		' of 368 gives 184.
		pnlBottom.Height = DBTablesTableWindowHeightPercent * Me.Height

		'Add Tables in database to sort list
		For Each loTableNew In moInfo.Tables.Tables
			' lstSort is hidden and has Sorted set. It is used only to put the tables in order.
			loLI = New GenericListItem(loTableNew.TableName, loTableNew)
			lstSort.Items.Add(loLI)
		Next

		'Sort
		trvTables.BeginUpdate()

		' Tree nodes are added in lstSort order, which gives the tree its alphabetical order.
		For Each loLI In lstSort.Items
			loTableNew = loLI.Value
			loTableTreeNew = New TreeNode(loTableNew.TableName)
			loTableTreeNew.ImageIndex = 0
			loTableTreeNew.SelectedImageIndex = 0
			loTableTreeNew.Tag = loTableNew
			trvTables.Nodes.Add(loTableTreeNew)
		Next

		' With no tables nothing is selected and AfterSelect is not raised.
		If lstSort.Items.Count > 0 Then
			' Selecting the first node raises AfterSelect, which fills the bottom panel.
			trvTables.SelectedNode = trvTables.Nodes(0)
		End If

		trvTables.EndUpdate()

	End Sub

	Private Sub trvTables_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTables.AfterSelect

		Dim loTable As DataTable
		Dim loInfo As DBTableInfo

		Try
			loInfo = New DBTableInfo(moInfo.BelongsToElement, moInfo.GenerateForNodeRef)
			loTable = e.Node.Tag
			loInfo.Table = loTable

			ucTable.DisplayData(loInfo)
			ucTable.Visible = True
			lblTableError.Visible = False

		Catch ex As Exception
			lblTableError.Text = "Error: " & ex.Message
			ucTable.Visible = False
			lblTableError.Visible = True
		End Try

	End Sub

	''' <summary>
	''' The ratio is shared, so later DisplayData and Resize calls reuse it.
	''' </summary>
	Private Sub splitTable_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitTable.SplitterMoved
		'=========================================================
		'Purpose:
		'Stores the height of the bottom window (Table window)
		'though a global variable declared in modDalnoRex called
		'DBTablesTableWindowHeightPercent
		'----------------------------
		'Assumptions:
		'modDalnoRex is in scope
		'----------------------------
		'Effects:
		'Modifies DBTablesTableWindowHeightPercent
		'=========================================================

		DBTablesTableWindowHeightPercent = pnlBottom.Height / Me.Height

	End Sub

	Private Sub ucTablesDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

		' The split keeps its proportion on resize. For example, 0.25 of 400 gives 100.
		pnlBottom.Height = DBTablesTableWindowHeightPercent * Me.Height

	End Sub
End Class
