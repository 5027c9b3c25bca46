Imports FENVEVIK.VisualScribe.Extensions.Database.EKP
Imports System.IO

#Region "Licencing Framework"


#Region "Licence Key Processor"
''' <summary>
''' Encrypts and decrypts a nine-byte licence record: an Int64 licence id followed by one checksum
''' byte. It uses Rijndael with a key and IV built from the major version, minor version and product
''' id. A record written with one set of these three values only reads back with the same three
''' values.
''' </summary>
Friend Class PrivateExtensionKeyProcessor

    Private mnMajor As Byte
    Private mnMinor As Byte
    Private mnProductId As Byte
    Private moInfo As PrivateExtensionKey

    ''' <summary>
    ''' The three fields must be set before GetInfo runs, because GetKey and GetIV read them. The
    ''' string is wrapped in a StringCodedBinary stream, so it must be in the format that ToString
    ''' produces.
    ''' </summary>
    Public Sub New(ByVal vsCodedString As String, ByVal vnProductId As Byte, _
                        ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId
        Dim loCoded As New StringCodedBinary(New StringReader(vsCodedString))
        GetInfo(loCoded)
    End Sub

    ''' <summary>
    ''' Decrypts starting at the file's current position. Closing the reader inside GetInfo also
    ''' closes this FileStream.
    ''' </summary>
    Public Sub New(ByVal voReadFrom As FileStream, ByVal vnProductId As Byte, _
                       ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId
        GetInfo(voReadFrom)
    End Sub

    ''' <summary>
    ''' Creates a processor for a known licence id without decrypting anything. It is used to
    ''' produce a record through ToString or WriteToDisk.
    ''' </summary>
    Public Sub New(ByVal vnLicenceId As Long, _
               ByVal vnProductId As Byte, _
               ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        moInfo = New PrivateExtensionKey(vnLicenceId)
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
        mnProductId = vnProductId
    End Sub
    Public Function Info() As PrivateExtensionKey
        Return moInfo
    End Function

    ''' <summary>
    ''' Every failure is rethrown as a BadLicenceException, including the checksum mismatch thrown
    ''' inside the Try. In that case the mismatch ends up as the inner exception.
    ''' </summary>
    Private Sub GetInfo(ByVal voFromStream As Stream)
        Try
            Dim loCrypto As New Security.Cryptography.RijndaelManaged
            Dim lnCheck As Integer
            Dim larrKey As Byte()
            Dim larrIV As Byte()
            Dim loCryptoStream As Security.Cryptography.CryptoStream
            Dim loReader As BinaryReader
            Dim llKeySerialNumber As Long

            larrKey = GetKey(mnMajor, mnMinor, mnProductId)
            larrIV = GetIV(mnMajor, mnMinor, mnProductId)

            ' The decryptor does not strip padding. pWrite pads the nine bytes to one 16-byte
            ' block, and the reader takes only the first nine decrypted bytes, so the trailing
            ' padding bytes are ignored.
            loCrypto.Padding = Security.Cryptography.PaddingMode.None
            loCryptoStream = New Security.Cryptography.CryptoStream(voFromStream, _
                        loCrypto.CreateDecryptor(larrKey, larrIV), _
                            Security.Cryptography.CryptoStreamMode.Read)
            loReader = New BinaryReader(loCryptoStream)

            ' BinaryReader reads the id as eight little-endian bytes.
            llKeySerialNumber = loReader.ReadInt64
            lnCheck = loReader.ReadByte
            loReader.Close()

            If lnCheck <> CheckSum(llKeySerialNumber) Then
                Throw New BadLicenceException("Invalid Licence")
            End If

            moInfo = New PrivateExtensionKey(llKeySerialNumber)

        Catch ex As Exception
            Throw New BadLicenceException("Invalid Licence", ex)
        End Try
    End Sub


    ''' <summary>
    ''' The checksum is the id modulo 256. For example, an id of 1000 gives 232. An id outside the
    ''' Int32 range makes CInt throw OverflowException. A negative id gives a negative remainder,
    ''' which makes CByte throw. In GetInfo either overflow becomes a BadLicenceException, while in
    ''' pWrite it propagates unchanged.
    ''' </summary>
    Private Function CheckSum(ByVal vlLicence As Long) As Byte
        Dim lnTemp As Integer
        lnTemp = CInt(vlLicence)
        Return CByte(lnTemp Mod 256)
    End Function

    ''' <summary>
    ''' Returns the encrypted record as a coded string that the string constructor can read back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim loBuffer As New StringWriter
        pWrite(New StringCodedBinary(loBuffer))
        Return loBuffer.ToString
    End Function

    ''' <summary>
    ''' Bytes 0 to 2 hold the major version, minor version and product id, and the other 13 bytes
    ''' are zero. GetIV builds an identical array.
    ''' </summary>
    Private Function GetKey(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, _
                                 ByVal vnProductId As Byte) As Byte()
        Dim larrKey(15) As Byte
        larrKey(0) = vnMajorVersion
        larrKey(1) = vnMinorVersion
        larrKey(2) = vnProductId
        larrKey(3) = &H0
        larrKey(4) = &H0
        larrKey(5) = &H0
        larrKey(6) = &H0
        larrKey(7) = &H0
        larrKey(8) = &H0
        larrKey(9) = &H0
        larrKey(10) = &H0
        larrKey(11) = &H0
        larrKey(12) = &H0
        larrKey(13) = &H0
        larrKey(14) = &H0
        larrKey(15) = &H0

        Return larrKey
    End Function

    Private Function GetIV(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, _
                                 ByVal vnProductId As Byte) As Byte()
        Dim larrIV(15) As Byte
        larrIV(0) = vnMajorVersion
        larrIV(1) = vnMinorVersion
        larrIV(2) = vnProductId
        larrIV(3) = &H0
        larrIV(4) = &H0
        larrIV(5) = &H0
        larrIV(6) = &H0
        larrIV(7) = &H0
        larrIV(8) = &H0
        larrIV(9) = &H0
        larrIV(10) = &H0
        larrIV(11) = &H0
        larrIV(12) = &H0
        larrIV(13) = &H0
        larrIV(14) = &H0
        larrIV(15) = &H0

        Return larrIV
    End Function

    ''' <summary>
    ''' Writes at the file's current position. The FileStream is closed afterwards, because closing
    ''' the BinaryWriter closes the CryptoStream and the stream beneath it.
    ''' </summary>
    Public Sub WriteToDisk(ByVal voWriteTo As FileStream)
        pWrite(voWriteTo)
    End Sub

    Private Sub pWrite(ByVal voStream As IO.Stream)
        Dim loCrypto As New Security.Cryptography.RijndaelManaged
        Dim larrKey As Byte()
        Dim larrIV As Byte()
        Dim loCryptoStream As Security.Cryptography.CryptoStream
        Dim loWriter As BinaryWriter

        larrKey = GetKey(mnMajor, mnMinor, mnProductId)
        larrIV = GetIV(mnMajor, mnMinor, mnProductId)


        loCryptoStream = New Security.Cryptography.CryptoStream(voStream, _
                    loCrypto.CreateEncryptor(larrKey, larrIV), _
                        Security.Cryptography.CryptoStreamMode.Write)
        loWriter = New BinaryWriter(loCryptoStream)

        loWriter.Write(moInfo.LicenceId)
        loWriter.Write(CheckSum(moInfo.LicenceId))
        ' Close is what flushes the final padded block to the stream. Without it the output would
        ' be incomplete.
        loWriter.Flush()
        loWriter.Close()

    End Sub
End Class

Friend Class PrivateExtensionKey
    Private mlLicenceId As Long

    Friend Sub New(ByVal vlLicenceId As Long)
        mlLicenceId = vlLicenceId
    End Sub


    Public ReadOnly Property LicenceId() As Long
        Get
            Return mlLicenceId
        End Get
    End Property

End Class
#End Region


#Region "Licenced Parser Base Class"
''' <summary>
''' Every derived parser runs the assembly licence check when it is constructed. Construction throws
''' an ApplicationException if the licence check failed.
''' </summary>
<System.ComponentModel.Description("Provides a base for Parser classes in this module which includes license checking")> _
Public MustInherit Class LicencedParserBaseClass2
    Inherits Engine.ParserBaseClass2
    Public Sub New()
        MyBase.New()

        Call CheckCurrentLicence()

    End Sub
End Class

Public MustInherit Class LicencedTemplateTypeBaseClass
    Inherits Engine.TemplateTypeBaseClass
    ''' <summary>
    ''' Template types get the same constructor-time licence check as parsers.
    ''' </summary>
    Public Sub New()
        Call CheckCurrentLicence()
    End Sub
