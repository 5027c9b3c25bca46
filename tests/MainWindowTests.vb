Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The main window's own jobs (frmMain): closing asks to save, File Open, Save under the trial,
''' the progress bar while generating and the Send Result To ticks, each used in a running main
''' window through ProgramSession (ProgramJobsTests.vb).
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub Closing_WithUnsavedChanges_AsksOnce_AndCancelKeepsTheWindow()
        Assert.Equal("asked: (Untitled)|kept: True True False", ProgramSession.Run("Closing"))
    End Sub

    <Fact>
    Public Sub Open_GivesTheShippedProject_AndSaveAsUnderTheTrialIsRefusedWritingNoFile()
        Assert.Equal("opened: Sample.vsdoc Greeter,Sampler,Team|This evaluation version does not allow saving.  To enable saving you need a licenced version of Visual Scribe.|written: False", _
                     ProgramSession.Run("Files"))
    End Sub

    <Fact>
    Public Sub GeneratingChosenElements_ShowsEachPercentGeneratedInTheProgressBar()
        Assert.Equal("50=50|100=100", ProgramSession.Run("Progress"))
    End Sub

    <Fact>
    Public Sub SendResultTo_TicksTheChosenItemWhenItOpens()
        Assert.Equal("Standard Script Viewer=True", ProgramSession.Run("SendTo"))
    End Sub

End Class

Partial Public Class ProgramSession

    ''' <summary>Closing the window with an unsaved project asks once; Cancel keeps both.</summary>
    Public Sub pClosing()
        Do_(Sub() moMain.Close())
        Do_(Sub()
                See("asked: " & CType(G(W("frmSaveAll"), "lstSave"), CheckedListBox).Items(0).ToString)
                Answer("Cancel")
            End Sub)
        Do_(Sub() See("kept: " & moMain.Visible & " " & (G(moMain, "mfrmRootElement") IsNot Nothing) & " " & Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal AndAlso f.Visible AndAlso f IsNot moMain)))
        Do_(Sub() moMain.Close())
        Do_(Sub() Answer("No"))
        Do_(Sub() See("asked again"))
    End Sub

    ''' <summary>File > Open of the shipped project (the new one is not saved), then File > Save
    ''' As, which the trial licence refuses.</summary>
    Public Sub pFiles()
        Dim lsSaved As String = IO.Path.Combine(IO.Path.GetTempPath(), "vs-saved-" & Guid.NewGuid.ToString("N") & ".vsdoc")
        Do_(Sub() pFileDialog("mnuFileOpen", "dlgOpen", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.vsdoc")))
        Do_(Sub() Answer("No"))
        Do_(Sub()
                Dim loArea As Elements = Doc.DocumentElement.SubElements("")
                See("opened: " & IO.Path.GetFileName(Doc.FileName) & " " & String.Join(",", Enumerable.Range(1, loArea.Count).Select(Function(i) loArea.Item(i).Name)))
            End Sub)
        Do_(Sub() pFileDialog("mnuFileSaveAs", "dlgSave", lsSaved))
        Do_(Sub()
                See(CType(G(W("frmPurchasePrompt"), "lblMes"), Label).Text)
                Answer("Close")
            End Sub)
        Do_(Sub() See("written: " & IO.File.Exists(lsSaved)))
    End Sub

    ''' <summary>Clicks the menu item; once its file dialog (Mono's) is up, types the file name there
    ''' and presses Open / Save.</summary>
    Private Sub pFileDialog(ByVal vsMenu As String, ByVal vsDialog As String, ByVal vsFile As String)
        Dim loDialog As Object = G(moMain, vsDialog)
        moMain.BeginInvoke(New MethodInvoker(Sub()
                                                 CType(G(loDialog, "fileNameComboBox"), ComboBox).Text = vsFile
                                                 CType(G(loDialog, "openSaveButton"), Button).PerformClick()
                                             End Sub))
        Click(moMain, vsMenu)
    End Sub

    ''' <summary>Generate Script on two chosen elements; the bar shows each percent reported.</summary>
    Public Sub pProgress()
        Do_(Sub()
                Dim loArea As Form = W("frmElements")
                Dim loFirst As Element = Drop(Hello, 60)
                Dim loSecond As Element = Drop(Hello, 160)
                Dim loSelection As Object = G(loArea, "moSelection")
                C(loSelection, "Clear")
                C(loSelection, "Add", loFirst)
                C(loSelection, "Add", loSecond)
                AddHandler Doc.PercentGenerated, Sub(s, e) See(CType(G(moMain, "prgGen"), ProgressBar).Value & "=" & e.PercentDone)
                Click(loArea, "mnuElemGenerate")
            End Sub)
    End Sub

    ''' <summary>The Send Result To item chosen is the one ticked when the menu opens.</summary>
    Public Sub pSendTo()
        Do_(Sub()
                Dim loSendTo As MenuItem = CType(G(moMain, "mnuGenSendTo"), MenuItem)
                loSendTo.MenuItems(0).PerformClick()
                For Each loItem As MenuItem In loSendTo.MenuItems
                    loItem.Checked = False
                Next
                C(loSendTo, "OnPopup", EventArgs.Empty)
                See(String.Join(",", loSendTo.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text & "=" & m.Checked)))
            End Sub)
    End Sub

End Class
