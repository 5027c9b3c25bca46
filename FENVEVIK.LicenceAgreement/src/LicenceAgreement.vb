' Wraps the licence form by creating a frmLA and returning what its GetAccept reports once the
' dialog closes.
Imports System.ComponentModel

Public Class LicenceAgreement

    <Description("Displays the licence agreement and returns true if the user accepts")> _
    Public Function ShowAgreement() As Boolean

        Dim dlg As frmLA
        dlg = New frmLA
        ShowAgreement = dlg.GetAccept()
    End Function
End Class
