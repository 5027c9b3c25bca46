' Button-and-text editor that opens the WHERE clause editing dialog for the current property, then
' commits or reverts the value object according to the dialog's result.
Imports FENVEVIK.VisualScribe.Utility

Public Class ucWhereClauseEdit
    Inherits ucButtonAndText

    Public Overrides Sub TEOnButtonClick()
        Dim oWCI As WhereClauseInfo
        Dim oFS As FieldSelect = New FieldSelect
        Dim oMFT As MultiTableFields
        Dim ofEW As frmEditWhereClause
        Dim oDes As IDesignProperty
        Dim oWCD As WhereClauseDesignTimeSettings
        Dim blAllowOr As Boolean

        Try
            ' The value object comes from the element's property node that matches this control's
            ' variable. The dialog's options come from that variable's design-time settings.
            oWCI = moElem.PropertyNode(moVar.Name).ValueObject()
            oMFT = oWCI.SelFields

            oWCD = moVar.DesignTimeSettings()

            blAllowOr = oWCD.AllowOr

            ofEW = New frmEditWhereClause

            ' A True result saves the edited info and notifies the base class; otherwise Restore
            ' is called on it and no change is reported.
            If ofEW.EditWhere(ParentForm, oWCI, blAllowOr, moVar.Description, oWCD.AllowFreeFormFields) Then
                oWCI.Save()
                MyBase.OnDataChanged()

            Else
                oWCI.Restore()

            End If

        Catch e As Exception
            ' Any failure while reading the node or settings, or while running the dialog, is
            ' shown through ShowError and not rethrown.
            ShowError(e, "")

        End Try

    End Sub

    Public Overrides Function TEButtonToolText() As String
        Return "Edit the WHERE clause"

    End Function

End Class
