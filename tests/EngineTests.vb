Imports FENVEVIK.VisualScribe.Engine

Public Class EngineTests

    <Fact>
    Public Sub NewDocument_WithoutLicenceFile_IsRefused()
        Assert.Equal("BadLicenceException", InFreshCopy.Create().NewDocumentError())
    End Sub

    <Fact>
    Public Sub RegLib_RegistersLibrary_AndReadsItBack()
        Assert.Equal("/libs/Mine.vslib", InFreshCopy.Create().RegisterAndReadBack("Mine", "/libs/Mine.vslib"))
    End Sub

    <Fact>
    Public Sub ExtensionRegister_SavesAndReloads_ParserAndTemplateType()
        Dim lsFile As String = IO.Path.GetTempFileName()
        Dim loTemplateType As Type = GetType(Document).Assembly.GetType("FENVEVIK.VisualScribe.Engine.clsRootTemplate", True)
        Dim loExts As New ExtensionLoader(lsFile & ".xml")
        loExts.Add(New ParserExtension(GetType(clsParserMe)), False)
        loExts.Add(New TemplateExtension(loTemplateType), False)
        loExts.Save()

        Dim loRead As New ExtensionLoader(lsFile & ".xml")
        Assert.Equal(2, loRead.Count)
        Assert.IsType(Of ParserExtension)(loRead(0))
        Assert.IsType(Of clsParserMe)(loRead(0).GetInstance())
        Assert.IsType(Of TemplateExtension)(loRead(1))
        Assert.IsType(loTemplateType, loRead(1).GetInstance())
    End Sub

    <Fact>
    Public Sub CustomProperty_KeyedSubItem_TakesAnApostropheInItsKey()
        EnsureTrialInstalled()
        Dim loDoc As New Document
        loDoc.InitNew("")
        Dim loConfig As CustomProperty = loDoc.CustomProperties.SubItem("POSTPROCESSORSCONFIG")
        loConfig.SubItem("POSTPROCESSOR", "Default Viewer").Value = "x"
        loConfig.SubItem("POSTPROCESSOR", "Ann's Viewer").Value = "on"
        Assert.Equal("on", loConfig.SubItem("POSTPROCESSOR", "Ann's Viewer").Value)
    End Sub

End Class
