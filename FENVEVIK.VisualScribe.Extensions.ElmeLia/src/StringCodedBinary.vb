Imports System.IO
Imports System.Text

'To insure that our output file is portable, a standard stream for Input/Output files needs to be designed.  One choice for this design is to
'use a specialized form of Base32 encoding.  A portion of the StringCodedBinary class below shows our implementation of this encoding stream.

'This encoding scheme uses a 5 bit character chunk - a 5*8=40 bit byte chunk scheme to produce characters that can be stored as 8 bit ASCII code.

'Thus 5 bytes become represented by 8 characters.

Class StringCodedBinary
    Inherits MemoryStream
    Public Shared ReadOnly Property ValidChars() As String
        '  1          2         3 
        '123456789012345678901234567890123
        Get
            Return "0123456789ABCDEFGHIJKLMNPQRSTUVWX" '// order determines value
        End Get
    End Property

    Private mbReading As Boolean
    Private moString As TextWriter
    ''' <summary>
    ''' mnBytePos is 2 to the power of the number of pending bits held in mnLeftOver.
    ''' </summary>
    Private mnBytePos As Short = 1
    Private mnLeftOver As Integer = 0
    Private moStringRead As TextReader

    Public Sub New(ByVal voWriter As TextWriter)
        moString = voWriter
        mbReading = False
    End Sub

    Public Sub New(ByVal voReader As TextReader)
        moStringRead = voReader
        mbReading = True
    End Sub
    ''' <summary>
    ''' Pads the pending bits (at most 4) into one last character. Call it only after the final
    ''' byte, since a padded character mid-stream shifts all later data.
    ''' </summary>
    Public Overrides Sub Flush()
        MyBase.Flush()
        If mnBytePos <> 1 AndAlso Not mbReading Then
            pSendchar(mnLeftOver, mnLeftOver)
            mnBytePos = 1
        End If
    End Sub
    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim i As Integer
        For i = offset To offset + count - 1
            WriteByte(buffer(i))
        Next i
    End Sub
    Public Overrides Sub WriteTo(ByVal stream As System.IO.Stream)
        MyBase.WriteTo(stream)
    End Sub
    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return Not mbReading
        End Get
    End Property
    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            CanRead = mbReading
        End Get
    End Property

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim i, ReadChar As Integer
        For i = offset To offset + count - 1
            ReadChar = ReadByte()
            If ReadChar = -1 Then Exit For
            buffer(i) = CByte(ReadChar)
        Next i
        ' Returns the number of bytes filled, which is fewer than count when the text ends.
        Read = i - offset
    End Function
    Public Overrides Function ReadByte() As Integer
        Dim i As Integer
        Dim nReadChar As Integer
        While (mnBytePos <= 256)
            i = moStringRead.Read()
            If (i = -1) Then
                Return -1
            End If
            nReadChar = i

            i = StringCodedBinary.ValidChars.IndexOf(Chr(i))
            ' Any character not in ValidChars raises an ApplicationException, including
            ' lowercase letters and line breaks.
            If ((i = -1)) Then
                Throw New ApplicationException("Invalid Character " & "'" & Chr(nReadChar) & "'")
            End If
            ' Each character's position in ValidChars is weighted by the current bit position,
            ' so characters are read back lowest bits first.
            mnLeftOver = mnLeftOver + i * mnBytePos
            mnBytePos = CShort(mnBytePos * 32)
        End While 'While mnBytePos <= 256
        i = mnLeftOver Mod 256
        mnLeftOver = mnLeftOver \ 256
        mnBytePos = CShort(mnBytePos \ 256)
        Return i
    End Function
    ''' <summary>
    ''' Encoded characters go to the TextWriter, not the memory buffer. Bits are packed lowest
    ''' first: byte 65 writes its low 5 bits (1) as '1' and holds 2 in 3 bits, which Flush
    ''' writes as '2', giving "12".
    ''' </summary>
    Public Overrides Sub WriteByte(ByVal value As Byte)
        Dim i As Integer
        i = mnLeftOver + CShort(mnBytePos * value)
        mnLeftOver = i
        mnBytePos = CShort(mnBytePos * 256)

        While (mnBytePos > 31)
            pSendchar(i, mnLeftOver)
            mnBytePos = CShort(mnBytePos \ 32)
            i = mnLeftOver
        End While
    End Sub

    Private Sub pSendchar(ByVal vnChar As Integer, ByRef rnRem As Integer)
        Dim i As Integer

        i = vnChar Mod 32
        rnRem = vnChar \ 32
        moString.Write(ValidChars(i))
    End Sub

End Class
