Imports System.IO
Imports FENVEVIK.VisualScribe.Extensions.FENVEVIKExtensionLicenceKey

<AttributeUsage(AttributeTargets.Assembly, Inherited:=True, AllowMultiple:=False)> _
Public Class ExtensionKeyProcessor
    Inherits FENVEVIKExtensionKeyProcessor

    ''' <summary>
    ''' Licence file name, resolved against this assembly's folder by FullPathLicenceFile.
    ''' </summary>
    Private msFile As String
    ''' <summary>
    ''' Processor built from the licence file, cached by pLoadKey so the file is read only once per
    ''' instance.
    ''' </summary>
    Private moProcessor As PrivateExtensionKeyProcessor

    Public Sub New(ByVal vnProductId As Byte, ByVal vsLicenceFile As String)
        MyBase.New(vnProductId)
        msFile = vsLicenceFile
    End Sub

    ''' <summary>
    ''' Builds a key processor from vsNewKey for this product and the engine's major and minor
    ''' version. Any exception from that constructor propagates; otherwise "Valid" is returned.
    ''' </summary>
    Public Overrides Function CheckLicenceStatus(ByVal vsNewKey As String) As String
        Dim loVer As Version = GetType(FENVEVIK.VisualScribe.Engine.Document).Assembly.GetName.Version
        Dim loKeyProc As New PrivateExtensionKeyProcessor(vsNewKey, ProductId, CByte(loVer.Major), CByte(loVer.Minor))
        Return "Valid"
    End Function

    Private Function FullPathLicenceFile() As String
        Return Path.GetDirectoryName(GetType(ExtensionKeyProcessor).Assembly.Location) & "\" & msFile
    End Function

    ''' <summary>
    ''' With a licence file present, the key is loaded and a failure propagates from pLoadKey.
    ''' Without one, only an engine trial licence is accepted; anything else, including a failure to
    ''' read the engine licence, raises "Invalid Licence".
    ''' </summary>
    Public Overrides Function CurrentLicenceStatus() As String
        If File.Exists(FullPathLicenceFile()) Then
            pLoadKey()
            Return "Valid Licence"
        Else
            Dim loLicence As FENVEVIK.VisualScribe.Engine.LicenceInfo
            Try
                loLicence = FENVEVIK.VisualScribe.Engine.Document.GetLicense
            Catch ex As Exception
                Throw New ApplicationException("Invalid Licence")
            End Try
            If loLicence.IsTrial Then
                Return "Evaluation Licence"
            Else
                Throw New ApplicationException("Invalid Licence")
            End If
        End If
    End Function

    Private Sub pLoadKey()
        If moProcessor Is Nothing Then
            Dim loFileStream As FileStream
            Try
                ' A file that cannot be opened is reported as BadLicenceException, whatever the
                ' cause.
                loFileStream = New FileStream(FullPathLicenceFile(), FileMode.Open, FileAccess.Read, FileShare.Read)
            Catch ex As Exception
                Throw New FENVEVIK.VisualScribe.Engine.BadLicenceException("Licence File not found")
            End Try
            Dim loVer As Version = GetType(FENVEVIK.VisualScribe.Engine.Document).Assembly.GetName.Version
            Try
                moProcessor = New PrivateExtensionKeyProcessor(loFileStream, ProductId, CByte(loVer.Major), CByte(loVer.Minor))
            Catch ex As Exception
                moProcessor = Nothing
                Throw ex
            End Try
            loVer = Nothing
        End If
    End Sub

    Public Overrides Sub SetNewLicence(ByVal vsNewKey As String)
        Dim loVer As Version = GetType(FENVEVIK.VisualScribe.Engine.Document).Assembly.GetName.Version
        ' The key is parsed before the file is opened because FileMode.Create truncates an
        ' existing file, so a rejected key leaves the old licence file intact.
        Dim loNewKey As New PrivateExtensionKeyProcessor(vsNewKey, ProductId, CByte(loVer.Major), CByte(loVer.Minor))
        Dim loFile As New FileStream(FullPathLicenceFile(), FileMode.Create, FileAccess.Write)
        loNewKey.WriteToDisk(loFile)
        loFile.Close()
        loVer = Nothing
    End Sub

End Class
