Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine.Constants

Partial Public Class ucTableListCheckBoxes
    Implements FENVEVIK.VisualScribe.Utility.IDesignProperty

    Protected moVar As VarDefinition
    Private moDesign As DesignTimeSettingsWithTableSelect
    Private msConfigKey As String = "ITEMS"
    Private mbPopulating As Boolean = False

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.DataChanged

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' CType throws unless DesignTimeSettings is a DesignTimeSettingsWithTableSelect.
    ''' </summary>
    Public Overridable Sub Init(ByVal voVarDef As VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init

        moVar = voVarDef
        moDesign = CType(moVar.DesignTimeSettings, DesignTimeSettingsWithTableSelect)

        pPopulateList()

        lblCaption.Text = DisplayCaption()

    End Sub

    Protected Overridable Function DisplayCaption() As String
        Return lblCaption.Text
    End Function
    Protected Overridable Function DataTypeToShow() As String
        Return moVar.DataType
    End Function

    ''' <summary>
    ''' Fills the list with fields of the matching type and checks those already referenced.
    ''' References to fields not in that list are removed and saved.
    ''' </summary>
    Private Sub pPopulateList()
        Dim loUtil As New Utility.Utility, lnI As Integer, loItem As VarDefinition
        Dim lnIndex As Integer
        Dim llExist As Boolean

        Dim loMatchingFields As Collection, loFieldsInRef As Collection
        Dim loRefKeys As Collection

        loFieldsInRef = New Collection
        loRefKeys = New Collection

        'get all of the ones that match
        'get all of the ones in the selected table
        Dim loRef As VarDefinitionReference
        ' TableRefKey takes the 1-based position as a string.
        For lnI = 1 To moDesign.TableRefCount
            loRef = moDesign.References.Item(moDesign.TableRefKey(CStr(lnI)))
            Try
                ' A duplicate ReferenceKey throws here before loRefKeys is touched, so both
                ' collections keep the same keys.
                loFieldsInRef.Add(loRef, loRef.ReferenceKey) 'raise an error if it already exists
                loRefKeys.Add(moDesign.TableRefKey(CStr(lnI)), loRef.ReferenceKey)
            Catch ex As Exception
                'ok, we just skip...this happens if there is a situation where two references are defined for the same table I think
            End Try
        Next
        lstItems.Items.Clear()

        loMatchingFields = loUtil.MatchingTypesCollection(moVar.VarDefinitions.Template, DataTypeToShow, MatchTypeMethod.AbleToCast)
        For Each loItem In loMatchingFields
            If loItem IsNot moVar Then  'don't show yourself
                'if exist in the collection then yes it is checked
                'in the list box
                llExist = False
                Try
                    ' Reading a Collection by a missing key throws, which counts as not
                    ' referenced.
                    llExist = loFieldsInRef(loItem.Key) IsNot Nothing
                Catch ex As Exception
                    llExist = False
                End Try
                mbPopulating = True
                lnIndex = lstItems.Items.Add(New GenericListItem(loItem.Name, loItem), llExist)
                mbPopulating = False
                If llExist Then
                    'Remove from collections where we store what is supposed to be there
                    loFieldsInRef.Remove(loItem.Key)
                    loRefKeys.Remove(loItem.Key)
                End If
            End If
        Next

        'All the rest is due to non-existng fields...remove them
        Dim lsRefKey As String

        ' Always takes the first remaining entry and saves after each removal.
        Do While loFieldsInRef.Count > 0
            lsRefKey = loRefKeys.Item(1)
            moDesign.TableRefRemove(moDesign.References.Item(lsRefKey).ReferenceKey)
            loFieldsInRef.Remove(1)
            loRefKeys.Remove(1)
            moDesign.Save()
        Loop
    End Sub

    Private Sub lstItems_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstItems.ItemCheck
        Dim loItem As GenericListItem
        Dim loVarDef As VarDefinition
        Try
            If e.Index > -1 AndAlso Not mbPopulating Then
                loItem = CType(lstItems.Items(e.Index), GenericListItem)
                loVarDef = CType(loItem.Value, VarDefinition)
                ' ItemCheck fires before the checked state changes, so NewValue is the state to
                ' store.
                If e.NewValue = CheckState.Checked Then
                    moDesign.TableRefAdd(loVarDef.Key)
                Else
                    moDesign.TableRefRemove(loVarDef.Key)
                End If
                moDesign.Save()
                OnDataChanged()
            End If
        Catch ex As System.Exception
            ShowError(ex, "")
        End Try
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New EventArgs)
    End Sub

End Class
