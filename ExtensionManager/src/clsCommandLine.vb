Option Compare Text
''' <summary>
''' The Extension Manager's command line: /R (drop broken entries), /FILE:&lt;dll&gt; (add the file's
''' extensions), /A (save and close). Quotes are dropped and switches split at " /", so a file name may
''' hold spaces and slashes; /FILE takes the rest of its piece.
''' </summary>
Friend Class clsCommandLine
    Private msFile As String = ""
    Private mbClearInvalid As Boolean = False
    Private mbAuto As Boolean = False

    Public Sub New(ByVal vsCommandLine As String)
        Dim lsPiece As String
        Dim lsCommand() As String
        For Each lsPiece In (" " & vsCommandLine.Replace("""", "")).Split(New String() {" /"}, StringSplitOptions.RemoveEmptyEntries)
            lsCommand = lsPiece.Split(":".ToCharArray(), 2)
            Select Case lsCommand(0).Trim.ToUpper
                Case "FILE"
                    If UBound(lsCommand) > 0 Then msFile = lsCommand(1).Trim
                Case "R"
                    mbClearInvalid = True
                Case "A"
                    mbAuto = True
            End Select
        Next
    End Sub

    ReadOnly Property ClearInvalid() As Boolean
        Get
            Return mbClearInvalid
        End Get
    End Property
    ReadOnly Property File() As String
        Get
            Return msFile
        End Get
    End Property
    ReadOnly Property AutoMode() As Boolean
        Get
            Return mbAuto
        End Get
    End Property

End Class
