Option Compare Text
Module modInstItems


    ''' <summary>
    ''' An empty command line quits silently, /AUTO runs clsProcessAuto without a form, and anything
    ''' else opens the manual dialog. Every exception ends in a message box.
    ''' </summary>
    Sub Main()
        Try
            ' Adds a subfolder to the assembly search path at the start of Main.
            AppDomain.CurrentDomain.AppendPrivatePath("Visual Scribe Components")
            Dim lsCommand As String
            lsCommand = Trim(Command())

            Dim loCommand As CommandLine
            If lsCommand = "" Then
                Exit Sub
            End If

            loCommand = New CommandLine(lsCommand)

            ' Switches without /FILE, such as /AUTO alone, leave File empty and end here.
            If loCommand.File = "" Then Exit Sub

            ' This check is needed because CommandLine checks existence only for a bare path, not
            ' for the /FILE switch.
            If Not IO.File.Exists(loCommand.File) Then
                Throw New ApplicationException("The file " & loCommand.File & " does not exist")
            End If

            Dim loProcess As clsProcess
            loProcess = New clsProcess(loCommand)

            If loCommand.Automatic Then
                Dim loAuto As New clsProcessAuto(loProcess)
                loAuto.Process()
            Else
                Dim loInst As frmManualInstall
                loInst = New frmManualInstall
                loInst.ProcessManual(loProcess)

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub



End Module
