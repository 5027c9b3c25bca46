Imports System.Security.Cryptography

#Region " Licence Encryption Algorithm "
''' <summary>
''' A separate exception type lets callers tell licence failures apart from other errors.
''' </summary>
<System.ComponentModel.Description("An exception that occurs when a Licence is invalid.")> _
Public Class BadLicenceException : Inherits System.ApplicationException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
''' <summary>
''' Converts a LicenceInfo to and from an encrypted 18-byte record. The record is read from a
''' licence file or coded text and written to a file stream or coded text. Key and IV depend on the
''' major and minor version bytes, so a licence decodes correctly only with the version bytes it was
''' written with.
''' </summary>
Friend Class Licence

    Private moInfo As LicenceInfo
    Private mnMajor As Byte
    Private mnMinor As Byte

    Public ReadOnly Property Info() As LicenceInfo
        Get
            Return moInfo

        End Get
    End Property
    Public Sub New(ByVal vsCodedString As String, _
    ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)

        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion

        ' StringCodedBinary in read mode turns the coded text back into raw bytes, which pGetInfo
        ' then decrypts.
        Dim loStringed As StringCodedBinary
        loStringed = New StringCodedBinary(New IO.StringReader(vsCodedString))
        pGetInfo(loStringed)


    End Sub
    Public Sub New(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, ByVal vsLicenceFile As String)

        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion

        Dim loStream As IO.FileStream
        Try
            ' Any failure opening the file, including access or sharing errors, is reported as not
            ' found.
            loStream = New IO.FileStream(vsLicenceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Catch ex As Exception

            Throw New BadLicenceException("Licence File not found")
        End Try

        pGetInfo(loStream)

        loStream.Close()
        loStream = Nothing

        ' Only time-limited licences (DaysValid of zero or more) get this check. Each successful
        ' load stamps the file one hour before now. If the clock is later moved back past that
        ' stamp, the write time lies in the future and the file is rejected. Example: loaded at
        ' 10:00 and stamped 09:00, a clock then set to 08:00 fails.
        If moInfo.DaysValid > -1 Then
            If IO.File.GetLastWriteTime(vsLicenceFile) > Now Then
                moInfo = Nothing
                Throw New BadLicenceException("Bad Licence File")
            End If
            ' Clearing the attributes first lets the timestamp be changed on a read-only file.
            IO.File.SetAttributes(vsLicenceFile, IO.FileAttributes.Normal)
            IO.File.SetLastWriteTime(vsLicenceFile, DateAdd(DateInterval.Hour, -1, Now))
        End If

    End Sub
    ''' <summary>
    ''' Reads the fields in the order and widths pWrite writes them: day, month, year (Int16),
    ''' licence id (Int64), mode (byte), days valid (Int32) and the check byte.
    ''' </summary>
    Private Sub pGetInfo(ByVal voFromStream As IO.Stream)
        Try

            Dim loCryptoStream As CryptoStream
            Dim loReader As IO.BinaryReader

            Dim loAlgo As RijndaelManaged
            loAlgo = New RijndaelManaged

            Dim laKey() As Byte
            laKey = GetKey(mnMajor, mnMinor)

            Dim laIv() As Byte
            laIv = GetIV(mnMajor, mnMinor)

            ' pWrite encrypts with the default padding, so the 18 bytes become 32 bytes of
            ' ciphertext. Decrypting with no padding returns all 32, and the trailing padding
            ' bytes are never read.
            loAlgo.Padding = PaddingMode.None

            loCryptoStream = New CryptoStream(voFromStream, _
                loAlgo.CreateDecryptor(laKey, laIv), CryptoStreamMode.Read)

            loReader = New IO.BinaryReader(loCryptoStream)

            Dim dDate As Date
            Dim nDay As Byte
            Dim lnCheck As Integer
            Dim nModeFlags As Long
            Dim nYear As Short
            Dim nMonth As Byte
            Dim nMode As LicenceInfo.Mode
            Dim nDays As Integer

            nDay = loReader.ReadByte
            nMonth = loReader.ReadByte
            nYear = loReader.ReadInt16
            nModeFlags = loReader.ReadInt64
            nMode = CType(loReader.ReadByte, LicenceInfo.Mode)
            nDays = loReader.ReadInt32
            lnCheck = loReader.ReadByte

            loReader.Close()
            loCryptoStream.Close()

            ' The check byte covers only the year, the day and the low 32 bits of the id; month,
            ' mode and days valid are not part of it.
            If lnCheck <> CheckSum(nYear, nModeFlags, nDay) Then
                Throw New BadLicenceException("Invalid Licence")
            End If

            ' An impossible day or month throws here and ends up as Invalid Licence through the
            ' catch below.
            dDate = New Date(nYear, nMonth, nDay)

            moInfo = New LicenceInfo(nMode, nModeFlags, dDate, nDays)


        Catch ex As Exception
            ' Every failure, including the checksum mismatch above, is rewrapped with the same
            ' message, with the cause kept as the inner exception.
            Throw New BadLicenceException("Invalid Licence", ex)
        End Try

    End Sub


    ''' <summary>
    ''' XORs the three values and keeps the low byte. Example: id 5, day 3 and year 2020 give 5 Xor
    ''' 3 = 6, then 6 Xor 2020 = 2018, and 2018 Mod 256 = 226. CInt throws for ids outside the
    ''' Integer range, and a negative result gives a negative remainder that CByte rejects.
    ''' </summary>
    Private Function CheckSum(ByVal vnYear As Integer, ByVal vlLicence As Long, ByVal vnDay As Integer) As Byte
        Dim lnVal As Integer
        lnVal = CInt(vlLicence) Xor vnDay Xor vnYear
        Return CByte(lnVal Mod 256)
    End Function


    Public Sub New(ByVal voLicenceInfo As LicenceInfo, _
        ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)

        moInfo = voLicenceInfo
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion

    End Sub

    ''' <summary>
    ''' Writes the encrypted record straight to the given stream. pWrite closes its writer chain,
    ''' which also closes this stream.
    ''' </summary>
    Public Sub WriteToDisk(ByVal voWriteTo As IO.FileStream)
        pWrite(voWriteTo)

    End Sub

    Public Overrides Function ToString() As String

        Dim loString As IO.StringWriter
        Dim loStringed As StringCodedBinary

        loString = New IO.StringWriter
        ' Wrapping the StringWriter in StringCodedBinary makes the encrypted bytes come out as
        ' text in the coded alphabet.
        loStringed = New StringCodedBinary(loString)

        pWrite(loStringed)

        Return loString.ToString

    End Function

    ''' <summary>
    ''' Writes the record fields and the check byte through an encrypting stream. Closing the writer
    ''' finalises the cipher so the last padded block is emitted.
    ''' </summary>
    Private Sub pWrite(ByVal voStream As IO.Stream)
        Dim loAlgo As RijndaelManaged
        loAlgo = New RijndaelManaged

        Dim loCryptoStream As CryptoStream

        Dim laKey() As Byte
        laKey = GetKey(mnMajor, mnMinor)

        Dim laIv() As Byte
        laIv = GetIV(mnMajor, mnMinor)

        loCryptoStream = New CryptoStream(voStream, _
            loAlgo.CreateEncryptor(laKey, laIv), CryptoStreamMode.Write)

        Dim loWriter As IO.BinaryWriter
        loWriter = New IO.BinaryWriter(loCryptoStream)

        loWriter.Write(CByte(moInfo.DateCreated.Day))
        loWriter.Write(CByte(moInfo.DateCreated.Month))
        loWriter.Write(CShort(moInfo.DateCreated.Year))

        loWriter.Write(moInfo.LicenceId)

        ' Mode flags are stored in one byte, so a combined value above 255 would overflow CByte.
        loWriter.Write(CByte(moInfo.AllModes))
        loWriter.Write(moInfo.DaysValid)

        loWriter.Write(CheckSum(moInfo.DateCreated.Year, moInfo.LicenceId, _
            moInfo.DateCreated.Day))
        loWriter.Flush()
        loWriter.Close()

    End Sub


    ''' <summary>
    ''' Builds a 16-byte (128-bit) key with the major and minor version in its first two bytes, so a
    ''' record decrypts to different bytes under another version. GetIV below builds the IV the same
    ''' way.
    ''' </summary>
    Private Function GetKey(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte) As Byte()
        Dim laFenvevik(15) As Byte
        laFenvevik(0) = vnMajorVersion
        laFenvevik(1) = vnMinorVersion
        'Placeholder key bytes
        laFenvevik(2) = 0
        laFenvevik(3) = 0
        laFenvevik(4) = 0
        laFenvevik(5) = 0
        laFenvevik(6) = 0
        laFenvevik(7) = 0
        laFenvevik(8) = 0
        laFenvevik(9) = 0
        laFenvevik(10) = 0
        laFenvevik(11) = 0
        laFenvevik(12) = 0
        laFenvevik(13) = 0
        laFenvevik(14) = 0
        laFenvevik(15) = 0
        Return laFenvevik
    End Function

    Private Function GetIV(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte) As Byte()
        Dim laFenvevik(15) As Byte
        laFenvevik(0) = vnMajorVersion
        laFenvevik(1) = vnMinorVersion
        'Placeholder IV bytes
        laFenvevik(2) = 0
        laFenvevik(3) = 0
        laFenvevik(4) = 0
        laFenvevik(5) = 0
        laFenvevik(6) = 0
        laFenvevik(7) = 0
        laFenvevik(8) = 0
        laFenvevik(9) = 0
        laFenvevik(10) = 0
        laFenvevik(11) = 0
        laFenvevik(12) = 0
        laFenvevik(13) = 0
        laFenvevik(14) = 0
        laFenvevik(15) = 0
        Return laFenvevik
    End Function

End Class

#End Region
#Region " Licence Info "
''' <summary>
''' Holds decoded licence data that cannot be changed; only this assembly can create instances,
''' through the Friend constructor.
''' </summary>
<System.ComponentModel.Description("Provides Licence key information for the Visual Scribe Engine")> _
Public Class LicenceInfo

    ''' <summary>
    ''' The flags combine: for example, 3 means a trial licence that may also edit libraries.
    ''' </summary>
    <Flags()> _
    <System.ComponentModel.Description( _
        "Describes the purpose of each bit in the Licence Mode flags")> _
    Enum Mode

        <System.ComponentModel.Description( _
            "When set, indicates the licence is a Trial or Evaluation Licence.")> _
        TrialVersion = 1

        <System.ComponentModel.Description( _
            "When set, indicates the libaries may be edited (Advanced Licence)")> _
        EditLibraries = 2

    End Enum

