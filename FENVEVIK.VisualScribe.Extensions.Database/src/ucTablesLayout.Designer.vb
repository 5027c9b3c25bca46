Partial Class ucTablesLayout
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        '
        'ucTablesLayout
        '
        Me.AllowDrop = True
        Me.AutoScroll = True
        Me.Name = "ucTablesLayout"
        Me.Size = New System.Drawing.Size(592, 368)

    End Sub

#End Region

End Class
