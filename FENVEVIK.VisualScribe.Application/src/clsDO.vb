' Shows a generated script result as an MDI child viewer form and offers a dialog to configure it.
' ExecuteResult reads the item's AUTOSAVE and SAVEONWARNING flags, hands them to the form with the
' trial-mode flag and the main form's product identity, then shows the form. The form's status
' messages are forwarded to the base class. The NoSave subclass differs only in reporting trial
' mode.
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.Security.Permissions
Imports FENVEVIK.VisualScribe.Overlay

Friend Class clsDefaultOutputViewer
    Inherits ProcessResult

    Private WithEvents mfrmRes As frmDefaultOutputViewer
    Public Overrides ReadOnly Property CanHandleErrors() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property CanHandleWarnings() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "Standard Script Viewer"
        End Get
    End Property

    Public Overrides Function Configure(ByVal vfrmMDIParent As System.Windows.Forms.Form, ByVal voItemConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, ByVal voGeneralConfig As FENVEVIK.VisualScribe.Engine.CustomProperty) As Boolean
        Dim mfrmDOConfig As New frmDefaultOutputConfigure
        ' The result of the configuration dialog is returned unchanged as the Configure result.
        Return mfrmDOConfig.ShowConfig(vfrmMDIParent, voItemConfig)
    End Function

    Public Overrides Sub ExecuteResult(ByVal voGenRes As FENVEVIK.VisualScribe.Engine.GenerateResult, ByVal voDoc As FENVEVIK.VisualScribe.Engine.Document, ByVal voItemConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, ByVal voGeneralConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, ByVal vfrmMain As System.Windows.Forms.Form)
        Dim vdoSave, vbSaveOnWarning As Boolean
        ' vfrmMain must be a frmMain, otherwise the cast throws before any form is created.
        Dim voProductIdentity As FENVEVIK.VisualScribe.Overlay.IProductIdentity = CType(vfrmMain, frmMain).ProductIdentity

        ' Val turns the stored text into a number, so "1" gives True and "0" or non-numeric text
        ' gives False.
        vdoSave = (Val(voItemConfig.SubItem("AUTOSAVE").Value("Value")) <> 0)
        vbSaveOnWarning = (Val(voItemConfig.SubItem("SAVEONWARNING").Value("Value")) <> 0)

        mfrmRes = New frmDefaultOutputViewer
        Try
            mfrmRes.SetupResults(voGenRes, voDoc, TrialMode(), vdoSave, vbSaveOnWarning, voGeneralConfig, voProductIdentity)
            mfrmRes.MdiParent = vfrmMain
            mfrmRes.Show()
        Catch ex As Exception
            ' On failure the half-built form is closed and the exception goes to
            ' modError.LogAndThrow.
            mfrmRes.Close()
            modError.LogAndThrow(ex)
        Finally
            ' Clearing the WithEvents field unhooks mfrmRes_StatusMessage, so only messages raised
            ' during SetupResults and Show are forwarded.
            mfrmRes = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Passed to SetupResults as its trial-mode argument; False for the standard viewer.
    ''' </summary>
    Protected Overridable Function TrialMode() As Boolean
        Return False
    End Function

    Private Sub mfrmRes_StatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs) Handles mfrmRes.StatusMessage
        MyBase.OnStatusMessage(e)
    End Sub
End Class

Friend Class clsDefaultOutputViewerNoSave
    Inherits clsDefaultOutputViewer

    ''' <summary>
    ''' Turns on trial mode and keeps all other behaviour.
    ''' </summary>
    Protected Overrides Function TrialMode() As Boolean
        Return True
    End Function
End Class
