' Lets the user pick one table, by name, from the source tables held in a DBTableSelectorInfo
' property value, and writes that choice back. Init with an element and property key looks up the
' variable definition, fills the combo box and preselects the table whose name matches the stored
' one. If any of that fails, it shows the error panel and keeps the exception, and Items rethrows
' it. A new combo selection stores the matching source table, saves the info and raises
' DataChanged. Init with only a VarDefinition shows the caption, disables the list and does not
' load moInfo.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucDBTableSelector
  Inherits System.Windows.Forms.UserControl
  Implements FENVEVIK.VisualScribe.Utility.IUserProperty
  Implements FENVEVIK.VisualScribe.Utility.IMenuList
  Implements FENVEVIK.VisualScribe.Utility.IProjectPropertyTreeItem

  Private moVar As VarDefinition
  Private moElem As Element
  Private moInfo As DBTableSelectorInfo
  ''' <summary>
  ''' Set only when element-based Init fails and cleared by both Init overloads, so Items reports
  ''' the same failure the error panel shows.
  ''' </summary>
  Private moInitError As Exception
  Public Event DataChanged As IUserProperty.DataChangedEventHandler Implements IUserProperty.DataChanged


  Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Public Sub Init(ByVal voVar As VarDefinition) Implements IUserProperty.Init
    moVar = voVar
    moElem = Nothing
    moInitError = Nothing
    lblCaption.Text = moVar.Description
    cmbItems.Enabled = False
    pnlMain.Visible = True
    pnlError.Visible = False
  End Sub

  ''' <summary>
  ''' Must run before the list or the IMenuList members are used, since it is the only path that
  ''' loads moInfo and fills cmbItems.
  ''' </summary>
  Public Sub Init(ByVal voElement As Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
    moElem = voElement
    moInitError = Nothing

    Try
      moVar = moElem.Template.Properties.Item(vsPropertyKey)
      Me.lblCaption.Text = moVar.Description

      pPopulateList()

      pnlMain.Visible = True
      pnlError.Visible = False
    Catch ex As Exception
      moInitError = ex
      Me.lblError.Text = ex.Message
      pnlMain.Visible = False
      pnlError.Visible = True
    End Try

  End Sub

  Public Overridable Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
    Return 40
  End Function

  Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
    ' The width comes from lblWidth, whose text lblCaption_TextChanged keeps equal to the caption.
    Return Me.lblWidth.Width
  End Function

  Private Sub lblCaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCaption.TextChanged
    lblWidth.Text = lblCaption.Text
  End Sub

  Private Sub pPopulateList()
    ' Detached while the list is rebuilt and preselected, so filling it does not save the info or
    ' raise DataChanged. It is reattached at the end.
    RemoveHandler cmbItems.SelectedIndexChanged, AddressOf cmbItems_SelectedIndexChanged

    moInfo = CType(moElem.PropertyNode(moVar.Name).ValueObject(), DBTableSelectorInfo)

    Dim oItem As GenericListItem
    Dim oSelectedItem As GenericListItem = Nothing

    Dim oCurrentValueTable As DataTable = Nothing
    ' A failing Table getter is treated as no stored table, so nothing gets preselected.
    Try
      oCurrentValueTable = moInfo.Table
    Catch ex As Exception

    End Try

    cmbItems.Items.Clear()


    Dim nIndex As Integer
    Dim oTable As DataTable
    For Each oTable In Me.moInfo.SourceTables.Tables.Tables
      oItem = New GenericListItem(oTable.TableName, oTable)
      nIndex = cmbItems.Items.Add(oItem)

      ' Tables are matched by TableName, not by object identity, so a stored table that is a
      ' different instance with the same name is still found.
      If (Not oCurrentValueTable Is Nothing) AndAlso (oCurrentValueTable.TableName = oTable.TableName) Then
        oSelectedItem = oItem
      End If
    Next

    Try
      ' When no name matched, oSelectedItem is Nothing and the combo is left with no selection.
      cmbItems.SelectedItem = oSelectedItem
    Catch
    End Try

    AddHandler cmbItems.SelectedIndexChanged, AddressOf cmbItems_SelectedIndexChanged

  End Sub

  Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
    Try
      Dim oSelectedItem As GenericListItem = CType(cmbItems.SelectedItem, GenericListItem)
      If Not moInfo Is Nothing Then
        Dim oTable As DataTable
        Dim oSelectedTable As DataTable = Nothing
        If Not oSelectedItem Is Nothing Then oSelectedTable = CType(oSelectedItem.Value, DataTable)

        oTable = Nothing
        Try
          oTable = moInfo.Table
        Catch
        End Try


        ' Writes only when nothing is stored yet or the name differs. Picking the table already
        ' stored neither saves nor raises DataChanged.
        If oTable Is Nothing OrElse oTable.TableName <> oSelectedTable.TableName Then
          ' The table is fetched from SourceTables by name rather than taken from the list item.
          moInfo.Table = (moInfo.SourceTables.Tables.Tables.Item(oSelectedTable.TableName))
          moInfo.Save()
          OnDataChanged()
        End If

      End If
    Catch ex As Exception
      ShowError(ex, "")
    End Try

  End Sub

  Protected Overridable Sub OnDataChanged()
    RaiseEvent DataChanged(Me, EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Returns the display names in combo order, after rethrowing any error kept from Init.
  ''' </summary>
  Public Function Items() As Collection Implements IMenuList.Items
    Dim col As New Collection

    If Not moInitError Is Nothing Then
      Throw moInitError
    End If

    Dim oItem As GenericListItem
    For Each oItem In cmbItems.Items
      col.Add(oItem.Display)
    Next
    Return col
  End Function

  Public Function SelectedItem() As String Implements IMenuList.SelectedItem
    ' If moInfo or its Table is Nothing, the error is skipped and the function returns Nothing.
    On Error Resume Next
    Return Me.moInfo.Table.TableName
  End Function
  ''' <summary>
  ''' Selects the first item whose display text equals vsItem, which runs the selection handler and
  ''' may save. A name with no match changes nothing.
  ''' </summary>
  Public Sub SelectItem(ByVal vsItem As String) Implements IMenuList.SelectItem
    Dim oItem As GenericListItem
    For Each oItem In Me.cmbItems.Items
      If oItem.Display = vsItem Then
        Me.cmbItems.SelectedItem = oItem
        Return
      End If
    Next

  End Sub

  Private Sub ucStaticList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.HelpProvider1.HelpNamespace = DalnoRexHelpFile()
  End Sub

  Private Sub lblError_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblError.TextChanged
    ToolTip1.SetToolTip(lblError, lblError.Text)
  End Sub

  Public Sub Init3(ByVal voPropertyNode As System.Windows.Forms.TreeNode, ByVal voImageReference As Utility.ImageReference) Implements Utility.IProjectPropertyTreeItem.Init
    voPropertyNode.Text = psNodeText()
  End Sub

  ''' <summary>
  ''' For example, description "Source" with stored table "Orders" gives "Source (Orders)". With no
  ''' table it gives just "Source".
  ''' </summary>
  Private Function psNodeText() As String
    If moInfo.Table Is Nothing Then
      Return moVar.Description
    Else
      Return moVar.Description & " (" & moInfo.Table.TableName & ")"
    End If
  End Function


End Class
