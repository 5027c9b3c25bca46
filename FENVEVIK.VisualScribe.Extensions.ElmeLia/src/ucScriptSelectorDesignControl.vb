Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Provides UI for a ParserDefinitionSelektionsliste
''' </summary>
''' <remarks></remarks>
Public Class ucScriptSelectorDesignControl
    Implements IDesignProperty

    Event DataChanged(ByVal sender As Object, ByVal args As System.EventArgs) _
    Implements IDesignProperty.DataChanged


    Protected moVar As VarDefinition
    Protected moInfo As ScriptSelectorDesignTimeSettings
    ''' <summary>
    ''' DesignTimeSettings must be a ScriptSelectorDesignTimeSettings. The list whose Key equals
    ''' ListSource.ReferenceKey is preselected.
    ''' </summary>
    Public Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init

        moVar = voVarDef
        moInfo = CType(moVar.DesignTimeSettings, ScriptSelectorDesignTimeSettings)

        ' build a list of Parser_SelWertListe and put it in the combo box
        ' check for the current source for this array.....

        pPopulateList(moInfo.ListSource.ReferenceKey)

    End Sub

    Private Sub pPopulateList(ByVal vsSelectedGUID As String)
        'clear the current list
        cmbItems.Items.Clear()

        ' build a list of Parser_SelWertListe and put it in the combo box

        Dim colDefs As Collection
        colDefs = Utility.Utility.VarDefsInTemplateScope( _
            moVar.VarDefinitions.Template, Nothing, True)

        Dim oElement As VarDefinition
        Dim nSel As Integer

        For Each oElement In colDefs
            ' Only Property definitions with a non-empty DataType and
            ' StaticListDesignTimeSettings are offered. If none matches the stored key, nothing is
            ' selected and Edit stays disabled.
            If oElement.DefType = enumVarDefType.vdtProperty Then    ' and only types that allow DynamicLists
                If oElement.DataType <> "" Then
                    If TypeOf oElement.DesignTimeSettings Is StaticListDesignTimeSettings Then
                        nSel = cmbItems.Items.Add( _
                            New GenericListItem(oElement.Name, oElement))
                        ' Setting SelectedIndex here fires SelectedIndexChanged while populating.
                        ' The key equals the stored one, so nothing is saved.
                        If oElement.Key = vsSelectedGUID Then cmbItems.SelectedIndex = nSel
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Provides the Design time property with 
    ''' facility to indicate if it has changed externally
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnDataChanged()
        ' tells interested parties that the data within this UserCtrol has changed
        RaiseEvent DataChanged(Me, New System.EventArgs)
    End Sub
    Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
        Dim oItem As GenericListItem
        Try
            cmdEdit.Enabled = Not cmbItems.SelectedItem Is Nothing
            If Not cmbItems.SelectedItem Is Nothing Then
                oItem = CType(cmbItems.SelectedItem, GenericListItem)
                Dim voValue As String = CType(oItem.Value, VarDefinition).Key
                ' This check stops a preselection during pPopulateList from saving the settings
                ' and raising DataChanged. Only a different key is stored and reported.
                If voValue <> moInfo.ListSource.ReferenceKey Then
                    moInfo.ListSource.ReferenceKey = voValue
                    moInfo.Save()
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try

            Dim oList As StaticListDesignTimeSettings = moInfo.SelectableList
            Dim ofrm As New frmEditScriptSelectorScripts
            If ofrm.bEdit(ParentForm, moInfo, moVar) Then
                OnDataChanged()
            End If

        Catch ex As ItemMissingException
            ' A missing selection list gets guidance instead of the generic error display.
            MsgBox(ex.Message & vbCrLf & vbCrLf & _
            "Ensure that the List that provides the selection exists as a Project Property " & _
            "by first creating an Element in your project that requires this Project Property.")
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucScriptSelectorDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub
End Class