End Class
#End Region


#End Region

''' <summary>
''' Runs the assembly's licence check once and caches the outcome for all later callers.
''' </summary>
Module KeyValid
    Public moLicenceException As Exception
    Public mbAssemblyLicenceChecked As Boolean = False
    Public Sub CheckCurrentLicence()
        Dim loInfo As Engine.LicenceKeyProcessor
        If Not mbAssemblyLicenceChecked Then
            ' Uses the first LicenceKeyProcessor attribute on this assembly. If the attribute is
            ' absent, indexing throws before the Try, the check is not marked as done, and it
            ' repeats on the next call.
            loInfo = CType(GetType(KeyValid).Assembly.GetCustomAttributes(GetType(Engine.LicenceKeyProcessor), True)(0), Engine.LicenceKeyProcessor)
            Try
                loInfo.CurrentLicenceStatus()
            Catch ex As Exception
                moLicenceException = ex
            Finally
                ' The flag is set in Finally, so a failed check is also cached and is never
                ' retried.
                mbAssemblyLicenceChecked = True
            End Try
        End If
        ' Each call after a failure throws a new ApplicationException that wraps the same cached
        ' exception.
        If Not moLicenceException Is Nothing Then
            Throw New ApplicationException("Licencing Error: " & moLicenceException.Message, moLicenceException)
        End If
    End Sub
End Module