#Region " Constructors "


    Friend Sub New(ByVal vnEnableMode As Mode, ByVal vlLicenceId As Long, _
        ByVal vdtCreated As Date, ByVal vnDaysValid As Integer)

        mnMode = vnEnableMode
        mlLicenceId = vlLicenceId
        mdDateCreated = vdtCreated
        mnDaysValid = vnDaysValid

    End Sub
#End Region
#Region " Private Member Variables "

    Private mnMode As Integer
    Private mlLicenceId As Long
    Private mdDateCreated As Date
    Private mnDaysValid As Integer
#End Region

#Region " Public Interface "
    <System.ComponentModel.Description("Returns the date the licence key was created")> _
    Public ReadOnly Property DateCreated() As Date
        Get
            Return mdDateCreated
        End Get
    End Property
    <System.ComponentModel.Description("Returns the Licence ID")> _
    Public ReadOnly Property LicenceId() As Long
        Get
            Return mlLicenceId
        End Get
    End Property
    <System.ComponentModel.Description( _
        "Returns true if the current licence is a trial/evaluation licence")> _
    Public ReadOnly Property IsTrial() As Boolean
        Get
            Return Me(Mode.TrialVersion)
        End Get
    End Property

    <System.ComponentModel.Description( _
        "Returns true if the specified functionality is enabled by this licence")> _
    Default Public ReadOnly Property IsEnabled( _
    <System.ComponentModel.Description( _
    "The functionality identifier")> ByVal vnMode As Mode) As Boolean
        Get
            ' True only when every bit of vnMode is set. Example: mnMode 3 and vnMode 2 give 3 And
            ' 2 = 2, so the result is True. Passing 0 always gives True.
            Return ((mnMode And vnMode) = vnMode)
        End Get
    End Property

    <System.ComponentModel.Description( _
    "Returns a combined flag indicating all functionality enabled by this licence")> _
    Public ReadOnly Property AllModes() As Mode
        Get
            Return CType(mnMode, Mode)
        End Get
    End Property

    <System.ComponentModel.Description( _
    "Returns the number of days after the creation date that this licence is valid for")> _
        Public ReadOnly Property DaysValid() As Integer
        Get
            Return mnDaysValid
        End Get
    End Property


    ''' <summary>
    ''' Trial wins over EditLibraries when both flags are set.
    ''' </summary>
    Private Function psLicenceString() As String
        Dim lsFenvevik As String

        If IsTrial Then
            lsFenvevik &= "Evaluation Licence"
        ElseIf Me(Mode.EditLibraries) Then
            lsFenvevik &= "Advanced Licence"
        Else
            lsFenvevik &= "Standard Licence"
        End If

        ' Only a positive DaysValid enforces expiry; zero and below show no day count.
        If DaysValid > 0 Then
            Dim lnDaysUsed As Integer
            ' DateDiff counts calendar-day boundaries. Example: with DaysValid 30 and a licence
            ' created 10 days ago, this gives " (20 days left)". At 30 days it shows 0 days left,
            ' and at 31 it throws.
            lnDaysUsed = CInt(DateDiff(DateInterval.Day, DateCreated, Now))
            If lnDaysUsed > DaysValid Then
                ' Expiry surfaces as an exception from LicenceStatusString, not as status text.
                Throw New BadLicenceException("Licence has expired")
            End If

            lsFenvevik &= " (" & (DaysValid - lnDaysUsed) & " days left)"
        End If


        Return lsFenvevik

    End Function

    <System.ComponentModel.Description( _
    "Returns a string representing the status of the licence")> _
    Public Function LicenceStatusString() As String

        Return psLicenceString()

    End Function

#End Region

End Class
#End Region
