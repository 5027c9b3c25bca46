Imports System.Runtime.InteropServices

''' <summary>
''' The program's start (launcher, StartUp, main window), run as a user runs it.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_WithProjectFile_OpensItInTheMainWindow()
        TrialInstall.EnsureTrialInstalled()
        Dim lsSettings As String = IO.Path.Combine(RunFolder, "VisualScribeConfig.xml")
        Dim lsKept As String = If(IO.File.Exists(lsSettings), IO.File.ReadAllText(lsSettings), Nothing)
        ' As a user who has ticked "don't show again" on the trial and welcome screens.
        IO.File.WriteAllText(lsSettings, "<clsAppSettings><ShowRegTrialScreen>false</ShowRegTrialScreen>" & _
                             "<ShowVideoPromptOnStartup>false</ShowVideoPromptOnStartup></clsAppSettings>")
        Dim loInfo As New ProcessStartInfo(IO.Path.Combine(RunFolder, "VisualScribe.exe"), "Sample.vsdoc")
        loInfo.WorkingDirectory = RunFolder
        loInfo.UseShellExecute = False
        Dim loProc As Process = Process.Start(loInfo)
        Try
            Assert.True(X11Windows.WaitFor(Function(s) s.StartsWith("Sample.vsdoc - Visual Scribe")), _
                        "no main window titled with the project: " & String.Join(" | ", X11Windows.Names()))
        Finally
            loProc.Kill()
            loProc.WaitForExit(10000)
            If lsKept Is Nothing Then IO.File.Delete(lsSettings) Else IO.File.WriteAllText(lsSettings, lsKept)
        End Try
    End Sub

    <Fact>
    Public Sub Start_WithoutLicence_ReportsTheRefusal_AndKeepsTheWindow()
        Dim lsSeen As String = LauncherInFreshCopy.Create().StartAndReadMessages()
        Assert.Contains("Licence File not found", lsSeen)
    End Sub

End Class

''' <summary>
''' Runs the launcher's Main in a fresh copy of the run folder (no licence there) and, once the
''' refusal dialog is up over the main window, reads the main window's message list and closes both.
''' </summary>
Public Class LauncherInFreshCopy
    Inherits MarshalByRefObject

    Public Shared Function Create() As LauncherInFreshCopy
        Return InNewCopy(Of LauncherInFreshCopy)()
    End Function

    Public Function StartAndReadMessages() As String
        Dim lsSeen As String = "(main window with a dialog never seen)"
        Dim lnTicks As Integer = 0
        Dim loTimer As New System.Windows.Forms.Timer
        loTimer.Interval = 500
        AddHandler loTimer.Tick, Sub()
                                     lnTicks += 1
                                     Dim loForms As Form() = Application.OpenForms.Cast(Of Form).ToArray()
                                     Dim loMain As Form = loForms.FirstOrDefault(Function(f) f.GetType.Name = "frmMain")
                                     Dim loDialog As Form = loForms.FirstOrDefault(Function(f) f.Modal AndAlso f IsNot loMain AndAlso f.GetType.Name <> "frmSplash")
                                     If loMain Is Nothing OrElse (loDialog Is Nothing AndAlso lnTicks < 120) Then Return
                                     loTimer.Stop()
                                     Dim loList As TreeView = CType(loMain.GetType.GetProperty("trvMessages", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(loMain), TreeView)
                                     lsSeen = String.Join(" | ", loList.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)) & _
                                              " (main window visible: " & loMain.Visible & ")"
                                     If loDialog IsNot Nothing Then loDialog.Close()
                                     loMain.BeginInvoke(New MethodInvoker(AddressOf loMain.Close))
                                 End Sub
        loTimer.Start()
        Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VisualScribe.exe")).EntryPoint.Invoke(Nothing, Nothing)
        Return lsSeen
    End Function

End Class

''' <summary>
''' The names of all windows on the X display the tests run on (a form's title, a label's text).
''' </summary>
Friend Module X11Windows

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal vpName As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal vpDisplay As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal vpDisplay As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal vpDisplay As IntPtr, ByVal vpWindow As IntPtr, ByRef rpRoot As IntPtr, _
                                                          ByRef rpParent As IntPtr, ByRef rpChildren As IntPtr, ByRef rnCount As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal vpDisplay As IntPtr, ByVal vpWindow As IntPtr, ByRef rpName As IntPtr) As Integer

    Public Function Names() As List(Of String)
        Dim loNames As New List(Of String)
        Dim lpDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        pCollect(lpDisplay, XDefaultRootWindow(lpDisplay), loNames)
        XCloseDisplay(lpDisplay)
        Return loNames
    End Function

    Private Sub pCollect(ByVal vpDisplay As IntPtr, ByVal vpWindow As IntPtr, ByVal voNames As List(Of String))
        Dim lpRoot, lpParent, lpChildren, lpName As IntPtr
        Dim lnCount As Integer
        If XFetchName(vpDisplay, vpWindow, lpName) <> 0 AndAlso lpName <> IntPtr.Zero Then voNames.Add(Marshal.PtrToStringAnsi(lpName))
        If XQueryTree(vpDisplay, vpWindow, lpRoot, lpParent, lpChildren, lnCount) = 0 Then Return
        For i As Integer = 0 To lnCount - 1
            pCollect(vpDisplay, Marshal.ReadIntPtr(lpChildren, i * IntPtr.Size), voNames)
        Next
    End Sub

    Public Function WaitFor(ByVal voMatch As Func(Of String, Boolean)) As Boolean
        For i As Integer = 1 To 120
            If Names().Any(voMatch) Then Return True
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function

End Module
