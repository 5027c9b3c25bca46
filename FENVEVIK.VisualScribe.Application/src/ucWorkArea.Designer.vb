Partial Class ucWorkArea
    Inherits System.Windows.Forms.Panel

    'Because the Panel class implements IComponent interface, Dispose method is used to clean up all
    'resources(including elements) associated with Control objects that are currently
    'hosted in the Panel.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        pCleanUp()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents cmnRightClickLine As System.Windows.Forms.ContextMenu
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmnRightClickLine = New System.Windows.Forms.ContextMenu()
        Me.mnuLineRemove = New System.Windows.Forms.MenuItem()
        '
        'cmnRightClickLine
        '
        Me.cmnRightClickLine.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLineRemove})
        '
        'mnuLineRemove
        '
        Me.mnuLineRemove.Index = 0
        Me.mnuLineRemove.Text = "Remove Connector Line"

    End Sub
    Friend WithEvents mnuLineRemove As System.Windows.Forms.MenuItem
End Class
