''' <summary>
''' Dialog that sets the database name and the owner name of tables, each only when checked.
''' </summary>
Friend Class frmEditOwnerAndDBName
    Inherits Form

    Private ucDBName As New ucOptionalText
    Private ucOwnerName As New ucOptionalText

    Public Sub New()
        Dim loOK As New Button, loCancel As New Button
        ucDBName.Caption = "Set the Database Name"
        ucOwnerName.Caption = "Set the Owner Name"
        ucDBName.SetBounds(8, 8, 430, 20)
        ucOwnerName.SetBounds(8, 32, 430, 20)
        loOK.Text = "OK"
        loOK.DialogResult = DialogResult.OK
        loOK.SetBounds(282, 62, 75, 23)
        loCancel.Text = "Cancel"
        loCancel.DialogResult = DialogResult.Cancel
        loCancel.SetBounds(363, 62, 75, 23)
        Controls.AddRange(New Control() {ucDBName, ucOwnerName, loOK, loCancel})
        AcceptButton = loOK
        CancelButton = loCancel
        ClientSize = New Size(446, 93)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.Manual
        Text = "Database and Owner Names"
    End Sub

    Public Property DBNameText() As String
        Get
            Return ucDBName.TextValue
        End Get
        Set(ByVal value As String)
            ucDBName.TextValue = value
        End Set
    End Property

    Public Property OwnerText() As String
        Get
            Return ucOwnerName.TextValue
        End Get
        Set(ByVal value As String)
            ucOwnerName.TextValue = value
        End Set
    End Property

    Public ReadOnly Property DBNameChecked() As Boolean
        Get
            Return ucDBName.OptionChecked
        End Get
    End Property

    Public ReadOnly Property OwnerChecked() As Boolean
        Get
            Return ucOwnerName.OptionChecked
        End Get
    End Property

End Class
