Imports System.IO

''' <summary>
''' Encodes bytes as text, five bits per character, least significant bits first, into a
''' TextWriter, or decodes them from a TextReader. The constructor used fixes the direction. For
''' example, writing bytes 200 and 1 emits "8E0" and holds one bit; Flush then adds a final "0".
''' </summary>
Friend Class StringCodedBinary
    Inherits MemoryStream

    Public Shared ReadOnly Property ValidChars() As String
        ' Do not include the "O" character as this may be confused with "0".
        Get
            Return "0123456789ABCDEFGHIJKLMNPQRSTUVWX"
        End Get
    End Property

    Private mbReading As Boolean
    Private moString As TextWriter
    ''' <summary>
    ''' Always a power of two: 2 raised to the number of bits held in mnLeftOver but not yet
    ''' emitted or returned.
    ''' </summary>
    Private mnBytePos As Short = 1  ' 1=first char, 32= 2nd char, 1024=3rd char...
    Private mnLeftOver As Integer = 0
    Private moStringRead As TextReader

    Sub New(ByVal voWriter As TextWriter)
        moString = voWriter
        mbReading = False
    End Sub

    Sub New(ByVal voReader As TextReader)
        moStringRead = voReader
        mbReading = True
    End Sub

    Public Overrides Sub Flush()
        MyBase.Flush()
        ' Emits the pending bits as one padded character. Call this only after the last byte,
        ' because the reader treats the padding bits as data.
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
        Dim i, b As Integer
        For i = offset To offset + count - 1
            b = ReadByte()
            If b = -1 Then Exit For
            buffer(i) = CType(b, Byte)
        Next
        Return i
    End Function

    ' returns -1 if EOF reached, however, this doesn't mean there's nothing left.  EOF does not 
    ' necessarily align with 256, therefore, if -1 reached for a byte, it's supposed to try to
    ' read and accumulate the next one whether or not the prior behaviour returns -1 as the
    ' byte or not.  There's no way, short of calling binary reader object (that calls readbyte
    ' internally) and checking null for EOF, to find out if there's any Left Over anymore.  So,
    ' instead, throw this extra error.

    Public Overrides Function ReadByte() As Integer

        Dim lInt As Integer

        While mnBytePos <= 256
            lInt = moStringRead.Read
            If lInt = -1 Then Return -1

            Dim lsChar As Char = Chr(lInt)
            ' The position in ValidChars is the five-bit value of the character.
            lInt = ValidChars.IndexOf(lsChar)

            If lInt = -1 Then Throw New ApplicationException("Invalid Character '" & lsChar & "'")
            mnLeftOver += lInt * mnBytePos
            mnBytePos *= 32S '2^5 each character classes 5 bits
        End While
        ' More than eight bits are now held. The low eight form the byte, and the rest stay
        ' for the next call.
        lInt = mnLeftOver Mod 256
        mnLeftOver \= 256
        mnBytePos \= 256S
        Return lInt
    End Function

    Public Overrides Sub WriteByte(ByVal value As Byte)

        Dim lnTemp As Integer
        ' This fits in a Short: mnBytePos is at most 16 here, so the product stays below 4096.
        lnTemp = mnLeftOver + CType(mnBytePos * value, Short)
        mnLeftOver = lnTemp
        mnBytePos *= 256S
        ' Emits one character for each full five bits. The remaining bits stay in mnLeftOver,
        ' with mnBytePos as their weight.
        While mnBytePos > 31
            pSendchar(lnTemp, mnLeftOver)
            mnBytePos \= 32S
            lnTemp = mnLeftOver
        End While

    End Sub

    ''' <summary>
    ''' Writes the low five bits of vnChar and returns the higher bits through rnRem. vnChar is
    ''' passed by value, so the same variable may be given for both.
    ''' </summary>
    Private Sub pSendchar(ByVal vnChar As Integer, ByRef rnRem As Integer)

        Dim lnMod As Integer = vnChar Mod 32
        rnRem = vnChar \ 32
        moString.Write(ValidChars.Chars(lnMod))

    End Sub

End Class
