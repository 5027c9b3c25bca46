''' <summary>
''' Runs the programs of the run folder as a user does, in a fresh copy of that folder.
''' </summary>
Friend Module RunFolderCopy

    Public ReadOnly Property RunFolder() As String
        Get
            Return IO.Path.GetDirectoryName(New Uri(GetType(RunFolderCopy).Assembly.CodeBase).LocalPath)
        End Get
    End Property

    Public Function NewCopy() As String
        Dim lsDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "vs-run-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(lsDir)
        For Each lsFile As String In IO.Directory.GetFiles(RunFolder)
            If {".exe", ".dll", ".config", ".xml", ".vslib"}.Contains(IO.Path.GetExtension(lsFile).ToLower) Then
                IO.File.Copy(lsFile, IO.Path.Combine(lsDir, IO.Path.GetFileName(lsFile)))
            End If
        Next
        For Each lsMade As String In {"Libraries.xml", "Extensions.xml"}
            IO.File.Delete(IO.Path.Combine(lsDir, lsMade))
        Next
        Return lsDir
    End Function

    Public Sub Run(ByVal vsDir As String, ByVal vsExe As String, ByVal vsArgs As String)
        Dim loInfo As New ProcessStartInfo(IO.Path.Combine(vsDir, vsExe), vsArgs)
        loInfo.WorkingDirectory = vsDir
        loInfo.UseShellExecute = False
        Using loProc As Process = Process.Start(loInfo)
            If Not loProc.WaitForExit(120000) Then
                loProc.Kill()
                Throw New TimeoutException(vsExe & " " & vsArgs & " did not finish")
            End If
        End Using
    End Sub

End Module

Public Class InstallerTests

    <Fact>
    Public Sub AutoInstall_WritesTrialLicence_RegistersLibrary_RunsExtensionManager()
        Dim lsDir As String = NewCopy()
        Run(lsDir, "InstItems.exe", "/AUTO /FILE:Install.xml")

        Assert.True(New IO.FileInfo(IO.Path.Combine(lsDir, "VisualScribe.lic")).Length > 0)
        Dim loLibs As New Xml.XmlDocument
        loLibs.Load(IO.Path.Combine(lsDir, "Libraries.xml"))
        Dim loLib As Xml.XmlNode = loLibs.SelectSingleNode("LIBRARIES/LIB[@Key='Sample']")
        Assert.NotNull(loLib)
        Assert.EndsWith("Sample.vslib", loLib.Attributes("Path").Value)
        Assert.True(IO.File.Exists(IO.Path.Combine(lsDir, "Extensions.xml")))
    End Sub

    <Fact>
    Public Sub CommandLine_UnknownSwitch_IsReported()
        Dim loType As Type = Reflection.Assembly.LoadFrom(IO.Path.Combine(RunFolder, "InstItems.exe")).GetType("InstItems.CommandLine", True)
        Dim loEx = Assert.Throws(Of Reflection.TargetInvocationException)(Function() Activator.CreateInstance(loType, "/AUTO /BOGUS"))
        Assert.Equal("Unknown command line switch: /BOGUS", loEx.InnerException.Message)
    End Sub

End Class
