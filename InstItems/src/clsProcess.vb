' Reads an installation XML file named by the command-line options and installs what it lists:
' libraries, extensions, a trial licence file and licence keys, all found relative to the
' executable's folder. The constructor loads the document once and keeps its root element, which
' every method then queries by path. The library, extension and licence-file steps act only when
' the Automatic option is set, while GetLicenceKeys and InstallLicenceKeys do not check it.
' Progress goes out through the Status event, and the collection from GetLicenceKeys is meant to
' be passed straight to InstallLicenceKeys.
Imports System.Xml
Imports FENVEVIK.VisualScribe

Class clsProcess

    ' Class variables
    Public Event Status(ByVal sender As Object, ByVal e As ProcessStatusArgs)
    ''' <summary>
    ''' Supplies the File path to load and the Automatic flag that gates the install steps.
    ''' </summary>
    Private moOptions As CommandLine
    ''' <summary>
    ''' Document element of the loaded file, set once in the constructor and shared by every install
    ''' method as the base for their XPath queries.
    ''' </summary>
    Private moRoot As XmlNode

#Region "Construction/Destruction"

    '    Input : voOptions - the command line options
    '   Effect : create a new clsProcess class
    Public Sub New(ByVal voOptions As CommandLine)
        moOptions = voOptions
        ' Loading happens during construction, so a missing or unreadable file makes New throw and
        ' no instance is created.
        moRoot = poGetInstallData()
    End Sub
#End Region

#Region "Options loading"

    '   Effect : Load the installation XML data
    Private Function poGetInstallData() As XmlNode

        Dim loXMLDoc As XmlDocument

        loXMLDoc = New XmlDocument
        Try
            loXMLDoc.Load(moOptions.File)
        Catch loErr As Exception
            ' Any load failure, including malformed XML, is reported with this "not found"
            ' message; the real cause is kept as the InnerException.
            Throw New ApplicationException("Auto Installation Component File not found", loErr)
        End Try

        Return loXMLDoc.DocumentElement

    End Function

#End Region

#Region "Installation Processes"

    '   Effect : Installs all the libraries listed in the Auto File
    Public Sub InstallLibraries()

        Dim loLib As XmlNode
        Dim loLibNodes As XmlNodeList
        Dim lrRegLib As FENVEVIK.VisualScribe.RegLib.Register
        Dim loNode As XmlNode
        Dim lsFileName As String
        Dim lsRegName As String

        If moOptions.Automatic Then

            loLibNodes = moRoot.SelectNodes("LIBRARIES/LIBRARY")

            lrRegLib = New FENVEVIK.VisualScribe.RegLib.Register

            For Each loLib In loLibNodes
                loNode = loLib.SelectSingleNode("@Filename")
                If loNode IsNot Nothing Then
                    ' The Filename attribute is appended to the executable's folder, so "A.dll"
                    ' becomes "<exe folder>\A.dll".
                    lsFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & loNode.Value
                    ' The status is raised before the existence check, so a message still appears
                    ' for a file that is then silently skipped.
                    pStatus("Registering Visual Scribe Library " & System.IO.Path.GetFileName(lsFileName))
                    If System.IO.File.Exists(lsFileName) Then
                        ' Cleared on each pass so that if GetLibFileRegName throws, AddLibrary
                        ' gets an empty name rather than the previous library's name.
                        lsRegName = ""
                        Try
                            lsRegName = FENVEVIK.VisualScribe.Engine.Libraries.GetLibFileRegName(lsFileName)
                        Catch ex As Exception
                        End Try
                        lrRegLib.AddLibrary(lsRegName, lsFileName)
                    End If
                End If
            Next
        End If

    End Sub

    '    Input : vsMessage - the message
    '   Effect : Fires the status event handler
    Private Sub pStatus(ByVal vsMessage As String)

        ' Raised synchronously, so every handler finishes before the install step continues.
        RaiseEvent Status(Me, New ProcessStatusArgs(vsMessage))

    End Sub

    '  Effect : Installs extensions listed in the Auto file
    Public Sub InstallExtensions()

        Dim loExt As XmlNode
        Dim loExtNodes As XmlNodeList
        Dim loStartInfo As Process
        Dim lsProcess As String
        Dim loNode As XmlNode
        Dim lsFileName As String

        If moOptions.Automatic Then

            loExtNodes = moRoot.SelectNodes("EXTENSIONS/EXTENSION")

            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            ' Get extension manager path
            lsProcess = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "ExtensionManager.exe")
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            If Not (System.IO.File.Exists(lsProcess)) Then
                ' This check comes before the node count is looked at, so a missing manager aborts
                ' even when no extensions are listed.
                Throw New ApplicationException("Extension Manager (ExtensionMananger.exe) not found")
            End If

            ' Reset extensions

            If loExtNodes.Count > 0 Then
                pStatus("Checking existing extensions...")
                ' The reset runs once, only if at least one extension is listed, and is waited on
                ' so it completes before any registration starts.
                loStartInfo = Process.Start(lsProcess, "/R /A")
                loStartInfo.WaitForExit()
            End If

            For Each loExt In loExtNodes
                loNode = loExt.SelectSingleNode("@Filename")
                If loNode IsNot Nothing Then
                    ' Extensions are looked up in the components subfolder, unlike libraries,
                    ' which sit beside the executable.
                    lsFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Visual Scribe Components\" & loNode.Value
                    pStatus("Registering Visual Scribe Extension File " & System.IO.Path.GetFileName(lsFileName))
                    If System.IO.File.Exists(lsFileName) Then
                        ' The path is quoted so that a path with spaces stays one argument, and
                        ' each call is waited on so registrations run one at a time in list order.
                        loStartInfo = Process.Start(lsProcess, "/A /FILE:""" & lsFileName & """")
                        loStartInfo.WaitForExit()
                    End If
                End If
            Next

        End If

    End Sub


    ' Effect : install the licence file
    Public Sub InstallLicenseFile()

        Dim loLicNode As XmlNode
        Dim lsTrial As String
        Dim lsLength As String
        Dim lrLicence As Licence
        Dim loLicenceInfo As LicenceInfo
        Dim lsFileName As String
        Dim llstItems As Boolean

        If moOptions.Automatic Then

            loLicNode = moRoot.SelectSingleNode("LICENCE")

            If loLicNode IsNot Nothing Then
                lsTrial = modXML.GetAttribute(loLicNode, "Trial")
                lsLength = modXML.GetAttribute(loLicNode, "Length")

                loLicenceInfo = Nothing

                ' Val turns a missing or non-numeric Length into 0, so "45" and "" both become 21,
                ' "14" is kept and a negative value passes through unchanged.
                If Val(lsLength) > 30 Or Val(lsLength) = 0 Then
                    lsLength = CStr(21)
                End If

                pStatus("Generating Licence file...")
                ' Any non-zero Trial value, such as "1", creates trial info. Otherwise
                ' loLicenceInfo stays Nothing and no file is written.
                If Val(lsTrial) Then
                    loLicenceInfo = _
                        New LicenceInfo(LicenceInfo.Mode.TrialVersion Or LicenceInfo.Mode.EditLibraries, 0, Now(), CInt(Val(lsLength)))
                End If

                If loLicenceInfo IsNot Nothing Then
                    lsFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\VisualScribe.lic"
                    llstItems = True

                    ' An existing licence file is never replaced.
                    If Not System.IO.File.Exists(lsFileName) Then
                        Dim lrType As System.Type
                        Dim loStream As System.IO.FileStream

                        lrType = GetType(FENVEVIK.VisualScribe.Engine.Document)
                        loStream = New System.IO.FileStream(lsFileName, IO.FileMode.Create)

                        ' The licence is stamped with the major and minor version of the assembly
                        ' that holds Document. CByte throws OverflowException if either exceeds
                        ' 255.
                        With lrType.Assembly.GetName.Version
                            lrLicence = New Licence(loLicenceInfo, CByte(.Major), CByte(.Minor))
                        End With

                        lrLicence.WriteToDisk(loStream)
                    End If

                End If
            End If

        End If

    End Sub

    ' Ouput : Collection of clsLicenceKeyInfo (KEY class)
    ' Effect : Get licence file keys. Needs to be mixed with library information for install
    Public Function GetLicenceKeys() As Collection
        Dim loKeyNodes As XmlNodeList
        Dim loKeyNode As XmlNode
        Dim lsAssembly As String
        Dim loKeyInfo As clsLicenceKeyInfo
        Dim loAssembly As System.Reflection.Assembly
        Dim loProcessor As FENVEVIK.VisualScribe.Engine.LicenceKeyProcessor
        Dim lsFileName As String

        loKeyNodes = moRoot.SelectNodes("LICENCEKEYS/KEY")
        GetLicenceKeys = New Collection

        ' Any exception while reading a KEY node is swallowed below, and only that key is dropped
        ' from the result.
        For Each loKeyNode In loKeyNodes
            Try
                loKeyInfo = New clsLicenceKeyInfo

                loKeyInfo.Action = modXML.GetAttribute(loKeyNode, "Action")
                lsAssembly = modXML.GetAttribute(loKeyNode, "Assembly")

                ' The assembly is looked for beside the executable first and then in the
                ' components subfolder.
                lsFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & lsAssembly
                If Not System.IO.File.Exists(lsFileName) Then
                    lsFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Visual Scribe Components\" & lsAssembly
                End If

                If System.IO.File.Exists(lsFileName) Then
                    loAssembly = System.Reflection.Assembly.LoadFrom(lsFileName)
                    loKeyInfo.DLL = loAssembly
                    ' Only the first LicenceKeyProcessor attribute is used. An assembly without
                    ' one throws on index 0, which is caught, and the key is skipped.
                    loProcessor = CType(loAssembly.GetCustomAttributes(GetType(FENVEVIK.VisualScribe.Engine.LicenceKeyProcessor), True)(0), FENVEVIK.VisualScribe.Engine.LicenceKeyProcessor)
                    loKeyInfo.KeyProcessor = loProcessor
                    loKeyInfo.Key = modXML.GetAttribute(loKeyNode, "Key")

                    ' An entry is added only after DLL and KeyProcessor are both set, which
                    ' InstallLicenceKeys relies on when it dereferences them.
                    GetLicenceKeys.Add(loKeyInfo)
                End If
            Catch ex As Exception

            End Try
        Next

    End Function

    ' Input : key information
    ' Effect : install new licence keys
    Public Sub InstallLicenceKeys(ByVal vcolKeys As Collection)

        Dim loKeyInfo As clsLicenceKeyInfo

        For Each loKeyInfo In vcolKeys
            pStatus("Installing Licence key for " & System.IO.Path.GetFileName(loKeyInfo.DLL.Location) & "...")
            ' Keys are applied in collection order, which follows the order of the KEY nodes in
            ' the file.
            loKeyInfo.KeyProcessor.SetNewLicence(loKeyInfo.Key)
        Next

    End Sub
#End Region

End Class

''' <summary>
''' Holds one KEY entry from the installation file together with its loaded assembly and that
''' assembly's key processor.
''' </summary>
Class clsLicenceKeyInfo

    ' Class variables
    Public Key As String
    ''' <summary>
    ''' Assembly loaded from the resolved file; its Location supplies the name shown in status
    ''' messages.
    ''' </summary>
    Public DLL As Reflection.Assembly
    Public Action As String
    ''' <summary>
    ''' Attribute instance read from DLL, whose SetNewLicence receives Key.
    ''' </summary>
    Public KeyProcessor As Engine.LicenceKeyProcessor

End Class
