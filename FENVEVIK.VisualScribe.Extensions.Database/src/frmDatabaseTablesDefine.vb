' Modal editor for the set of database tables stored on a document node. It copies the node's
' dataset into a working TablesSelectionWithFKs model and shows it on the layout control. There
' the user can import, add by hand, edit, rename, refresh, preview and remove tables and foreign
' keys, and the result is written back only after OK. bShowForm builds the working copy through
' pInitDataset, resolves the connection through pCheckDBConnection, blocks in ShowDialog and then
' stores the snapshot that cmdOK_Click took. The fields moDB and moDBInfo are shared by every
' import, refresh and preview path and are reloaded by pGetDBConnection whenever the connection is
' rechecked. Option Compare Text makes every string "=" in this file case-insensitive, including
' the reference-key test and table-name matching.
Option Compare Text

Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Imports FENVEVIK.VisualScribe.Utility
Imports ADODB
Imports System.Data.Common

''' <summary>
''' Inherits PositionSavableForm so window placement is persisted; the two overrides near the end
''' add the schema panel width and the preview panel height.
''' </summary>
Friend Class frmDatabaseTablesDefine
    Inherits PositionSavableForm

    ''' <summary>
    ''' Working model shown on ucEditTables; pInitDataset replaces it wholesale, and its
    ''' StructureChanged event keeps the Remove All button in step with the table count.
    ''' </summary>
    Private WithEvents moTables As TablesSelectionWithFKs
    ''' <summary>
    ''' The node's stored value. Its Tables are replaced only after OK, but TablesPosition and the
    ''' build-time connection are updated while the dialog is still open.
    ''' </summary>
    Private moInfo As DBTablesInfo
    Private moNode As Engine.Node
    ''' <summary>
    ''' Nothing whenever no connection could be resolved; Add, Refresh and preview all depend on it.
    ''' </summary>
    Private moDB As System.Data.Common.DbConnection
    Private moDBInfo As DBConnectionInfo
    ''' <summary>
    ''' Declared WithEvents so AddClick can import tables while the add dialog is showing;
    ''' cmdAdd_Click clears it in its Finally.
    ''' </summary>
    Private WithEvents mfrmAddTables As frmTablesAdd
    ''' <summary>
    ''' Set only by cmdOK_Click; bShowForm returns it.
    ''' </summary>
    Private mbSavechanges As Boolean = False
    ''' <summary>
    ''' Same collection as moTables.Tables, kept as a field so its TableRemoved event can drop the
    ''' DataTable from the underlying DataSet.
    ''' </summary>
    Private WithEvents moTablesList As TablesCollection
    ''' <summary>
    ''' Foreign keys of the current model, re-pointed by pInitDataset each time the model is
    ''' rebuilt; pRemoveFKs works on it.
    ''' </summary>
    Private WithEvents moFKs As FKContraintsCollection
    ''' <summary>
    ''' Snapshot created on OK and assigned to moInfo.Tables after the dialog closes.
    ''' </summary>
    Private moSavedDataset As DataSet
    ''' <summary>
    ''' Empty means no warning. Otherwise it is shown before each import and drives the blinking
    ''' warning button.
    ''' </summary>
    Private msWarning As String
    ''' <summary>
    ''' Holds the warning button's picture so the blink timer can restore it after blanking it.
    ''' </summary>
    Private moWarningImage As Image
    ''' <summary>
    ''' Cache of read-only preview DataViews, keyed by the table name's ToString, so reselecting a
    ''' table does not requery the database.
    ''' </summary>
    Private mcolResults As New LookupDictionary

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Returns True only when the user closed the dialog with OK. On cancel, the node's Tables are
    ''' left as they were, because all editing happens on a copy.
    ''' </summary>
    Public Function bShowForm(ByVal voNode As Engine.Node) As Boolean
        Dim orect As Rectangle

        moNode = voNode
        moInfo = voNode.ValueObject("")

        ' Builds the working copy before the connection is checked, so the layout control receives
        ' whatever moDB holds at this point.
        pInitDataset(moInfo.Tables, moInfo.TablesPosition)

        orect = Screen.PrimaryScreen.WorkingArea
        ' Sizes the dialog to 80% of the primary working area; for example, 1920x1040 gives
        ' 1536x832.
        Size = New Size(CInt(orect.Width * 0.8), CInt(orect.Height * 0.8))
        Me.StartPosition = FormStartPosition.CenterScreen

        Me.Text = voNode.NodeOfVarDef.Description

        pCheckDBConnection()
        ' Only this reference key shows the database selector; the comparison ignores case under
        ' Option Compare Text.
        If moInfo.DBConnectionNodeRef.VarDefinitionReference.ReferenceKey = "_SBT" Then
            pPopulateDBList()
            pnlDBSelection.Visible = True
        Else
            pnlDBSelection.Visible = False
        End If

        ' Blocks until the form closes; all editing happens in the event handlers below.
        Me.ShowDialog()

        If mbSavechanges Then
            ' Positions are saved before the dataset is swapped, and moInfo.Save then persists
            ' both together.
            ucEditTables.SavePositionData(moInfo.TablesPosition)
            moInfo.Tables = moSavedDataset
            moInfo.Save()
        End If

        Return mbSavechanges
    End Function

    ''' <summary>
    ''' Fills cmbDB with every node in scope whose parser type can cast data into a DBConnection and
    ''' whose connection is open. It preselects the entry whose connection object is the same
    ''' instance as the current one.
    ''' </summary>
    Private Sub pPopulateDBList()
        Dim ocol As Collection
        Dim dummy As DBConnection
        Dim ocurDBInfo As DBConnectionInfo
        Dim ochildNode As Engine.Node
        Dim ochildNodeObj As Engine.ParserBaseClass
        Dim ochildNodeDBInfo As DBConnectionInfo
        Dim ocurItem As GenericListItem = Nothing
        Dim odummyItem As GenericListItem
        Dim oex As Exception

        ocol = moNode.NodeOfElement.GetAllNodesInScope(Nothing)
        ' This instance is used only for its CanCastDataFrom test and its NativeType, never as a
        ' real connection.
        dummy = New DBConnection
        ocurDBInfo = moInfo.DBConnection
        cmbDB.Items.Clear()
        For Each ochildNode In ocol
            ' Nodes without a data type cannot be resolved to a parser, so they are skipped.
            If ochildNode.DataType = "" Then
                Continue For
            End If

            ochildNodeObj = Nothing
            ochildNodeObj = moNode.NodeOfElement.Document.Finder.FindObjectByFullName(Engine.FindObjectType.fotParser, ochildNode.DataType)
            If ochildNodeObj Is Nothing OrElse Not CType(dummy, Engine.ParserBaseClass).CanCastDataFrom(ochildNodeObj) Then
                'the node has absoluetly nothing to do with our import filter 
                Continue For
            End If

            ' The node value is fetched as the native DBConnection type so IsConnected can filter
            ' out closed connections.
            ochildNodeDBInfo = ochildNode.ValueObject(dummy.NativeType)
            If Not ochildNodeDBInfo.IsConnected Then
                Continue For
            End If

            ' A failure on one node skips it without stopping the scan. If the failure happens on
            ' the identity test, that item has already been added to the list but is not
            ' preselected.
            Try
                odummyItem = New GenericListItem(ochildNodeDBInfo.DBDisplayName, ochildNode)
                cmbDB.Items.Add(odummyItem)
                ' Uses reference identity (Is), so two separate connection objects to the same
                ' database do not count as a match.
                If Not ocurDBInfo Is Nothing AndAlso ocurDBInfo.DatabaseConnection Is CType(ochildNode.ValueObject("OLEDBConnection"), DBConnectionInfo).DatabaseConnection Then
                    ocurItem = odummyItem
                End If
            Catch oex
            End Try
        Next

        ' Falls back to the only entry when nothing matched. With two connected candidates and no
        ' match, the selection stays empty.
        If ocurItem Is Nothing AndAlso cmbDB.Items.Count = 1 Then
            ocurItem = cmbDB.Items(0)
        End If
        ' When this changes the selection, the combo raises SelectedValueChanged, which stores the
        ' node as the build-time connection and rechecks it.
        cmbDB.SelectedItem = ocurItem
    End Sub

    ''' <summary>
    ''' Reloads the connection fields and builds a warning when the import handler is one of the
    ''' generic default ones. It enables Add and Refresh only when a connection exists.
    ''' </summary>
    Private Sub pCheckDBConnection()
        pGetDBConnection()
        ' Cleared first so a warning from a previous connection does not survive a switch to a
        ' supported one.
        msWarning = ""

        If Not moDB Is Nothing Then
            If TypeOf moDBInfo.ImportHandler Is DefaultDBODBCImportServer OrElse _
                    TypeOf moDBInfo.ImportHandler Is DefaultDBOLEDBImportServer Then
                msWarning = "You are attempting to use an DB Provider/Driver that is not currently supported." & vbNewLine & vbNewLine & _
                    "The DB Provider/Driver being used is:" & vbNewLine & _
                    moDBInfo.ProviderOrDriverName & vbNewLine & vbNewLine & _
                    "As a result, a 'default' Import filter will be used in an attempt to import from the connected database, which may or may not work." & vbNewLine & vbNewLine & _
                    "To ensure successful operation, see the 'How To' section of the Visual Scribe Database Extensions Help."

                ' The image is captured only when present, because the blink timer may have
                ' blanked the button at the moment this runs.
                If Not cmdWarning.Image Is Nothing Then
                    moWarningImage = cmdWarning.Image
                End If
                tmrWarning.Enabled = True
                cmdWarning.Visible = True
            End If

            tipAll.SetToolTip(cmdAdd, "Add table(s) from Database '" & moDBInfo.DBDisplayName & "'")
            tipAll.SetToolTip(cmdRefreshTables, "Refresh all table(s) from Database '" & moDBInfo.DBDisplayName & "'")
        End If

        ' Settles the warning button from msWarning alone, which also stops the blink when the new
        ' connection needs no warning.
        If msWarning = "" Then
            tmrWarning.Enabled = False
            cmdWarning.Visible = False
        Else
            tmrWarning.Enabled = True
            cmdWarning.Visible = True
        End If

        ' cmdAdd_EnabledChanged passes this state on to the Add and Refresh menu items.
        cmdAdd.Enabled = Not moDB Is Nothing
        cmdRefreshTables.Enabled = cmdAdd.Enabled
    End Sub

    ''' <summary>
    ''' Rebuilds the whole model from a dataset. DataSet.Copy takes structure and data, so later
    ''' edits never reach voDataSet. Foreign-key constraints are then stripped from the copy, the
    ''' model is bound to the layout control, and the saved positions are restored.
    ''' </summary>
    Private Sub pInitDataset(ByVal voDataSet As DataSet, ByVal voPosition As DBTablesInfo.TablesPositionDictionary)
        Dim odsworking As DataSet

        odsworking = voDataSet.Copy
        moTables = New TableList.TablesSelectionWithFKs(odsworking)
        moTablesList = moTables.Tables
        ' Sets the initial Remove All state; moTables_StructureChanged keeps it current
        ' afterwards.
        cmdRemoveAllTables.Enabled = moTables.Tables.Count > 0

        pRemoveAllFKs(odsworking)

        ucEditTables.Database = moDB
        ucEditTables.Init(moTables)
        ' Must be re-read here because moTables is a new object; otherwise pRemoveFKs would act on
        ' the old model's keys.
        moFKs = moTables.ForeignKeys
        ucEditTables.RestorePosition(voPosition)
    End Sub

    ''' <summary>
    ''' Each tick swaps the button image between the saved picture and nothing, making the warning
    ''' blink.
    ''' </summary>
    Private Sub tmrWarning_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWarning.Tick
        If cmdWarning.Image Is Nothing Then
            cmdWarning.Image = moWarningImage
        Else
            cmdWarning.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stops the blink and puts the picture back so the button is not left blank, then shows the
    ''' full warning text.
    ''' </summary>
    Private Sub cmdWarning_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdWarning.Click
        tmrWarning.Enabled = False
        cmdWarning.Image = moWarningImage
        MsgBox(msWarning, , "Table Import Warning")
    End Sub

    ''' <summary>
    ''' The constraints are collected first and removed in a second pass, because removing from a
    ''' ConstraintCollection while a For Each enumerates it throws an InvalidOperationException.
    ''' </summary>
    Private Sub pRemoveAllFKs(ByVal voDS As DataSet)
        'RemoveAllFKs: this is a large limitation, however, until we have the code in place to "intelligently" select the tables and FieldPair
        '   names on import, then we will not bring back the ForeignKey information from the database

        Dim ofkColl As New Collection
        Dim ofk As ForeignKeyConstraint
        Dim odt As DataTable
        Dim oconst As Constraint

        For Each odt In voDS.Tables
            For Each oconst In odt.Constraints
                If TypeOf oconst Is ForeignKeyConstraint Then
                    ofkColl.Add(oconst)
                End If
            Next
        Next

        For Each ofk In ofkColl
            ' ofk.Table is the child table that owns the constraint, so the removal is made from
            ' that table's own collection.
            ofk.Table.Constraints.Remove(ofk)
        Next
    End Sub

    ''' <summary>
    ''' Reached from the button and the menu. It repeats any provider warning, fetches the existing
    ''' tables and views, and opens the add dialog. The actual import happens in
    ''' mfrmAddTables_AddClick when that dialog raises AddClick.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click, mnuAddTables.Click
        Dim ovartabs As DBTable.DataTableName()
        Dim ovarviews As DBTable.DataTableName()

        Try
            If msWarning <> "" Then
                MsgBox(msWarning, , "Table Import Warning")
            End If

            ovartabs = moDBInfo.ImportHandler.ExistingTables(moDB)
            ovarviews = moDBInfo.ImportHandler.ExistingViews(moDB)
            mfrmAddTables = New frmTablesAdd

            Dim sDBConnection As String = ""
            ' The connection name is requested only while connected; otherwise the dialog receives
            ' an empty string.
            If moDBInfo.IsConnected Then
                sDBConnection = moDBInfo.ImportHandler.DBConnectionName(moDBInfo.DatabaseConnection, False)
            End If

            mfrmAddTables.ShowForm(Me, ovartabs, ovarviews, moTables.Tables, False, sDBConnection, True)

        Catch ex As Exception
            ShowError(ex, "")

        Finally
            ' Runs after success or failure, so the dialog is always closed and the field cleared
            ' before the next Add.
            If Not mfrmAddTables Is Nothing Then
                mfrmAddTables.Close()
                mfrmAddTables = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a failing or Nothing DBConnection makes the next line fail
    ''' silently. Both fields are reset first so they end as Nothing rather than keeping the
    ''' previous connection.
    ''' </summary>
    Private Sub pGetDBConnection()
        ' Any error in these assignments is ignored rather than raised.
        On Error Resume Next
        moDB = Nothing
        moDBInfo = Nothing
        moDBInfo = moInfo.DBConnection
        moDB = moDBInfo.DatabaseConnection
    End Sub

    ''' <summary>
    ''' Imports all requested names in one call, then moves each resolved table that actually joined
    ''' the list to the next free spot on the layout.
    ''' </summary>
    Private Sub mfrmAddTables_AddClick(ByVal sender As Object, ByVal e As TablesEventArgs) Handles mfrmAddTables.AddClick
        Dim ovarname As DBTable.DataTableName
        Dim odsHelper As DBTables.DataSetHelper
        Dim oloc As Point
        Dim otablenew As DataTable

        Try
            clsImportTables.ImportTables(moDB, e.TableNames, moDBInfo.ImportHandler, moTables)

            For Each ovarname In e.TableNames
                ' Called for each name after the previous table has been moved, so successive
                ' tables get positions computed one after another.
                oloc = ucEditTables.GetNextFreeTablePos()
                odsHelper = New DBTables.DataSetHelper(moTables.DataSet)
                otablenew = odsHelper.ResolveTable(ovarname)
                If Not otablenew Is Nothing Then
                    ' A name that failed to import or resolve is skipped without raising an error.
                    If moTables.Tables.Contains(otablenew) Then
                        ucEditTables.MoveTable(otablenew, oloc)
                    End If
                End If
            Next
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The snapshot is taken before the flag is set. If CreateAsDataset throws, the error is shown,
    ''' mbSavechanges stays False and the dialog remains open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            moSavedDataset = moTables.CreateAsDataset
            mbSavechanges = True
            Close()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the button, the menu and the layout's delete key. After confirmation, foreign keys
    ''' touching the table are removed before the table itself.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click, mnuTableRemove.Click, ucEditTables.evTableDeletePress
        Dim otable As DataTable

        Try
            otable = ucEditTables.SelectedTable()
            If Not otable Is Nothing Then
                If MsgBox("Are you sure you wish to remove the table '" & otable.TableName & "' ?", MsgBoxStyle.Critical Or vbOKCancel) = vbOK Then
                    pRemoveFKs(otable)
                    moTables.Tables.Remove(otable)
                    ' The removed table was the selection, so Remove is disabled until another
                    ' table is selected; cmdRemove_EnabledChanged also disables Show Contents.
                    cmdRemove.Enabled = False
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucEditTables_evSelectedTableChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucEditTables.evSelectedTableChanged
        Try
            pSelectTable()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Syncs the side panels with the layout selection. With a table selected, it fills the
    ''' structure view and the property grid and updates the preview from cache when the preview
    ''' panel is open; with none selected, it hides them.
    ''' </summary>
    Private Sub pSelectTable()
        Dim otable As DataTable

        otable = ucEditTables.SelectedTable
        cmdRemove.Enabled = Not otable Is Nothing

        If otable Is Nothing Then
            ucTDisplay.Visible = False
            pgTable.Visible = False
        Else
            pSetDisplayTable(otable)
            ' The grid edits a DataTableHelper wrapping the selected table; changes raise
            ' PropertyValueChanged, handled below.
            pgTable.SelectedObject = New DBTable.DataTableHelper(otable)
            pgTable.Visible = True
            ucTDisplay.Visible = True
        End If

        If pnlTableContentsShow.Visible Then
            If otable Is Nothing Then
                pRefreshContentsData(Nothing, False)
            Else
                ' Passes False so an already cached preview is reused rather than requeried.
                pRefreshContentsData(New DBTable.DataTableHelper(otable), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the structure-view info from the node's element and its GENTYPE reference, then
    ''' points it at the given table.
    ''' </summary>
    Private Sub pSetDisplayTable(ByVal voSelTable As DataTable)
        Dim tinfo As DBTableInfo

        tinfo = New DBTableInfo(moInfo.BelongsToElement, moInfo.NodeReferences.Item("GENTYPE"))
        tinfo.Table = voSelTable
        ucTDisplay.DisplayData(tinfo)
    End Sub

    ''' <summary>
    ''' After a property edit, the table is redrawn, positions are saved to moInfo, and the
    ''' structure view is rebuilt so it shows the change.
    ''' </summary>
    Private Sub pgTable_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgTable.PropertyValueChanged
        Dim otable As DataTable

        Try
            otable = ucEditTables.SelectedTable()
            If Not otable Is Nothing Then
                ucEditTables.RefreshTable(otable)
                ucEditTables.SavePositionData(moInfo.TablesPosition)
                pSetDisplayTable(otable)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a foreign key only needs a repaint to highlight it.
    ''' </summary>
    Private Sub ucEditTables_evSelectedFKChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucEditTables.evSelectedFKChanged
        ucEditTables.Refresh()
    End Sub

    ''' <summary>
    ''' Tables are first copied into a Collection because removing from moTables.Tables while
    ''' enumerating it would break the enumeration. Each table's foreign keys go before the table.
    ''' </summary>
    Private Sub cmdRemoveAllTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAllTables.Click, mnuRemoveAll.Click
        Dim ocol As Collection
        Dim otable As DataTable

        Try
            If MsgBox("Are you sure you wish to remove all tables ?", MsgBoxStyle.Critical Or vbOKCancel) = vbOK Then
                ocol = New Collection
                For Each otable In moTables.Tables
                    ocol.Add(otable)
                Next
                For Each otable In ocol
                    pRemoveFKs(otable)
                    moTables.Tables.Remove(otable)
                    cmdRemove.Enabled = False
                Next
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes every foreign key whose child or parent is the table. The index advances only when
    ''' nothing was removed, because removal shifts the next key into the same slot. For example,
    ''' with [T→A, B→C, D→T] and T given, index 0 is removed, B→C moves to 0 and is kept (index
    ''' becomes 1), D→T is removed, and the loop ends at Count 1.
    ''' </summary>
    Private Sub pRemoveFKs(ByVal voForTable As DataTable)
        Dim index As Integer
        Dim ofk As ForeignKeyConstraint

        index = 0
        Do Until index >= moFKs.Count
            ofk = moFKs.Item(index)
            If ofk.Table Is voForTable OrElse ofk.RelatedTable Is voForTable Then
                moFKs.RemoveConstraint(ofk)
            Else
                index += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Mirrors a removal from the table list into the DataSet that owns the table, so the snapshot
    ''' taken on OK no longer contains it.
    ''' </summary>
    Private Sub moTablesList_TableRemoved(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Extensions.Database.TableList.TableEventArgs) Handles moTablesList.TableRemoved
        'remove the table from the dataset
        Dim ods As DataSet = e.Table.DataSet

        If ods.Tables.Contains(e.Table.TableName) Then
            ods.Tables.Remove(e.Table)
        End If
    End Sub

    ''' <summary>
    ''' The FK menu is shown at the event coordinates as given.
    ''' </summary>
    Private Sub ucEditTables_evFKPopupMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.evFKPopupMenu
        Dim ocornew As Point = New Point(e.X, e.Y)

        cmnuFK.Show(ucEditTables, ocornew)
    End Sub

    ''' <summary>
    ''' The event point is converted with PointToClient before the table menu is shown relative to
    ''' the layout control.
    ''' </summary>
    Private Sub ucEditTables_evTablePopupMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.evTablePopupMenu
        Dim ocornew As Point = New Point(e.X, e.Y)
        Dim ocorlocal As Point

        ocorlocal = ucEditTables.PointToClient(ocornew)

        cmnuTable.Show(ucEditTables, ocorlocal)
    End Sub

    ''' <summary>
    ''' Removes the selected foreign key without confirmation, from the menu or the layout's delete
    ''' key.
    ''' </summary>
    Private Sub mnuFKRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFKRemove.Click, ucEditTables.evFKDeletePress
        moTables.ForeignKeys.RemoveConstraint(ucEditTables.SelectedForeignKey)
    End Sub

    Private Sub mnuFKEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFKEdit.Click
        pEditFK(ucEditTables.SelectedForeignKey)
    End Sub

    ''' <summary>
    ''' Opens the editor on the key. A returned key replaces the original (remove first, then add);
    ''' Nothing leaves it unchanged.
    ''' </summary>
    Private Sub pEditFK(ByVal voFK As ForeignKeyConstraint)
        Try
            Dim ofrm As New frmEditFK
            Dim onew As ForeignKeyConstraint

            onew = ofrm.EditForeignKey(Me, voFK, False)
            If Not onew Is Nothing Then
                moTables.ForeignKeys.RemoveConstraint(voFK)
                moTables.ForeignKeys.Add(onew)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the schema panel width and the preview panel height, stored as percentages of the form,
    ''' under SPECIFIC so they scale when the form is later a different size.
    ''' </summary>
    Protected Overrides Sub SaveFormPosDetails(ByVal voSaveToNode As System.Xml.XmlNode)
        MyBase.SaveFormPosDetails(voSaveToNode)
        Dim onodeSpecific As Xml.XmlNode
        Dim onodeSchema As Xml.XmlNode
        Dim onodeTablePrev As Xml.XmlNode

        onodeSpecific = modXML.AddSingleNode(voSaveToNode, "SPECIFIC")
        onodeSchema = modXML.AddSingleNode(onodeSpecific, "SCHEMAPANEL")
        modXML.SetAttribute(onodeSchema, "W", CStr(WidthCoordToPercent(pnlSchema.Width)))

        onodeTablePrev = modXML.AddSingleNode(onodeSpecific, "TABLEPREVPANEL")
        modXML.SetAttribute(onodeTablePrev, "H", CStr(HeightCoordToPercent(pnlTableContentsShow.Height)))
    End Sub

    ''' <summary>
    ''' Missing attributes leave the designer sizes in place. Val yields 0 for non-numeric text,
    ''' which is then converted back to a coordinate.
    ''' </summary>
    Protected Overrides Sub RestoreFormPosDetails(ByVal voFromNode As System.Xml.XmlNode)
        MyBase.RestoreFormPosDetails(voFromNode)
        Dim onodeSchema As Xml.XmlNode
        Dim onodeTablePrev As Xml.XmlNode

        onodeSchema = voFromNode.SelectSingleNode("SPECIFIC/SCHEMAPANEL/@W")
        If Not onodeSchema Is Nothing Then
            pnlSchema.Width = PercentToWidthCoord(CSng(Val(onodeSchema.InnerText)))
        End If

        onodeTablePrev = voFromNode.SelectSingleNode("SPECIFIC/TABLEPREVPANEL/@H")
        If Not onodeTablePrev Is Nothing Then
            pnlTableContentsShow.Height = PercentToHeightCoord(CSng(Val(onodeTablePrev.InnerText)))
        End If
    End Sub

    ''' <summary>
    ''' A right click on the layout's empty area opens the work-area menu at the click point.
    ''' </summary>
    Private Sub ucEditTables_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucEditTables.MouseDown
        Dim ocornew As Point

        Try
            If e.Button = MouseButtons.Right Then
                ocornew = New Point(e.X, e.Y)
                cmnuWorkArea.Show(ucEditTables, ocornew)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the structure editor until the user cancels or picks a name not already in the
    ''' DataSet. The same otable is passed each time so earlier input is kept between attempts.
    ''' </summary>
    Private Sub cmdAddManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddManual.Click, mnuAddTableMan.Click
        Dim obNew As Boolean
        Dim otable As New DataTable("NewTable")
        Dim otableCreated As DataTable
        Dim opointDraw As Point

        Try
            Do
                Dim ofrmEdit As New frmEditTableStructure
                obNew = ofrmEdit.EditTable(Nothing, True, False, otable, Me, "Add New Table")

                If Not obNew Then
                    Exit Do
                End If

                ' The DataTableCollection string indexer returns Nothing for an absent name, which
                ' marks the name as unique.
                If moTables.DataSet.Tables(otable.TableName) Is Nothing Then
                    'no table of that name, so is ok
                    Exit Do
                Else
                    MsgBox("The table '" & otable.TableName & "' already exists.  Please choose a unique table name")
                End If
            Loop

            If obNew Then
                ' Clone copies the structure without rows. The copy is added to the DataSet first
                ' and then to the model list.
                otableCreated = otable.Clone
                moTables.DataSet.Tables.Add(otableCreated)
                ' The free position is taken before the table joins the list, then applied with
                ' MoveTable.
                opointDraw = ucEditTables.GetNextFreeTablePos()
                moTables.Tables.Add(otableCreated)
                ucEditTables.MoveTable(otableCreated, opointDraw)
                ucEditTables.SelectTable(otableCreated)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected table inside a fresh dataset built from the model and merges the result
    ''' with AddTableToDataset. It then creates a new layout control with the old one's settings,
    ''' rebuilds the model on it and disposes the old control. Positions are saved before editing so
    ''' the rebuilt layout can restore them.
    ''' </summary>
    Private Sub mnuTableEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTableEdit.Click
        Try
            Dim otable As DataTable
            Dim ofrmEdit As frmEditTableStructure
            Dim ods As DataSet
            Dim odsHelper As DBTables.DataSetHelper
            Dim odsUpdate As DataSet

            ods = moTables.CreateAsDataset
            ' With no table selected this raises an exception, which the Catch below reports
            ' through ShowError.
            otable = ods.Tables.Item(ucEditTables.SelectedTable.TableName)
            ofrmEdit = New frmEditTableStructure
            ucEditTables.SavePositionData(moInfo.TablesPosition)
            If ofrmEdit.EditTable(Nothing, False, False, otable, Me, "Edit table '" & otable.TableName & "'") Then
                odsHelper = New DBTables.DataSetHelper(ods)
                odsUpdate = odsHelper.AddTableToDataset(otable)

                'then swap control for a new 
                Dim onew As New ucTablesLayout
                With onew
                    .Visible = False
                    .AllowColumnDrop = ucEditTables.AllowColumnDrop
                    .AllowDrop = ucEditTables.AllowDrop
                    .AutoScroll = ucEditTables.AutoScroll
                    .Database = ucEditTables.Database
                    .Dock = ucEditTables.Dock
                    ' Given the same name as the control it replaces.
                    .Name = "ucEditTables"
                End With
                ucEditTables.Parent.Controls.Add(onew)

                Dim oold As ucTablesLayout = ucEditTables
                ' Assigning the WithEvents field unhooks the handlers from the old control and
                ' hooks them to the new one.
                ucEditTables = onew
                pInitDataset(odsUpdate, moInfo.TablesPosition)
                ucEditTables.SelectTable(otable)
                ucEditTables.Visible = True
                ' The old control is removed and disposed only after the new one is initialised
                ' and visible.
                oold.Parent.Controls.Remove(oold)
                oold.Dispose()
                oold = Nothing
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the Add and Refresh menu items enabled exactly when the Add button is, which requires
    ''' a connection.
    ''' </summary>
    Private Sub cmdAdd_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.EnabledChanged
        mnuAddTables.Enabled = cmdAdd.Enabled
        mnuTableRefresh.Enabled = cmdAdd.Enabled
    End Sub

    Private Sub moTables_StructureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTables.StructureChanged
        ' Triggered by model structure changes, so Remove All is enabled only while at least one
        ' table remains.
        cmdRemoveAllTables.Enabled = moTables.Tables.Count > 0
    End Sub

    Private Sub cmdRemoveAllTables_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAllTables.EnabledChanged
        mnuRemoveAll.Enabled = cmdRemoveAllTables.Enabled
        ' Editing the DB name and owner also requires at least one table.
        cmdEditDBName.Enabled = cmdRemoveAllTables.Enabled
    End Sub

    Private Sub frmDatabaseTablesDefine_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = DalnoRexHelpFile()
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with the DB name and owner of the first table in the list and opens it
    ''' just below the button. On OK, each field the user ticked is applied to every table, then the
    ''' tables and the side panels are refreshed.
    ''' </summary>
    Private Sub cmdEditDBName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditDBName.Click
        Dim ofrm As frmEditOwnerAndDBName
        Dim osName As String
        Dim osOwner As String
        Dim otable As DataTable
        Dim opnt As Point
        Dim onew As DBTable.DataTableHelper
        Dim otableHelper As DBTable.DataTableHelper

        Try
            osName = ""
            osOwner = ""
            If moTables.Tables.Count > 0 Then
                For Each otable In moTables.Tables
                    otableHelper = New DBTable.DataTableHelper(otable)
                    osName = otableHelper.DBName
                    osOwner = otableHelper.Owner
                    ' Only the first table supplies the defaults.
                    Exit For
                Next
                ofrm = New frmEditOwnerAndDBName
                ofrm.DBNameText = osName
                ofrm.OwnerText = osOwner
                ' The button's bottom-left corner in screen coordinates, so the dialog opens
                ' directly beneath it.
                opnt = cmdEditDBName.PointToScreen(New Point(0, cmdEditDBName.Height))
                ofrm.Location = opnt
                If ofrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    For Each otable In moTables.Tables
                        onew = New DBTable.DataTableHelper(otable)
                        If ofrm.DBNameChecked Then
                            onew.DBName = ofrm.DBNameText
                        End If
                        If ofrm.OwnerChecked Then
                            onew.Owner = ofrm.OwnerText
                        End If
                        ucEditTables.RefreshTable(otable)
                    Next
                    If ucEditTables.SelectedTable() Is Nothing = False Then
                        pSetDisplayTable(ucEditTables.SelectedTable)
                        ' Reassigning the same object makes the property grid reload, so the new
                        ' name and owner appear.
                        pgTable.SelectedObject = pgTable.SelectedObject
                    End If
                    ucEditTables.SavePositionData(moInfo.TablesPosition)
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen connection node, or Nothing when the selection is cleared, as the
    ''' build-time connection and rechecks it, so later imports and previews use the new database.
    ''' </summary>
    Private Sub cmbDB_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDB.SelectedValueChanged
        Try
            Dim oitem As GenericListItem = cmbDB.SelectedItem
            Dim onode As Engine.Node = Nothing

            If Not oitem Is Nothing Then
                onode = CType(oitem.Value, Engine.Node)
            End If

            moInfo.SetScriptBuildingTimeConnection(onode)
            pCheckDBConnection()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Re-imports the selected table. The old table is renamed "(Refreshing)" with blank owner and
    ''' DB name so the imported copy cannot clash with it. The new table takes over the old one's
    ''' location and selection, and the old table and its foreign keys are removed. Finally restores
    ''' the old name if the old table is still listed.
    ''' </summary>
    Private Sub mnuTableRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTableRefresh.Click
        Dim ovartabs As DBTable.DataTableName()

        Try
            ovartabs = poGetTablesAndViews()

            Dim otable As DataTable = ucEditTables.SelectedTable
            Dim ovartab As DBTable.DataTableName

            If Not otable Is Nothing Then
                ' Throws below when the table has no unambiguous match among the database's tables
                ' and views.
                ovartab = poGetMatchingImportTable(otable, ovartabs)
                If Not ovartab Is Nothing Then
                    Dim ovarname As DBTable.DataTableName
                    Dim otableHelper As DBTable.DataTableHelper
                    Dim onew As DataTable = Nothing
                    Dim oloc As Point
                    Dim odsHelper As DBTables.DataSetHelper

                    ' Layout events are suppressed during the swap and re-enabled in the Finally,
                    ' even when the import fails.
                    ucEditTables.IgnoreEvents()
                    ovarname = New DBTable.DataTableName
                    otableHelper = New DBTable.DataTableHelper(otable)
                    ' The original name, owner and DB name are captured before the rename so
                    ' pRestoreTableName can put them back.
                    ovarname.SetTableName(otableHelper)

                    Try
                        otableHelper.TableName = "(Refreshing)"
                        otableHelper.Owner = ""
                        otableHelper.DBName = ""

                        clsImportTables.ImportTables(moDB, New DBTable.DataTableName() {ovartab}, moDBInfo.ImportHandler, moTables)

                        odsHelper = New DBTables.DataSetHelper(moTables.DataSet)
                        onew = odsHelper.ResolveTable(ovartab)
                        If Not onew Is Nothing Then
                            If moTables.Tables.Contains(onew) Then
                                'we are adding a completely new table, so just add
                                ucEditTables.RefreshTable(onew)
                                oloc = ucEditTables.GetTableLocation(otable)
                                ucEditTables.MoveTable(onew, oloc)
                                ucEditTables.SelectTable(onew)

                                pRemoveFKs(otable)
                                moTables.Tables.Remove(otable)
                            End If
                        End If
                    Finally
                        ucEditTables.AnswerEvents()
                        ' onew is still Nothing if resolution failed.
                        ucEditTables.SelectTable(onew)
                        pRestoreTableName(otable, ovarname)
                    End Try

                    If Not onew Is Nothing Then
                        ucEditTables.RefreshTable(onew)
                    End If
                Else
                    Throw New ApplicationException("Unable to Refresh Table - unable to locate the source table in the database.")
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the database's tables followed by its views in one typed array; ArrayList.ToArray
    ''' with the element type produces DataTableName() rather than Object().
    ''' </summary>
    Private Function poGetTablesAndViews() As DBTable.DataTableName()
        Dim ovartabs As DBTable.DataTableName()
        Dim ovarview As DBTable.DataTableName()

        Dim oalist As ArrayList

        ovartabs = moDBInfo.ImportHandler.ExistingTables(moDB)
        ovarview = moDBInfo.ImportHandler.ExistingViews(moDB)

        oalist = New ArrayList()
        oalist.AddRange(ovartabs)
        oalist.AddRange(ovarview)

        Return CType(oalist.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function

    ''' <summary>
    ''' Finds the database entry for a table in three passes. First, the first entry whose full name
    ''' equals the table's name. Next, an entry matching on both name and owner, accepted only if
    ''' unique. Last, one matching on name alone, also only if unique. For example, a table ORDERS
    ''' with no owner against dbo.ORDERS and sales.ORDERS matches nothing in the second pass and two
    ''' in the third, so Nothing is returned.
    ''' </summary>
    Private Function poGetMatchingImportTable(ByVal voExistingTable As DataTable, ByVal varyTables() As DBTable.DataTableName)
        Dim ovartabMatch As DBTable.DataTableName = Nothing
        Dim ovartabThis As DBTable.DataTableName

        With New DBTable.DataTableHelper(voExistingTable)
            For Each ovartabThis In varyTables
                If ovartabThis.FullTableName = voExistingTable.TableName Then
                    Return ovartabThis
                End If
            Next
            For Each ovartabThis In varyTables
                If ovartabThis.TableName = .TableName AndAlso ovartabThis.Owner = .Owner Then
                    If ovartabMatch Is Nothing Then
                        ovartabMatch = ovartabThis
                    Else
                        ovartabMatch = Nothing
                        Exit For
                    End If
                End If
            Next
            ' Reaching the third pass means ovartabMatch is Nothing again, so that pass starts
            ' clean.
            If Not ovartabMatch Is Nothing Then
                Return ovartabMatch
            End If
            For Each ovartabThis In varyTables
                If ovartabThis.TableName = .TableName Then
                    If ovartabMatch Is Nothing Then
                        ovartabMatch = ovartabThis
                    Else
                        ovartabMatch = Nothing
                        Exit For
                    End If
                End If

            Next
        End With

        Return ovartabMatch
    End Function

    ''' <summary>
    ''' Refreshes every table that has a matching database entry. It lists which tables will and
    ''' will not be refreshed and asks for confirmation, then processes each pair in order using the
    ''' same rename-and-replace steps as the single-table refresh.
    ''' </summary>
    Private Sub cmdRefreshTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefreshTables.Click
        Dim ocurs As Cursor = Cursor
        Cursor = Cursors.WaitCursor

        Try
            Dim ovartabs As DBTable.DataTableName()
            Dim ocolTablesToRefresh As Collection
            Dim ocolRefreshTblNames As Collection
            Dim ocolNoRefreshTblNames As Collection
            Dim otable As DataTable
            Dim ssMsg As String
            Dim ovartab As DBTable.DataTableName
            Dim odsH As DBTables.DataSetHelper
            Dim ovartabImport As DBTable.DataTableName
            Dim onew As DataTable
            Dim otableHelper As DBTable.DataTableHelper
            Dim oloc As Point

            ovartabs = poGetTablesAndViews()

            ocolRefreshTblNames = New Collection
            ocolTablesToRefresh = New Collection
            ocolNoRefreshTblNames = New Collection

            ' The two collections are filled in step, so position n in one always pairs with
            ' position n in the other.
            For Each otable In moTables.Tables

                ovartab = poGetMatchingImportTable(otable, ovartabs)

                If Not ovartab Is Nothing Then
                    ocolRefreshTblNames.Add(otable)
                    ocolTablesToRefresh.Add(ovartab)
                Else
                    ocolNoRefreshTblNames.Add(otable)
                End If
            Next

            If ocolTablesToRefresh.Count > 0 Then

                'build information message which will be displayed to the user
                ssMsg = "The following tables will be refreshed from the Database '" & moDBInfo.DBDisplayName & "':" & vbNewLine & vbNewLine
                For Each otable In ocolRefreshTblNames
                    ssMsg = ssMsg & otable.TableName & ", "
                Next
                ' Drops the trailing ", " left by the loop.
                ssMsg = ssMsg.TrimEnd(","c, " "c)
                If ocolNoRefreshTblNames.Count > 0 Then
                    ssMsg = ssMsg & vbNewLine & vbNewLine
                    ssMsg = ssMsg & "The following tables will not be refreshed since they could not be located in the Database:" & vbNewLine & vbNewLine
                    For Each otable In ocolNoRefreshTblNames
                        ssMsg = ssMsg & otable.TableName & ", "
                    Next
                    ssMsg = ssMsg.TrimEnd(","c, " "c)
                End If
                ssMsg = ssMsg & vbNewLine & vbNewLine
                ssMsg = ssMsg & "Do you wish to continue ?"


                If MessageBox.Show(ssMsg, "Refresh Tables", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                    ' The layout is hidden and its events suppressed during the batch, and both
                    ' are restored in the inner Finally.
                    ucEditTables.Visible = False
                    ucEditTables.IgnoreEvents()
                    Try

                        ' Collections are 1-based; the loop always takes item 1 and removes it
                        ' from both at the end, so the pairing holds until both are empty.
                        Do Until ocolTablesToRefresh.Count = 0

                            otable = ocolRefreshTblNames.Item(1)
                            ovartab = ocolTablesToRefresh.Item(1)

                            ovartabImport = New DBTable.DataTableName
                            otableHelper = New DBTable.DataTableHelper(otable)
                            ovartabImport.SetTableName(otableHelper)

                            ' The old table's foreign keys are dropped before the rename and
                            ' import.
                            pRemoveFKs(otable)
                            otableHelper.TableName = "(Refreshing)"
                            otableHelper.Owner = ""
                            otableHelper.DBName = ""
                            clsImportTables.ImportTables(moDB, New DBTable.DataTableName() {ovartab}, moDBInfo.ImportHandler, moTables)

                            odsH = New DBTables.DataSetHelper(moTables.DataSet)
                            onew = odsH.ResolveTable(ovartab)
                            If Not onew Is Nothing Then
                                If moTables.Tables.Contains(onew) Then
                                    'we are adding a completely new table, so just add
                                    oloc = ucEditTables.GetTableLocation(otable)
                                    ucEditTables.RefreshTable(onew)
                                    ucEditTables.MoveTable(onew, oloc)
                                    moTables.Tables.Remove(otable)
                                End If
                            End If
                            ' A table replaced by a successful import is no longer in the list, so
                            ' only tables that were not replaced get their name back.
                            pRestoreTableName(otable, ovartabImport)


                            ocolTablesToRefresh.Remove(1)
                            ocolRefreshTblNames.Remove(1)
                        Loop
                    Catch ex As Exception
                        ' Restores the table being processed when the failure occurred, then
                        ' rethrows so the outer Catch reports it.
                        pRestoreTableName(otable, ovartabImport)
                        LogAndThrow(ex)
                    Finally
                        ucEditTables.AnswerEvents()
                        ucEditTables.Visible = True
                    End Try
                End If
            Else
                'no tables found in Database
                ssMsg = "None of the tables present can be located in the Database '" & moDBInfo.DBDisplayName & "'."
                MsgBox(ssMsg)
            End If


            ' Leaving here still runs the outer Finally, which restores the cursor.
            Exit Sub
        Catch ex As Exception
            ShowError(ex, "")

        Finally
            Cursor = ocurs
        End Try
    End Sub

    ''' <summary>
    ''' A table still in the list after a refresh attempt gets back the name, owner and DB name
    ''' saved before it.
    ''' </summary>
    Private Sub pRestoreTableName(ByVal voTable As DataTable, ByVal voOldName As DBTable.DataTableName)
        Dim otableHelper As DBTable.DataTableHelper

        ' Does nothing for Nothing arguments; after a successful refresh the old table has been
        ' removed from the list.
        If Not voTable Is Nothing AndAlso Not voOldName Is Nothing AndAlso moTables.Tables.Contains(voTable) Then
            otableHelper = New DBTable.DataTableHelper(voTable)
            otableHelper.SetTableName(voOldName)
            ucEditTables.RefreshTable(voTable)
        End If
    End Sub

    ''' <summary>
    ''' Opens the preview panel and fills it for the selected table, using the cached rows when
    ''' present.
    ''' </summary>
    Private Sub mnuTableShowData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTableShowData.Click, cmdShowContents.Click
        Try
            Dim otable As DataTable

            otable = ucEditTables.SelectedTable
            If Not otable Is Nothing Then
                pShowTableContents()
                pRefreshContentsData(New DBTable.DataTableHelper(otable), False)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The splitter follows the panel's visibility. Bringing the splitter and then the main panel
    ''' to the front changes the z-order, which controls the order in which docked controls are laid
    ''' out.
    ''' </summary>
    Private Sub pnlTableContentsShow_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTableContentsShow.VisibleChanged
        splitTableContents.Visible = pnlTableContentsShow.Visible
        splitTableContents.BringToFront()
        pnlMain.BringToFront()
    End Sub

    Private Sub cmdHideTableContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHideTableContents.Click
        pnlTableContentsShow.Visible = False
    End Sub

    Private Sub pShowTableContents()
        pnlTableContentsShow.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the preview for a table name, or a placeholder when given Nothing. It uses the cached
    ''' view unless there is none or vbRequery is True; a requery needs a connection, otherwise a
    ''' message is shown in place of the grid.
    ''' </summary>
    Private Sub pRefreshContentsData(ByVal voTable As DBTable.DataTableName, ByVal vbRequery As Boolean)
        Dim odv As DataView

        If voTable Is Nothing Then
            lblTableContentsName.Text = "(No table selected)"
            lblError.Text = ""
            lblError.Visible = True
            dgResults.Visible = False
        Else
            lblTableContentsName.Text = voTable.ToString
            ' The key is the name's ToString, the same key pShowResults stores under.
            odv = mcolResults.Item(voTable.ToString)
            If odv Is Nothing OrElse vbRequery Then
                'requery the results
                If moDBInfo Is Nothing Then
                    'no connection
                    lblError.Text = "(No Database selected)"
                    lblError.Visible = True
                    dgResults.Visible = False
                Else
                    pShowResults(voTable)
                End If
            Else
                dgResults.DataSource = odv
                lblError.Visible = False
                dgResults.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs SELECT * against the table name as formatted by the import handler's SQL generator,
    ''' using the connection's provider factory. It shows the rows in a read-only view and caches
    ''' it. Any failure is shown as text in place of the grid rather than raised.
    ''' </summary>
    Private Sub pShowResults(ByVal voTable As DBTable.DataTableName)
        Dim osSQL As String
        Dim osName As String
        Dim ocom As DbCommand
        Dim odt As DataTable
        Dim ods As DataSet
        Dim oadp As DbDataAdapter

        Try
            osSQL = "SELECT * FROM " & moDBInfo.ImportHandler.RelatedGenHandler().GetSQLFormattedTableName(voTable)
            osName = voTable.ToString

            ocom = moDBInfo.Factory().CreateCommand()

            ocom.CommandText = osSQL
            ocom.Connection = moDBInfo.DatabaseConnection

            odt = New DataTable("Result")
            ods = New DataSet
            ods.Tables.Add(odt)
            oadp = moDBInfo.Factory.CreateDataAdapter

            oadp.SelectCommand = ocom
            ' Fill(dataSet, startRecord, maxRecords, srcTable) loads at most 500 rows starting
            ' from the first, which keeps previews of large tables bounded.
            oadp.Fill(ods, 0, 500, odt.TableName)

            Dim odv As DataView = New DataView(odt)

            odv.AllowDelete = False
            odv.AllowEdit = False
            odv.AllowNew = False
            dgResults.DataSource = odv
            ' Any earlier cached view under the same name is removed before the new one is added.
            mcolResults.Remove(osName)
            mcolResults.Add(odv, osName)

            lblError.Visible = False
            dgResults.Visible = True
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
            dgResults.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Forces a requery for the selected table, replacing its cached view.
    ''' </summary>
    Private Sub cmdContentsRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContentsRefresh.Click
        Try
            Dim otable As DataTable

            otable = ucEditTables.SelectedTable
            If Not otable Is Nothing Then
                pRefreshContentsData(New DBTable.DataTableHelper(otable), True)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdRemove_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.EnabledChanged
        ' Show Contents follows the Remove button, which is enabled exactly when a table is
        ' selected.
        cmdShowContents.Enabled = cmdRemove.Enabled
    End Sub
End Class
