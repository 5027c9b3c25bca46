' Lets the owner show or hide the edit-link panel through ShowEditButton, and passes a link click
' on as evEditClick, with this control as sender and empty event arguments.
Imports System.Windows.Forms

Friend Class ucEditLinked

    Public Event evEditClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Property ShowEditButton() As Boolean
        Get
            Return pnlEditLinkedVarDef.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlEditLinkedVarDef.Visible = Value
        End Set
    End Property

    Private Sub lnkEditVarDef_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEditVarDef.LinkClicked
        RaiseEvent evEditClick(Me, System.EventArgs.Empty)
    End Sub
End Class
