Public Class ExtensionManagerTests

    ''' <summary>
    ''' The engine file holds parser classes (clsParserMe) and serves as the plug-in file.
    ''' </summary>
    Private Function RegisterEngineFile(ByVal vsDir As String) As FENVEVIK.VisualScribe.Engine.ExtensionLoader
        Run(vsDir, "ExtensionManager.exe", "/A /FILE:""" & IO.Path.Combine(vsDir, "FENVEVIK.VisualScribe.Engine.dll") & """")
        Return New FENVEVIK.VisualScribe.Engine.ExtensionLoader(IO.Path.Combine(vsDir, "Extensions.xml"))
    End Function

    <Fact>
    Public Sub AddFile_SavesParserTypes_AndReloads()
        Dim loExts As FENVEVIK.VisualScribe.Engine.ExtensionLoader = RegisterEngineFile(NewCopy())

        Dim loMe As FENVEVIK.VisualScribe.Engine.Extension = loExts.Cast(Of FENVEVIK.VisualScribe.Engine.Extension).Single(Function(e) e.ToString = GetType(FENVEVIK.VisualScribe.Engine.clsParserMe).FullName)
        Assert.IsType(Of FENVEVIK.VisualScribe.Engine.ParserExtension)(loMe)
        Assert.True(loMe.Saved)
        Assert.IsType(Of FENVEVIK.VisualScribe.Engine.clsParserMe)(loMe.GetInstance())
    End Sub

    <Fact>
    Public Sub ClearInvalid_DropsBrokenEntry_KeepsGoodOnes()
        Dim lsDir As String = NewCopy()
        Dim lnGood As Integer = RegisterEngineFile(lsDir).Count
        Dim lsFile As String = IO.Path.Combine(lsDir, "Extensions.xml")
        Dim loXML As New Xml.XmlDocument
        loXML.Load(lsFile)
        Dim loBroken As Xml.XmlElement = loXML.CreateElement("PARSER")
        loBroken.SetAttribute("Type", "Missing.Parser")
        loBroken.SetAttribute("Assembly", "Missing")
        loXML.DocumentElement.AppendChild(loBroken)
        loXML.Save(lsFile)

        Run(lsDir, "ExtensionManager.exe", "/R /A")

        Dim loExts As New FENVEVIK.VisualScribe.Engine.ExtensionLoader(lsFile)
        Assert.Equal(lnGood, loExts.Count)
        Assert.DoesNotContain(loExts.Cast(Of FENVEVIK.VisualScribe.Engine.Extension), Function(e) e.ToString = "Missing.Parser")
    End Sub

End Class
