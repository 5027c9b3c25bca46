Imports FENVEVIK.VisualScribe.Extensions.FENVEVIKExtensionLicenceKey

<AttributeUsage(System.AttributeTargets.Assembly, Inherited:=True)> _
Public Class ExtensionKeyProcessor
	Inherits FENVEVIKExtensionKeyProcessor
	''' <summary>
	''' Processor built from the licence file by pLoadKey and cached, so the file is parsed at most
	''' once per successful load.
	''' </summary>
	Private moProcessor As PrivateExtensionKeyProcessor
	''' <summary>
	''' Licence file name, resolved against the folder holding this assembly by FullPathLicenceFile.
	''' </summary>
	Private msFile As String

	Public Sub New(ByVal vnProductId As Byte, ByVal vsLicenceFile As String)
		MyBase.New(vnProductId)
		msFile = vsLicenceFile
	End Sub

	Public Overrides Function CheckLicenceStatus(ByVal vsNewKey As String) As String
		Dim oV As Version = GetType(Engine.Document).Assembly.GetName.Version
		' Any exception raised while building the processor from the key, product id and the
		' engine assembly's major and minor version reaches the caller, so "Valid" is returned
		' only when construction succeeds; CByte raises OverflowException if a version part
		' exceeds 255.
		Dim oLicence As New PrivateExtensionKeyProcessor(vsNewKey, ProductId, CByte(oV.Major), CByte(oV.Minor))
		Return "Valid"
	End Function

	Private Function FullPathLicenceFile() As String
		' Joins the assembly's folder and msFile with a backslash, so a file name of "a.lic"
		' resolves to that folder plus "\a.lic".
		Return System.IO.Path.GetDirectoryName(GetType(ExtensionKeyProcessor).Assembly.Location) & "\" & msFile
	End Function

	Public Overrides Function CurrentLicenceStatus() As String
		' A licence file that exists must load, or pLoadKey throws; with no file, the engine's own
		' licence decides, and only a trial licence is accepted.
		If System.IO.File.Exists(FullPathLicenceFile) Then
			pLoadKey()
			Return "Valid Licence"
		Else
			Dim vl As Engine.LicenceInfo
			Try
				vl = Engine.Document.GetLicense
			Catch ex As Exception
				Throw New ApplicationException("Invalid Licence")
			End Try
			If vl.IsTrial Then
				Return "Evaluation Licence"
			Else
				Throw New ApplicationException("Invalid Licence")
			End If
		End If
	End Function

	Private Sub pLoadKey()
		' Later calls reuse the cached processor and do not reread the file.
		If moProcessor Is Nothing Then
			Dim fs As System.IO.FileStream
			Try
				' Opened read-only with shared read access, so other readers can have the file
				' open at the same time.
				fs = New System.IO.FileStream(FullPathLicenceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
			Catch ex As Exception
				Throw New Engine.BadLicenceException("Licence File not found")
			End Try

			Dim oV As Version = GetType(Engine.Document).Assembly.GetName.Version
			Try
				moProcessor = New PrivateExtensionKeyProcessor(fs, ProductId, CByte(oV.Major), CByte(oV.Minor))
			Catch ex As Exception
				' Leaves the cache empty after a failed parse, so the next call reads the file
				' again.
				moProcessor = Nothing
				Throw ex
			End Try
			oV = Nothing
		End If
	End Sub

	Public Overrides Sub SetNewLicence(ByVal vsNewKey As String)
		Dim oV As Version = GetType(Engine.Document).Assembly.GetName.Version
		Dim oLicence As New PrivateExtensionKeyProcessor(vsNewKey, ProductId, CByte(oV.Major), CByte(oV.Minor))
		Dim fs As System.IO.FileStream
		' FileMode.Create replaces any existing licence file; the key is parsed on the line above
		' first, so a key that throws there leaves the old file in place.
		fs = New System.IO.FileStream(FullPathLicenceFile, IO.FileMode.Create, IO.FileAccess.Write)
		oLicence.WriteToDisk(fs)
		fs.Close()
		oV = Nothing
	End Sub
End Class
