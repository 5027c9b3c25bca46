''' <summary>
''' Lets the user pick one table and request its import. Init fills the combo box and preselects the
''' table passed in. SelectedTable follows the combo selection, and the import button raises
''' ImportClick so the host can read SelectedTable.
''' </summary>
Public Class ucImportSingleTable
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub  'New

    Public Event ImportClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Stays Nothing until Init finds the current table or the user picks one.
    ''' </summary>
    Private moCurTable As DBTable.DataTableName = Nothing

    Public ReadOnly Property SelectedTable() As DBTable.DataTableName
        Get
            Return moCurTable
        End Get
    End Property

    Public Property Caption() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal Value As String)
            lblCaption.Text = Value
        End Set
    End Property

    Public Sub Init(ByVal varyTables() As DBTable.DataTableName, ByVal voCurTable As DBTable.DataTableName)
        Dim nIndex As Integer
        Dim oTable As DBTable.DataTableName

        cmbTables.Items.Clear()
        For Each oTable In varyTables
            nIndex = cmbTables.Items.Add(oTable)
            ' Matches by reference with Is, so an equal but distinct object is not preselected.
            ' Setting SelectedIndex also runs the selection handler below.
            If oTable Is voCurTable Then
                cmbTables.SelectedIndex = nIndex
                moCurTable = voCurTable
            End If
        Next
    End Sub

    Private Sub cmdSchemaImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSchemaImport.Click
        RaiseEvent ImportClick(Me, EventArgs.Empty)
    End Sub

    Private Sub cmbTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTables.SelectedIndexChanged
        Try
            moCurTable = cmbTables.SelectedItem
            ' With no selection the import button is disabled, leaving SelectedTable as Nothing.
            If cmbTables.SelectedItem Is Nothing Then
                cmdSchemaImport.Enabled = False
            Else
                cmdSchemaImport.Enabled = True
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class  'ucImportSingleTable
