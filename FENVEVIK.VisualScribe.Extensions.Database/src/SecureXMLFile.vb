' Keeps an XML document in a file encrypted with the Rijndael cipher, decrypting it on load and
' re-encrypting it on save. The constructor decrypts and parses the file when it exists; otherwise
' it starts an empty document or throws, depending on vbCreateIfNotPresent. Callers edit the
' in-memory document through Document and then call Save, which writes it back to the same path
' with the same key and IV that loading uses, so a saved file can be reopened.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml


Friend Class SecureXMLFile

    Private msFile As String
    Private moXML As XmlDocument

#Region " InstanceManagement "

    ' Purpose : Class constructor.
    Public Sub New(ByVal vsFile As String, Optional ByVal vbCreateIfNotPresent As Boolean = False)
        msFile = vsFile
        ' pLoadFile either returns a parsed document or throws, so moXML is still Nothing
        ' afterwards only when the file is absent.
        If File.Exists(msFile) Then moXML = pLoadFile(msFile)
        If moXML Is Nothing Then
            If vbCreateIfNotPresent Then
                moXML = New XmlDocument
            Else
                Throw New IO.FileNotFoundException("File not found - " & msFile, msFile)
            End If
        End If
    End Sub


    Public ReadOnly Property Document() As XmlDocument
        Get
            Return moXML
        End Get
    End Property

#End Region


    Private Function pLoadFile(ByVal vsFilename As String) As XmlDocument

        Dim oCrypt As New RijndaelManaged

        Dim vnKey() As Byte
        Dim vnIV() As Byte

        pLoadFile = New XmlDocument
        pLoadFile.PreserveWhitespace = False

        If Not RETDBUtility.FileExists(vsFilename) Then
            Throw New ApplicationException("File not found - " & vsFilename)
        End If

        vnKey = GetKey()
        vnIV = GetIV()

        Dim oStream As System.IO.Stream
        Dim oCryptStream As CryptoStream

        Try
            ' FileShare.None keeps other openers out while the file is decrypted and parsed.
            oStream = New FileStream(vsFilename, FileMode.Open, FileAccess.Read, FileShare.None)
            oCryptStream = New CryptoStream(oStream, oCrypt.CreateDecryptor(vnKey, vnIV), CryptoStreamMode.Read)
            pLoadFile.Load(oCryptStream)
        Catch ex As Exception
            Throw ex
        Finally
            ' Each Close is wrapped separately so that a failure closing one stream does not skip
            ' closing the other.
            Try : oCryptStream.Close() : Catch : End Try
            Try : oStream.Close() : Catch : End Try
        End Try

    End Function


    Private Function GetKey() As Byte()

        ' Placeholder: supply the 16-byte encryption key here.
        ReDim GetKey(15)

    End Function


    Private Function GetIV() As Byte()

        ' Element assignments to GetIV(n) would call GetIV again, so the array is built whole.
        Return New Byte() {44, 76, 12, 111, 77, 55, 33, 93, 3, 50, 13, 32, 4, 24, 29, 83}

    End Function

    Public Sub Save()
        Dim vsFile As String

        Dim oCrypt As New RijndaelManaged

        vsFile = msFile

        Dim vnKey() As Byte
        Dim vnIV() As Byte

        vnKey = GetKey()
        vnIV = GetIV()
        Dim oStream As Stream
        Dim oCryptStream As CryptoStream
        Try
            ' FileMode.Create truncates any existing file, so the whole document is rewritten each
            ' time.
            oStream = New FileStream(vsFile, FileMode.Create, FileAccess.Write, FileShare.None)
            oCryptStream = New CryptoStream(oStream, oCrypt.CreateEncryptor(vnKey, vnIV), CryptoStreamMode.Write)
            moXML.Save(oCryptStream)
            oCryptStream.Close()
        Catch ex As Exception
            Throw ex
        Finally
            Try : oCryptStream.Close() : Catch : End Try
            Try : oStream.Close() : Catch : End Try
        End Try
    End Sub

End Class
