' Provides a button-and-text property editor that opens a multi-select dialog over the property.
' When the user accepts, it rebuilds the saved table selection from the checked items. It then
' saves and raises DataChanged.
Option Strict On
Option Explicit On
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports FENVEVIK.VisualScribe.Engine
Public Class ucDBTablesSelectorEdit
    Inherits ucButtonAndText
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub TEOnButtonClick()
        'Handled via a button click by the ucButtonAndText Control

        '----------------------------------------------------------------------
        'Changed type of object from table selector.
        'Tracking Number: 2000818
        '----------------------------------------------------------------------
        Dim oDialog As New ElmeLia.frmDynamicListMulti
        oDialog.Caption = "Select the required tables using the check boxes"
        ' When Edit returns False, nothing is read, changed or saved.
        If oDialog.Edit(Me.FindForm, moVar, moElem) Then
            ' The same property node is read twice, once as the selector info and once under
            ' "SelectableListMulti" as the dialog's list result.
            Dim oTableSelector As DBTablesSelectorInfo = DirectCast(moElem.PropertyNode(Me.moVar.Name).ValueObject(""), DBTablesSelectorInfo)
            Dim oList As DynamicListMultiInfo = DirectCast(moElem.PropertyNode(moVar.Name).ValueObject("SelectableListMulti"), DynamicListMultiInfo)

            ' Clearing first makes the selection hold only the items checked now, so unchecked
            ' tables drop out.
            oTableSelector.TableSelection.Tables.Clear()
            For Each oItem As ListItem In oList.SelectedItems
                ' The table is looked up by name in the source set; a DataTableCollection returns
                ' Nothing for a name it does not contain.
                Dim oTable As System.Data.DataTable = oTableSelector.SourceTables.Tables.Tables(oItem.ItemValue)
                ' Items whose table is no longer in the source set are skipped without error.
                If Not oTable Is Nothing Then
                    oTableSelector.TableSelection.Tables.Add(oTable)
                End If
            Next
            oTableSelector.Save()
            Me.OnDataChanged()

        End If
    End Sub

    Public Overrides Function TEButtonToolText() As String
        Return "Edits the List of Selected Tables"
    End Function

End Class
