Option Compare Text
''' <summary>
''' Turns the raw command-line text into a target file path and an automatic flag; any problem is
''' raised as an ApplicationException for the caller to report.
''' </summary>
Friend Class CommandLine
    Private msFile As String = ""
    Private mbAuto As Boolean = False

    Public Sub New(ByVal vsCommandLine As String)

        Dim PIecesOfCommand() As String
        Dim lcstr As String
        Dim lsCommand() As String
        ' Text with no slash is taken as one file path; text containing a slash is parsed as
        ' switches, so anything before the first slash must be empty or it is rejected as an
        ' unknown switch.
        PIecesOfCommand = vsCommandLine.Split("/"c)
        If UBound(PIecesOfCommand) = 0 Then
            ' Removes one pair of enclosing quotes so a quoted path containing spaces can be
            ' checked.
            If vsCommandLine.EndsWith("""") AndAlso vsCommandLine.StartsWith("""") Then
                vsCommandLine = vsCommandLine.Substring(1, vsCommandLine.Length - 2)
            End If
            If Not IO.File.Exists(vsCommandLine) Then Throw New ApplicationException("File not found - " & vsCommandLine)
            msFile = vsCommandLine

        Else
            For Each lcstr In PIecesOfCommand
                If lcstr <> "" Then
                    ' Splitting into at most two parts keeps colons in the value, so FILE:C:\x.dat
                    ' yields FILE and C:\x.dat.
                    lsCommand = lcstr.Split(":".ToCharArray(), 2)
                    Select Case lsCommand(0).Trim.ToUpper
                        Case "FILE"
                            If UBound(lsCommand) > 0 Then
                                msFile = lsCommand(1)

                                ' A bare name with no folder is resolved against the executable's
                                ' folder, not the current directory.
                                If IO.Path.GetFileName(msFile) = msFile Then
                                    msFile = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & msFile
                                End If
                            Else
                                Throw New ApplicationException("Filename not provided with the /FILE switch")
                            End If

                        Case "AUTO"
                            mbAuto = True

                        Case Else
                            Throw New ApplicationException("Unknown command line switch: /" & lsCommand(0))
                    End Select

                End If
            Next
        End If

    End Sub
    ReadOnly Property Automatic() As Boolean
        Get
            Return mbAuto

        End Get
    End Property
    ReadOnly Property File() As String
        Get
            Return msFile

        End Get
    End Property

End Class
