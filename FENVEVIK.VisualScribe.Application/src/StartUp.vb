' Starts the application by passing a product identity and the raw command line to the main form,
' after widening the assembly probing path. StringCodedBinary is a one-way stream: it either
' encodes written bytes as text, five bits per character, or decodes such text back into bytes.
' The constructor chosen fixes the direction.
#Region " Imports Statements "

Imports System.IO
Imports System.Drawing.Printing

#End Region

#Region "Public Class"

Public Class StartUp

    ''' <summary>
    ''' Passed unchanged to the main form when the application starts.
    ''' </summary>
    Dim moOverlay As FENVEVIK.VisualScribe.Overlay.IProductIdentity

    Public Sub New(ByVal voOverlay As FENVEVIK.VisualScribe.Overlay.IProductIdentity)

        MyBase.New()

        moOverlay = voOverlay

        ' Adds the subfolder to this application domain's probing path before any form is created,
        ' so assemblies placed there can be resolved.
        AppDomain.CurrentDomain.AppendPrivatePath("Visual Scribe Components")

    End Sub

    Public Sub StartApplication()

        ' Command returns all command-line arguments as one string.
        Dim loArgs As String = Command()
        Dim loMainForm As New frmMain

        'Must call this so we can properly load the commands
        'without forcing the loading of the gui assembly
        'anywhere else
        loMainForm.ShowMainForm(moOverlay, loArgs)

    End Sub

End Class

#End Region

Friend Class StringCodedBinary

    Inherits System.IO.MemoryStream

    ''' <summary>
    ''' Set by the constructor and never changed; it selects between the writer and the reader field
    ''' and decides CanRead and CanWrite.
    ''' </summary>
    Private mbReading As Boolean
    Private moString As System.IO.TextWriter
    ''' <summary>
    ''' 2 to the power of the bits held in mnLeftOver, lowest bits first. Int16 is enough: it peaks
    ''' at 4096 on write and on read.
    ''' </summary>
    Private mnBytePos As Int16 = 1
    ''' <summary>
    ''' Bits received but not yet emitted as a character or returned as a byte, lowest bits first.
    ''' </summary>
    Private mnLeftOver As Integer = 0
    Private moStringRead As System.IO.TextReader

    ''' <summary>
    ''' Each character stands for the 5-bit value of its position in this string.
    ''' </summary>
    Public Shared ReadOnly Property ValidChars() As String
        Get
            ValidChars = "0123456789ABCDEFGHIJKLMNPQRSTUVWX"
        End Get
    End Property

    Public Sub New(ByVal voWriter As System.IO.TextWriter)
        moString = voWriter
        mbReading = False
    End Sub

    Public Sub New(ByVal voReader As System.IO.TextReader)
        moStringRead = voReader
        mbReading = True
    End Sub

    Public Overrides Sub Flush()

        MyBase.Flush()

        ' Held bits, always fewer than five here, are padded to one final character; this must be
        ' called after the last write or those bits are lost.
        If mnBytePos <> 1 AndAlso Not mbReading Then
            pSendchar(CInt(mnLeftOver), mnLeftOver)
            mnBytePos = 1
        End If

    End Sub

    Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
        Dim i As Integer
        For i = offset To offset + count - 1
            WriteByte(buffer(i))
        Next
    End Sub

    Public Overrides Sub WriteTo(ByVal stream As System.IO.Stream)
        MyBase.WriteTo(stream)
    End Sub

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            CanWrite = Not mbReading
        End Get
    End Property

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            CanRead = mbReading
        End Get
    End Property

    Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim i As Integer
        Dim b As Integer
        For i = offset To offset + count - 1
            b = ReadByte()
            If b = -1 Then Exit For
            buffer(i) = CByte(b)
        Next
        ' On a full read the loop counter ends at offset plus count, so the result is count; at
        ' end of text it is the number of bytes stored.
        Read = i - offset
    End Function

    Public Overrides Function ReadByte() As Integer
        Dim b As Integer
        Dim i As Integer
        ' Reads characters until at least 8 bits are held, then returns the low 8. End of text
        ' returns -1 and drops any held bits, such as Flush padding. Any character outside
        ' ValidChars, line breaks included, throws.
        While mnBytePos < 256
            i = moStringRead.Read()
            If i = -1 Then Return -1
            Dim c As Char = Chr(i)
            i = ValidChars.IndexOf(c)
            If i = -1 Then Throw New System.ApplicationException("Invalid Character '" & c & "'")
            ' For example, reading "8E" from a fresh state gives 8 + 14 × 32 = 456; byte 200 is
            ' returned and 1 is kept as two pending bits, with mnBytePos at 4.
            mnLeftOver = mnLeftOver + i * mnBytePos
            mnBytePos = mnBytePos * 32
        End While
        b = mnLeftOver Mod 256
        mnLeftOver = mnLeftOver \ 256
        mnBytePos = mnBytePos \ 256
        Return CInt(b)
    End Function

    Public Overrides Sub WriteByte(ByVal value As Byte)
        Dim i As Integer
        ' For example, writing 200 from a fresh state writes "8" (200 mod 32) and keeps 6 as three
        ' pending bits, with mnBytePos at 8; writing 1 next forms 6 + 8 × 1 = 14 and writes "E"
        ' then "0".
        i = mnLeftOver + mnBytePos * value
        mnLeftOver = i
        mnBytePos = mnBytePos * 256
        While mnBytePos > 31
            pSendchar(i, mnLeftOver)
            mnBytePos = mnBytePos \ 32
            i = mnLeftOver
        End While
    End Sub

    '-------------------------------------------
    Private Sub pSendchar(ByVal vnChar As Integer, ByRef rnRem As Integer)

        ' Only the low five bits are written; the remaining high bits come back through rnRem for
        ' the next character.
        Dim c As Integer = vnChar Mod 32

        rnRem = vnChar \ 32
        moString.Write(ValidChars.Chars(CInt(c)))

    End Sub

End Class
