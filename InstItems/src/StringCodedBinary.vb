Imports System.IO
''' <summary>
''' Stream that packs bytes into text characters of 5 bits each when writing and unpacks them when
''' reading. The constructor used fixes the direction, and Read and Write do not use the
''' MemoryStream buffer.
''' </summary>
Class StringCodedBinary : Inherits IO.MemoryStream

    Private mbReading As Boolean
    Private moString As TextWriter

    Public Shared ReadOnly Property ValidChars() As String
        Get
            Return "0123456789ABCDEFGHIJKLMNPQRSTUVWX"
        End Get
    End Property

    Public Sub New(ByVal voWriter As TextWriter)
        moString = voWriter
        mbReading = False
    End Sub
    Public Sub New(ByVal voReader As TextReader)
        moStringRead = voReader
        mbReading = True
    End Sub


    ''' <summary>
    ''' Place value at which the next bits go into mnLeftOver, always a power of two, so it records
    ''' how many bits are buffered.
    ''' </summary>
    Private mnBytePos As Short = 1          '1,32,1024 .... 8,192
    Private mnLeftOver As Integer = 0

    Public Overrides Sub Flush()
        MyBase.Flush()
        ' Emits any remaining bits as one last character padded with zero bits; without this the
        ' final partial character would be lost.
        If mnBytePos <> 1 AndAlso Not mbReading Then pSendchar(mnLeftOver, mnLeftOver) : mnBytePos = 1
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim n As Integer
        For n = offset To offset + count - 1
            WriteByte(buffer(n))
        Next
    End Sub

    Public Overrides Sub WriteTo(ByVal stream As Stream)
        MyBase.WriteTo(stream)
    End Sub

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return Not mbReading
        End Get
    End Property
    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return mbReading

        End Get
    End Property

    Private moStringRead As TextReader
    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim n As Integer
        Dim lnValue As Integer
        For n = offset To offset + count - 1
            lnValue = ReadByte()
            If lnValue = -1 Then Exit For
            buffer(n) = CByte(lnValue)
        Next
        ' Returns the index after the last filled slot, which equals the byte count only when
        ' offset is 0.
        Return n
    End Function

    Public Overrides Function ReadByte() As Integer

        Dim lnChar As Integer
        Dim lnVal As Integer
        ' Reads 5-bit characters until more than 8 bits are buffered, then returns the low byte.
        ' Example: two characters give 10 bits; 8 are returned, and 2 stay buffered with mnBytePos
        ' 4.
        Do While mnBytePos <= 256
            lnChar = moStringRead.Read()
            If lnChar = -1 Then Return -1
            lnVal = ValidChars.IndexOf(Chr(lnChar))
            If lnVal = -1 Then Throw New ApplicationException("Invalid Character '" & Chr(lnChar) & "'")
            mnLeftOver += lnVal * mnBytePos
            mnBytePos *= 32
        Loop

        lnVal = (mnLeftOver Mod 256)
        mnLeftOver \= 256
        mnBytePos \= 256
        Return lnVal
    End Function

    Public Overrides Sub WriteByte(ByVal value As Byte)
        Dim lnVal As Integer
        ' Adds the byte above the pending bits, then emits characters while at least 5 bits
        ' remain. Example: 255 from empty emits 31 and keeps 7 in 3 bits, with mnBytePos 8.
        lnVal = mnLeftOver + (mnBytePos * value)
        mnLeftOver = lnVal
        mnBytePos *= 256
        Do While mnBytePos > 31
            pSendchar(lnVal, mnLeftOver)
            mnBytePos \= 32
            lnVal = mnLeftOver
        Loop
    End Sub

    Private Sub pSendchar(ByVal vnChar As Integer, ByRef rnRem As Integer)
        Dim lnVal As Integer
        lnVal = vnChar Mod 32
        rnRem = vnChar \ 32
        moString.Write(ValidChars(lnVal))
    End Sub

End Class
