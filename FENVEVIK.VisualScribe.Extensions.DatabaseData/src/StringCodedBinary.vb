' Converts bytes to text and back, packing bits into characters of ValidChars at five bits per
' character, lowest bits first. The constructor fixes the direction: writing to a TextWriter or
' reading from a TextReader. Write and Read loop over WriteByte and ReadByte, which keep pending
' bits in mnLeftOver. Flush must follow the last write to emit a final partial character.
Imports System
Imports System.IO


Friend Class StringCodedBinary : Inherits MemoryStream
    Private mbReading As Boolean
    Private moString As TextWriter
    ''' <summary>
    ''' Power of two marking where the next bits go in mnLeftOver; 1 means none are pending, 8 means
    ''' three.
    ''' </summary>
    Private mnBytePos As Int16 = 1
    Private mnLeftOver As Integer = 0
    Private moStringRead As TextReader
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
    Public Overrides Sub Flush()
        MyBase.Flush()
        ' The last character is padded with zero high bits.
        If mnBytePos = 1 Or mbReading = True Then Exit Sub
        pSendChar(mnLeftOver, mnLeftOver)
        mnBytePos = 1
    End Sub
    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim lnCount As Integer
        For lnCount = offset To offset + count - 1
            WriteByte(buffer(lnCount))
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
    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim lnCount As Integer
        Dim lnByte As Integer
        For lnCount = offset To offset + count - 1
            lnByte = ReadByte()
            If lnByte = -1 Then Exit For
            buffer(lnCount) = lnByte
        Next
        Return lnCount - offset
    End Function
    Public Overrides Function ReadByte() As Int32
        Dim lnByte As Int32
        Dim lnChar As Int32
        ' Adds five bits per character until eight are held: from empty, two characters give ten
        ' bits, one byte is returned and mnBytePos drops from 1024 to 4, keeping two bits.
        While mnBytePos <= 256
            lnChar = moStringRead.Read

            If lnChar = -1 Then Return -1
            lnByte = ValidChars.IndexOf(Chr(lnChar))
            If lnByte = -1 Then
                Throw (New ApplicationException("Invalid Character '" & Chr(lnChar) & "'"))
            End If

            mnLeftOver = mnLeftOver + (lnByte * mnBytePos)
            mnBytePos = mnBytePos * 32
        End While

        lnByte = mnLeftOver Mod 256
        mnLeftOver = mnLeftOver \ 256

        mnBytePos = mnBytePos \ 256
        Return lnByte
    End Function
    Public Overrides Sub WriteByte(ByVal value As Byte)
        Dim vnByte As Int32
        ' Places the byte above pending bits; 255 with nothing pending sends one character for its
        ' low five bits, keeping 7 with mnBytePos 8.
        vnByte = mnLeftOver + (mnBytePos * value)
        mnLeftOver = vnByte
        mnBytePos = mnBytePos * 256

        While mnBytePos > 31
            pSendChar(vnByte, mnLeftOver)
            mnBytePos = mnBytePos \ 32
            vnByte = mnLeftOver
        End While
    End Sub

    Private Sub pSendChar(ByVal vnChar As Integer, ByRef rnRem As Integer)
        Dim lnChar As Integer
        lnChar = vnChar Mod 32
        rnRem = vnChar \ 32
        moString.Write(ValidChars.Chars(lnChar))
    End Sub

End Class
