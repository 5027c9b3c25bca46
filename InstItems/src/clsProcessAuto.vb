''' <summary>
''' Runs every step in a fixed order and owns the status window.
''' </summary>
Class clsProcessAuto

    ' Class variables
    Private WithEvents moProcess As clsProcess
    Private mfrmStatus As frmMain

#Region "Construction/Destruction"

    ' Input : voProcess - the process to run
    ' Effect : create a new clsProcessAuto class
    Public Sub New(ByVal voProcess As clsProcess)
        moProcess = voProcess
    End Sub
#End Region

#Region "public interface"

    '   Effect : run the process as Auto
    Public Sub Process()

        ' Order: licence file, libraries, extensions, then licence keys.
        moProcess.InstallLicenseFile()

        moProcess.InstallLibraries()
        moProcess.InstallExtensions()

        Dim loKeys As Microsoft.VisualBasic.Collection
        loKeys = moProcess.GetLicenceKeys
        moProcess.InstallLicenceKeys(loKeys)

        ' Close the status form
        If mfrmStatus IsNot Nothing Then
            ' The window exists only if some step reported status.
            mfrmStatus.Close()
            mfrmStatus = Nothing
        End If

    End Sub
#End Region

#Region "Event Handlers"

    '   Effect : Handles the status event, creating the status window if required
    Private Sub Process_Status(ByVal sender As Object, ByVal e As ProcessStatusArgs) Handles moProcess.Status

        ' If the status form is not shown, show it
        If mfrmStatus Is Nothing Then
            ' The window is created on the first status message, so nothing shows until there is
            ' something to report.
            mfrmStatus = New frmMain
            mfrmStatus.Show()
        End If

        ' Show the status message
        mfrmStatus.ShowStatus(e.StatusMessage)

    End Sub
#End Region

End Class
