Imports System.ComponentModel
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography


<Description("Base class for a module attribute that can be used to implement Licencing for an Extensions module"), AttributeUsage(AttributeTargets.Assembly, Inherited:=True, AllowMultiple:=False)> _
Public MustInherit Class LicenceKeyProcessor
    Inherits Attribute

    <Description("Returns a string representing the status of the current licence for this module")> _
    Public MustOverride Function CurrentLicenceStatus() As String

    <Description("Returns a string representing the status that would be achieved if the specified licence key was applied")> _
    Public MustOverride Function CheckLicenceStatus(<Description("The licence key value to inspect.")> ByVal vsNewKey As String) As String

    <Description("Specifies a new licence key for the current module")> _
    Public MustOverride Sub SetNewLicence(ByVal vsNewKey As String)

    Public Sub New()
    End Sub
End Class

<Description("Licencing attribute for the Visual Scribe Engine")> _
<AttributeUsage(AttributeTargets.Assembly, Inherited:=True, AllowMultiple:=False)> _
Public Class StandardKeyProcessor
    Inherits LicenceKeyProcessor

    ''' <summary>
    ''' File name only; LicenceFile joins it to the folder that holds this assembly, so the licence
    ''' always sits beside the engine.
    ''' </summary>
    Private msFile As String
    <Description("Creates a new instance")> _
    Public Sub New(<Description("The name of the file from which to retrieve licence information")> ByVal vsLicFile As String)

        msFile = vsLicFile

    End Sub

    <Description("Returns a string representing the status that would be achieved if the specified licence key was applied")> _
    Public Overrides Function CheckLicenceStatus(ByVal vsNewKey As String) As String
        ' The key is decoded against the engine's major and minor version, so a key made for
        ' another version pair decrypts to different bytes and normally fails its checksum;
        ' nothing is written here.
        Dim loVer As System.Version = GetType(Document).Assembly.GetName().Version()
        ' A malformed key or a failed checksum throws BadLicenceException from this constructor,
        ' and an expired key throws from LicenceStatusString, so callers see an exception rather
        ' than a status string for bad keys.
        Dim loLic As New Licence(vsNewKey, CByte(loVer.Major), CByte(loVer.Minor))
        CheckLicenceStatus = loLic.Info.LicenceStatusString
    End Function

    <Description("Returns a string representing the status of the current licence for this module")> _
    Public Overrides Function CurrentLicenceStatus() As String
        ' The status string is computed on each call, so an expired licence throws
        ' BadLicenceException here too.
        Dim loInfo As LicenceInfo = Document.GetLicense
        CurrentLicenceStatus = loInfo.LicenceStatusString
    End Function

    <Description("Specifies a new licence key for the current module")> _
    Public Overrides Sub SetNewLicence(<Description("The licence key value to inspect.")> ByVal vsNewKey As String)
        Dim loLic As New LicenceAgreement.LicenceAgreement()
        ' The key is only decoded and written when the agreement is accepted; declining leaves any
        ' existing licence file untouched.
        If loLic.ShowAgreement() Then
            Dim loVer As System.Version = GetType(Document).Assembly.GetName().Version()
            ' The key is decoded and validated before the file is opened, so a bad key throws
            ' before FileMode.Create can truncate the current licence file.
            Dim loLicence As New Licence(vsNewKey, CByte(loVer.Major), CByte(loVer.Minor))
            Dim loFile As New FileStream(Me.LicenceFile(), FileMode.Create, FileAccess.Write)
            loLicence.WriteToDisk(loFile)
            loFile.Close()
        End If

    End Sub

    <Description("Returns the full path to the licence file.")> _
    Protected Function LicenceFile() As String
        ' Joins with a backslash, matching the separator used for Log.txt in Licence.
        LicenceFile = System.IO.Path.GetDirectoryName(GetType(StandardKeyProcessor).Assembly.Location) & "\" & msFile
    End Function

End Class

