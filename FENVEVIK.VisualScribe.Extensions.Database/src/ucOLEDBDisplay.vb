' Read-only view of a node holding database connection info, built only when FOSP is False.
' DisplayData shows the connection name, the provider or driver, and the import server. It also
' shows a property grid of database details from the import handler, or only a not-connected
' message.
#If FOSP = False Then
Imports System.Data.OleDb
Public Class ucOLEDBDisplay
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IDataDisplay

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub 'New

<System.ComponentModel.Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<System.ComponentModel.Description("The Node that contains the data to be displayed.")> ByVal voNode As VisualScribe.Engine.Node) Implements Utility.IDataDisplay.DisplayData
        Dim oDBConn As DBConnectionInfo

        Try
            ' Any failure here, including a failed cast, blanks lblMain and hides the details panel.
            ' The other labels keep their previous state.
            oDBConn = CType(voNode.ValueObject(), DBConnectionInfo)
            ' When disconnected, the detail labels keep their old text, but the panel holding them
            ' is hidden.
            If Not oDBConn.IsConnected Then
                Me.lblMain.Text = "(Not connected)"
                pnlConnected.Visible = False
                Exit Sub
            End If
            Me.lblMain.Text = "Connected to '" + oDBConn.DBDisplayName + "'"
            lblProvider.Text = oDBConn.ProviderOrDriverName()
            lblFilter.Text = oDBConn.ImportHandler.ImportServerName()
            ' Only an ODBC connection gets the ODBC header. Every other connection type is
            ' labelled as OLE DB.
            If TypeOf oDBConn.DatabaseConnection Is Odbc.OdbcConnection Then
                lblProviderHeader.Text = "ODBC Driver"
            Else
                lblProviderHeader.Text = "OLE DB Provider"
            End If
            pgDetails.SelectedObject = oDBConn.ImportHandler.DatabaseInfo(oDBConn.DatabaseConnection)
            pnlConnected.Visible = True
        Catch
            Me.lblMain.Text = ""
            pnlConnected.Visible = False
        End Try
    End Sub

End Class
#End If
