' Shows a modal checklist of table columns and lets the user choose which of them are selected.
' Edit fills the list with every column of every table in the field set, checks the ones already
' selected, and then shows the dialog. While the dialog is open, the ItemCheck handler updates the
' shared SelectedFields collection each time a check changes. On OK the final check states are
' applied again and the field info is saved; on cancel Restore is called instead. With single
' selection on, the select-all button is disabled and checking an item clears the others.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Friend Class frmEditFieldSelect
    Inherits PositionSavableForm

#Region "Private members"

    Private moXML As System.Xml.XmlNode
    Private moFields As MultiTableFields
    ''' <summary>
    ''' Set from the design-time settings in Edit and read by the ItemCheck handler to enforce one
    ''' checked item.
    ''' </summary>
    Private mbSingleSelect As Boolean = False
#End Region

    Public Function Edit(ByVal voParent As System.Windows.Forms.Form, ByVal voVarDef As VarDefinition, ByVal voElem As Engine.Element) As Boolean
        Dim vnName As DictionaryEntry
        Dim voField As MultiTableFields.FieldInfo
        Dim vbShowFullName As Boolean
        Dim voSettings As FieldSelectDesignTimeSettings
        Dim piLoop As Integer

        voSettings = CType(voVarDef.DesignTimeSettings, FieldSelectDesignTimeSettings)
        vbShowFullName = voSettings.ShowFullNames
        mbSingleSelect = voSettings.SingleSelection

        Dim voVarInfo As FieldSelectInfo
        ' voVarInfo is what ends the edit: Save or Restore is called on it depending on the dialog
        ' result.
        voVarInfo = CType(voElem.PropertyNode(voVarDef.Name).ValueObject, FieldSelectInfo)
        moFields = voVarInfo.FieldInfo

        cmdAll.Enabled = (Not mbSingleSelect)
        lstFields.Items.Clear()
        Dim TableData As System.Data.DataTable
        For Each vnName In moFields.Tables()
            TableData = CType(vnName.Value, System.Data.DataTable)
            For piLoop = 0 To TableData.Columns.Count - 1
                voField = moFields.TableField(CStr(vnName.Key), piLoop)
                voField.ShowFullName = vbShowFullName
                lstFields.Items.Add(voField, moFields.SelectedFields().Contains(voField.UniqueId))
            Next
        Next
        Text = voVarDef.Description

        ' Cancel calls Restore because ItemCheck has already changed SelectedFields while the
        ' dialog was open.
        If ShowDialog(voParent) = DialogResult.OK Then
            pGetCheckedvalues()
            voVarInfo.Save()
            Return True
        Else
            voVarInfo.Restore()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Walks every item and adds checked fields or removes unchecked ones, so SelectedFields
    ''' matches the final check states whatever order the events arrived in.
    ''' </summary>
    Private Sub pGetCheckedvalues()
        Try
            Dim voField As MultiTableFields.FieldInfo
            Dim piField As Integer
            Dim poFieldData As MultiTableFields.FieldInfo


            'First, go through the listbox and get the fields that are now checked
            For piField = 0 To lstFields.Items.Count - 1
                poFieldData = CType(lstFields.Items(piField), MultiTableFields.FieldInfo)
                If lstFields.GetItemChecked(piField) Then
                    'Add it to the Selected collection
                    moFields.SelectedFields.Add(poFieldData)
                Else
                    moFields.SelectedFields.Remove(poFieldData)
                End If
            Next

        Catch eX As Exception
            modError.ShowError(eX, "")
        End Try

    End Sub
    Private Sub lstFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstFields.ItemCheck
        Try
            ' ItemCheck fires before the check state changes, so e.NewValue, not GetItemChecked,
            ' gives the state being set.
            If e.Index > -1 Then
                Dim voFieldData As MultiTableFields.FieldInfo = CType(lstFields.Items(e.Index), MultiTableFields.FieldInfo)
                If e.NewValue = CheckState.Checked Then
                    If mbSingleSelect Then
                        ' Each SetItemChecked here re-enters this handler with Unchecked, which
                        ' removes that field from SelectedFields. The loop stops once CheckedItems
                        ' is empty, and the item being checked is not in it yet.
                        While lstFields.CheckedItems.Count > 0
                            lstFields.SetItemChecked(lstFields.CheckedIndices(0), False)
                        End While
                    End If
                    moFields.SelectedFields.Add(voFieldData)
                Else
                    moFields.SelectedFields.Remove(voFieldData)
                End If
            End If
        Catch eX As Exception
            modError.ShowError(eX, "")
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            pSelectAll(True)

        Catch eX As Exception
            modError.ShowError(eX, "")
        End Try
    End Sub

    ''' <summary>
    ''' Each SetItemChecked raises ItemCheck, which adds or removes the field, so selecting or
    ''' clearing all updates SelectedFields one item at a time.
    ''' </summary>
    Public Sub pSelectAll(ByVal vbSelected As Boolean)
        Dim piLoop As Integer
        For piLoop = 0 To lstFields.Items.Count - 1
            lstFields.SetItemChecked(piLoop, vbSelected)
        Next

    End Sub

    Private Sub cmdDeselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeselect.Click
        Try
            pSelectAll(False)
        Catch eX As Exception
            modError.ShowError(eX, "")
        End Try
    End Sub

    Private Sub frmEditFieldSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Points the help provider at the help file named in modDalnoRex.
        HelpProvider1.HelpNamespace = modDalnoRex.DalnoRexHelpFile
    End Sub
End Class
