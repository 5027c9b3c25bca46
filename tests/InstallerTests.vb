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
