<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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

    ''' <summary>
    ''' Creates the object in its own application domain whose base is a fresh copy of the run folder.
    ''' </summary>
    Public Function InNewCopy(Of T As MarshalByRefObject)() As T
        Dim loSetup As New AppDomainSetup
        loSetup.ApplicationBase = NewCopy()
        Dim loDomain As AppDomain = AppDomain.CreateDomain(GetType(T).Name, Nothing, loSetup)
        Return CType(loDomain.CreateInstanceAndUnwrap(GetType(T).Assembly.FullName, GetType(T).FullName), T)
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

''' <summary>The MariaDB test database of .ci/run (tests/data/testdb.sql); VS_TEST_ODBC may point elsewhere.</summary>
Friend Module TestDatabase
    Public ReadOnly TestConnectionString As String = If(Environment.GetEnvironmentVariable("VS_TEST_ODBC"), _
        "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=vstest;Uid=vstest;Pwd=vstest;")
End Module

''' <summary>
''' The tests behind the licence run in the run folder itself, after the installer's own trial
''' path has written its licence there (once, as a user's install does).
''' </summary>
Friend Module TrialInstall

    Private mbInstalled As Boolean

    Public Sub EnsureTrialInstalled()
        If mbInstalled Then Return
        If Not IO.File.Exists(IO.Path.Combine(RunFolder, "VisualScribe.lic")) Then
            Run(RunFolder, "InstItems.exe", "/AUTO /FILE:Install.xml")
        End If
        mbInstalled = True
    End Sub

End Module

''' <summary>
''' Runs engine code in a fresh copy of the run folder (its own application domain), where no
''' licence file and no register exist yet.
''' </summary>
Public Class InFreshCopy
    Inherits MarshalByRefObject

    Public Shared Function Create() As InFreshCopy
        Return InNewCopy(Of InFreshCopy)()
    End Function

    Public Function NewDocumentError() As String
        Try
            Dim loDoc As New FENVEVIK.VisualScribe.Engine.Document
            Return ""
        Catch ex As Exception
            Return ex.GetType.Name
        End Try
    End Function

    Public Function RegisterAndReadBack(ByVal vsKey As String, ByVal vsFile As String) As String
        Call New FENVEVIK.VisualScribe.RegLib.Register().AddLibrary(vsKey, vsFile)
        Return New FENVEVIK.VisualScribe.RegLib.Register().GetLibraryInfo(vsKey).Path
    End Function

End Class

Friend Module Generation

    ''' <summary>
    ''' The text of output 1 when the element generates, or the script error behind "ERROR: ".
    ''' </summary>
    Public Function GeneratedText(ByVal voDoc As FENVEVIK.VisualScribe.Engine.Document, ByVal voElement As FENVEVIK.VisualScribe.Engine.Element) As String
        Dim lcolElements As New Collection
        lcolElements.Add(voElement)
        Dim loResult As FENVEVIK.VisualScribe.Engine.GenerateResult = voDoc.Generate(lcolElements)
        If loResult.ScriptError IsNot Nothing Then Return "ERROR: " & loResult.ScriptError.ErrorString
        Return loResult.Script(1).Script
    End Function

End Module

''' <summary>
''' Real pointer input on the test display (the X test extension), sent from a thread of its own
''' while the window's thread handles it: a drag and a shown menu each run a loop of their own.
''' </summary>
Friend Module XInput
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal voName As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal voDisplay As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal voDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ByVal voDisplay As IntPtr, ByVal vnScreen As Integer, ByVal vnX As Integer, ByVal vnY As Integer, ByVal vnDelay As ULong) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ByVal voDisplay As IntPtr, ByVal vnButton As Integer, ByVal vnPress As Integer, ByVal vnDelay As ULong) As Integer

    ''' <summary>Runs the input on its own thread and lets this thread handle it until it is done.</summary>
    Public Sub Send(ByVal voInput As Threading.ThreadStart)
        Dim loThread As New Threading.Thread(voInput)
        loThread.Start()
        Do While loThread.IsAlive
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Presses the button (1 left, 3 right) at the first point, moves through the others and lets go.</summary>
    Public Sub Press(ByVal vnButton As Integer, ByVal ParamArray voPath() As Point)
        Dim loDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        For lnAt As Integer = 0 To voPath.Length
            If lnAt < voPath.Length Then XTestFakeMotionEvent(loDisplay, -1, voPath(lnAt).X, voPath(lnAt).Y, 0)
            If lnAt = 0 Or lnAt = voPath.Length Then XTestFakeButtonEvent(loDisplay, vnButton, If(lnAt = 0, 1, 0), 0)
            XFlush(loDisplay)
            Threading.Thread.Sleep(400)
        Next
        XCloseDisplay(loDisplay)
    End Sub
End Module