''' <summary>
''' Holds a decoded LicenceInfo plus the version pair that forms the cipher key and IV; it can be
''' built from a coded key string, from a licence file, or from existing info so that it can be
''' written out again.
''' </summary>
Friend Class Licence

    Private moInfo As LicenceInfo
    Private mnMajor As Byte
    Private mnMinor As Byte

    Private Sub fLogToFile(ByVal vsMessage As String)
        REM --- Logs a message to Log.txt using to the end of the file
        On Error Resume Next

        ' Appends to Log.txt beside the assembly; On Error Resume Next means any failure to log is
        ' ignored and never stops a licence check.
        Dim loFile As New FileStream(System.IO.Path.GetDirectoryName(GetType(Licence).Assembly.Location) & "\Log.txt", FileMode.Append, FileAccess.Write)
        Dim loStream As New StreamWriter(loFile)

        loStream.WriteLine(Now & " " & GetType(Licence).Assembly.GetName.Name & " " & vsMessage)
        loStream.Close()
        loFile.Close()

    End Sub


    Public ReadOnly Property Info() As LicenceInfo
        Get
            Info = moInfo
        End Get
    End Property
    Public Sub New(ByVal vsCodedString As String, ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion

        ' The coded text is read back through StringCodedBinary as a stream, the reverse of
        ' ToString, then decrypted like a file.
        Dim loCoder As New StringCodedBinary(New StringReader(vsCodedString))

        REM --- Extract the info
        Me.pGetInfo(loCoder)
    End Sub

    Public Sub New(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte, ByVal vsLicenceFile As String)
        fLogToFile("Initialising Licence with File " & vsLicenceFile)

        REM --- Specialise for current version of the engine
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion

        Dim loRead As FileStream
        REM --- Attempt to load the file
        Try
            ' Any failure to open the file is reported only as "Licence File not found"; the real
            ' message goes to the log.
            loRead = New FileStream(vsLicenceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        Catch ex As Exception
            fLogToFile("Licence init error: " & ex.Message)
            Throw New BadLicenceException("Licence File not found")
        End Try
        fLogToFile("Licence successfully loaded. Checking validity: ")

        REM --- Extract the info
        Me.pGetInfo(loRead)
        loRead.Close()
        loRead = Nothing

        REM --- Update file validity
        If Me.moInfo.DaysValid > -1 Then
            ' A last-write time in the future means the clock was moved back since the file was
            ' last stamped, so the licence is rejected.
            If IO.File.GetLastWriteTime(vsLicenceFile) > Now Then
                Me.moInfo = Nothing
                fLogToFile("File date is more recent")
                Throw New BadLicenceException("Bad Licence File")
            End If

            REM --- Update the file access and modified date to prevent incorrect dating
            REM --- Set file as normal (not read only)
            System.IO.File.SetAttributes(vsLicenceFile, FileAttributes.Normal)
            ' Stamps the file one hour before now so the next load passes the future-date check;
            ' e.g. loaded at 10:00 it is stamped 09:00, and a later run with the clock set before
            ' 09:00 is refused. A DaysValid of -1 skips both steps.
            IO.File.SetLastWriteTime(vsLicenceFile, DateAdd(DateInterval.Hour, -1, Now))
        End If


    End Sub

    Private Sub pGetInfo(ByVal voFromStream As Stream)
        fLogToFile("Extracting Licence info...")

        Try
            REM --- Extract the info from the stream
            Dim loAlg As New RijndaelManaged()
            Dim lbyKey() As Byte = Me.GetKey(mnMajor, mnMinor)
            Dim lbyIV() As Byte = Me.GetIV(mnMajor, mnMinor)
            ' pWrite keeps the default PKCS7 padding, so its 18-byte record (1+1+2+8+1+4+1)
            ' becomes 32 encrypted bytes; with no padding on decrypt, the reader takes the first
            ' 18 and ignores the 14 padding bytes.
            loAlg.Padding = PaddingMode.None
            Dim loCrypt As New CryptoStream(voFromStream, loAlg.CreateDecryptor(lbyKey, lbyIV), CryptoStreamMode.Read)
            Dim loRead As New BinaryReader(loCrypt)
            Dim lnC As Integer
            ' Fields must be read in exactly the order and sizes pWrite writes them; BinaryReader
            ' and BinaryWriter both use little-endian.
            Dim lnDay As Byte = loRead.ReadByte()
            Dim lnMonth As Byte = loRead.ReadByte()
            Dim lnYear As Int16 = loRead.ReadInt16()
            Dim llId As Int64 = loRead.ReadInt64()
            Dim lnMode As LicenceInfo.Mode = CType(loRead.ReadByte(), LicenceInfo.Mode)
            Dim lnDaysValid As Int32 = loRead.ReadInt32()
            lnC = loRead.ReadByte()
            loRead.Close()
            loCrypt.Close()

            REM --- Check out the  checksum
            If lnC <> CheckSum(lnYear, llId, lnDay) Then
                Throw New BadLicenceException("Invalid Licence")
            End If

            REM --- The licence key is ok, so set up the object as appropriate
            Dim ldCreated As New Date(lnYear, lnMonth, lnDay)
            ' An impossible day, month or year makes the Date constructor throw, which the Catch
            ' turns into BadLicenceException like any other decode error.
            Me.moInfo = New LicenceInfo(lnMode, llId, ldCreated, lnDaysValid)

        Catch ex As Exception
            fLogToFile("Info extraction error:  " & ex.Message)
            ' Every failure, including the checksum one, is rethrown as a new BadLicenceException
            ' that keeps the first error as its inner exception.
            Throw New BadLicenceException("Invalid Licence", ex)
        End Try

    End Sub

    Private Function CheckSum(ByVal vnYear As Integer, ByVal vlLicence As Long, ByVal vnDay As Integer) As Byte
        ' The ID must fit in Int32 or CInt throws. Example: ID 300, day 5, year 256 gives 300 Xor
        ' 5 = 297, 297 Xor 256 = 41, so the checksum byte is 41.
        Dim lnBits As Integer = CInt(vlLicence) Xor vnDay Xor vnYear
        CheckSum = lnBits Mod 256
    End Function

    ''' <summary>
    ''' Used when the info is already known and only needs encoding, through ToString or
    ''' WriteToDisk.
    ''' </summary>
    Public Sub New(ByVal voLicenceInfo As LicenceInfo, ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte)
        moInfo = voLicenceInfo
        mnMajor = vnMajorVersion
        mnMinor = vnMinorVersion
    End Sub

    Public Sub WriteToDisk(ByVal voWriteTo As FileStream)
        Me.pWrite(voWriteTo)
    End Sub
    Public Overrides Function ToString() As String
        Dim loWrite As New StringWriter()
        Dim loEcode As New StringCodedBinary(loWrite)
        ' Encrypting into a StringCodedBinary over a StringWriter yields the coded key text that
        ' the string constructor reads back.
        Me.pWrite(loEcode)
        ToString = loWrite.ToString()
    End Function

    Private Sub pWrite(ByVal voStream As Stream)

        Dim loAlg As New RijndaelManaged()
        Dim lbyKey() As Byte = Me.GetKey(mnMajor, mnMinor)
        Dim lbyIV() As Byte = Me.GetIV(mnMajor, mnMinor)

        REM --- Convert to Encrypted stream
        Dim loCrypt As New CryptoStream(voStream, loAlg.CreateEncryptor(lbyKey, lbyIV), CryptoStreamMode.Write)

        REM --- Write the values
        Dim loWriter As New BinaryWriter(loCrypt)

        loWriter.Write(CByte(moInfo.DateCreated.Day))
        loWriter.Write(CByte(moInfo.DateCreated.Month))
        loWriter.Write(CShort(moInfo.DateCreated.Year))
        loWriter.Write(moInfo.LicenceId)
        ' Modes are stored as one byte, so only the low eight flag bits survive a round trip.
        loWriter.Write(CByte(moInfo.AllModes))
        loWriter.Write(moInfo.DaysValid)
        ' The checksum goes last and is rebuilt from the same three fields pGetInfo checks it
        ' against.
        loWriter.Write(Me.CheckSum(moInfo.DateCreated.Year, moInfo.LicenceId, moInfo.DateCreated.Day))

        loWriter.Flush()
        ' Closing the writer closes the CryptoStream, which writes the final padded block, and
        ' also closes the target stream; without it the last block would be lost.
        loWriter.Close()
    End Sub

    ''' <summary>
    ''' Key and IV are both 16 bytes and depend only on the version pair, so pWrite and pGetInfo
    ''' must be given the same major and minor numbers.
    ''' </summary>
    Private Function GetKey(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte) As Byte()

        Dim lbyType() As Byte = {vnMajorVersion, vnMinorVersion, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        GetKey = lbyType
    End Function

    Private Function GetIV(ByVal vnMajorVersion As Byte, ByVal vnMinorVersion As Byte) As Byte()
        Dim lbyType() As Byte = {vnMajorVersion, vnMinorVersion, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        GetIV = lbyType
    End Function

End Class
''' <summary>
''' Holds one decoded licence; all members are read-only after construction.
''' </summary>
<Description("Provides Licence key information for the Visual Scribe Engine")> _
Public Class LicenceInfo

    Private mnMode As Int32
    Private mlLicenceId As Int64
    Private mdDateCreated As Date
    Private mnDaysValid As Int32

    Friend Sub New(ByVal vnEnableMode As Mode, ByVal vlLicenceId As Int64, ByVal vdtCreated As Date, ByVal vnDaysValid As Int32)
        mnMode = vnEnableMode
        mlLicenceId = vlLicenceId
        mdDateCreated = vdtCreated
        mnDaysValid = vnDaysValid
    End Sub
    <Description("Returns the date the licence key was created")> _
    Public ReadOnly Property DateCreated() As Date
        Get
            DateCreated = mdDateCreated
        End Get
    End Property
    <Description("Returns the Licence ID")> _
    Public ReadOnly Property LicenceId() As Int64
        Get
            LicenceId = mlLicenceId
        End Get
    End Property
    <Description("Returns true if the current licence is a trial/evaluation licence")> _
    Public ReadOnly Property IsTrial() As Boolean
        Get
            IsTrial = Me.IsEnabled(Mode.TrialVersion)
        End Get
    End Property

    <Description("Returns true if the specified functionality is enabled by this licence")> _
    Default Public ReadOnly Property IsEnabled(<Description("The functionality identifier")> ByVal vnMode As Mode) As Boolean
        Get
            ' Every bit of vnMode must be set. With mnMode = 3, TrialVersion and EditLibraries
            ' each test true; with mnMode = 2, asking for 3 is false. Passing 0 is always true.
            IsEnabled = (mnMode And vnMode) = vnMode
        End Get
    End Property

    <Description("Returns a combined flag indicating all functionality enabled by this licence")> _
    Public ReadOnly Property AllModes() As Mode
        Get
            AllModes = mnMode
        End Get
    End Property
    <Description("Returns the number of days after the creation date that this licence is valid for")> _
    Public ReadOnly Property DaysValid() As Integer
        Get
            DaysValid = mnDaysValid
        End Get
    End Property

    Private Function psLicenceString() As String

        Dim lsLic As String
        ' Trial takes priority, so a trial licence that also allows editing still reads as an
        ' evaluation licence.
        If Me.IsTrial Then
            lsLic = "Evaluation Licence"
        Else
            If Me.IsEnabled(Mode.EditLibraries) Then
                lsLic = "Advanced Licence"
            Else
                lsLic = "Standard Licence"

            End If
        End If
        ' A DaysValid of 0 or less means no expiry test here, although the file constructor treats
        ' 0 as dated.
        If Me.DaysValid > 0 Then
            REM --- Check to see whether the licence has expired
            Dim lnDaysElapsed As Integer = DateDiff(DateInterval.Day, Me.DateCreated, Now)
            ' DateDiff counts day boundaries crossed. With DaysValid = 30, 10 days elapsed gives
            ' "(20 days left)", 30 gives "(0 days left)", and 31 throws.
            If lnDaysElapsed > DaysValid Then
                Throw New BadLicenceException("Licence has expired")
            Else
                lsLic = lsLic & " (" & Me.DaysValid - lnDaysElapsed & " days left)"
            End If

        End If

        psLicenceString = lsLic
    End Function

    <Description("Returns a string representing the status of the licence")> _
    Public Function LicenceStatusString() As String
        LicenceStatusString = Me.psLicenceString()
    End Function


    ''' <summary>
    ''' Flags lets the values combine; 3 means a trial that may also edit libraries.
    ''' </summary>
    <Description("Describes the purpose of each bit in the Licence Mode flags"), Flags()> _
        Public Enum Mode As Int32
        <Description("When set, indicates the licence is a Trial or Evaluation Licence.")> _
        TrialVersion = 1
        <Description("When set, indicates the libaries may be edited (Advanced Licence)")> _
        EditLibraries = 2
    End Enum


End Class

''' <summary>
''' Thrown for unreadable, forged, expired or future-dated licences; the two-argument form keeps the
''' underlying error.
''' </summary>
<Description("An exception that occurs when a Licence is invalid.")> _
Public Class BadLicenceException
    Inherits System.ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)

    End Sub

    Public Sub New(ByVal message As String, _
                  ByVal inner As System.Exception)
        MyBase.New(message, inner)

    End Sub
        
End Class
