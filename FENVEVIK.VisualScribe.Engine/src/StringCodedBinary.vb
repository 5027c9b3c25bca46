' Encodes bytes as text using a 32-character alphabet, 5 bits per character, writing to a
' TextWriter, or decodes such text from a TextReader; the constructor used fixes the mode. Bits
' are packed least significant first: mnLeftOver holds bits not yet emitted or returned, and
' mnBytePos is 2 to the power of how many there are. After writing, Flush must be called to emit
' the final partial character.
Option Explicit On
Imports System.IO

Friend Class StringCodedBinary
    Inherits MemoryStream

    Private mbReading As Boolean
    Private moString As TextWriter
    Private mnBytePos As Short = 1
    Private mnLeftOver As Integer = 0
    Private moStringRead As TextReader

    Public Shared ReadOnly Property ValidChars() As String
        Get
            ' The writer only ever emits characters at indices 0 to 31, taking each value Mod 32.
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
    Public Overloads Overrides Sub Flush()
        MyBase.Flush()
        ' Leftover bits, fewer than 5, go out as one character whose high bits are zero.
        If (mnBytePos <> 1) AndAlso Not mbReading Then
            pSendchar(mnLeftOver, mnLeftOver)
            mnBytePos = 1
        End If
    End Sub
    Public Overloads Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim vnCount As Integer
        For vnCount = offset To offset + count - 1
            WriteByte(buffer(vnCount))
        Next vnCount
    End Sub
    Public Overloads Overrides Sub WriteTo(ByVal stream As Stream)
        MyBase.WriteTo(stream)
    End Sub
    Public Overloads Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return Not mbReading
        End Get
    End Property
    Public Overloads Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return mbReading
        End Get
    End Property
    Public Overloads Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim vnCount As Integer
        Dim vnReadByte As Integer
        For vnCount = offset To offset + count - 1
            vnReadByte = ReadByte()
            If vnReadByte = -1 Then Exit For
            buffer(vnCount) = CByte(vnReadByte)
        Next vnCount
        ' Returns how many bytes were filled, which is fewer than count at end of text.
        Return vnCount - offset
    End Function
    Public Overloads Overrides Function ReadByte() As Integer
        Dim vnBit As Integer
        Dim vnChar As Integer
        Dim vnVal As Integer
        ' Reads characters until at least 8 bits are pending. Example: starting at 1, two
        ' characters make mnBytePos 1024, a byte is returned, and 4 (2 bits) remains.
        Do While mnBytePos <= 256
            vnBit = moStringRead.Read()
            If vnBit = -1 Then Return -1
            vnChar = vnBit
            vnBit = ValidChars.IndexOf(Chr(vnBit))
            If vnBit = -1 Then
                Throw New ApplicationException("Invalid Character '" & CStr(Chr(vnChar)) & "'")
            End If
            mnLeftOver += vnBit * mnBytePos
            mnBytePos = CShort(mnBytePos * 32)
        Loop
        vnVal = mnLeftOver Mod 256
        mnLeftOver = mnLeftOver \ 256
        mnBytePos = CShort(mnBytePos \ 256)
        Return vnVal
    End Function
    Public Overloads Overrides Sub WriteByte(ByVal value As Byte)
        Dim vnCurChar As Integer
        ' Places the byte above the pending bits. Example: after the first byte mnBytePos is 256,
        ' one character is sent and 8 (3 bits) remains; the next byte makes it 2048, two
        ' characters are sent, leaving 2.
        vnCurChar = mnLeftOver + mnBytePos * value
        mnLeftOver = vnCurChar
        mnBytePos = CShort(mnBytePos * 256)
        Do While mnBytePos > 31
            pSendchar(vnCurChar, mnLeftOver)
            mnBytePos = CShort(mnBytePos \ 32)
            vnCurChar = mnLeftOver
        Loop
    End Sub
    Private Sub pSendchar(ByVal vnChar As Integer, ByRef rnRem As Integer)
        Dim vnThisChar As Integer
        vnThisChar = vnChar Mod 32
        rnRem = vnChar \ 32
        moString.Write(ValidChars.Chars(vnThisChar))
    End Sub
End Class
