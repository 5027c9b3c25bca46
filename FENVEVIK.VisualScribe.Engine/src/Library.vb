Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.RegLib

''' <summary>
''' A loaded library representing the contents of a vslib file
''' </summary>
'''
<Description("A loaded library representing the contents of a .vslib file") >
Public Class Library
    Inherits FileObject

    REM --- Object references/variables
    Private moLibs As Libraries                 REM - The parent container object
    Private moLibXML As System.Xml.XmlDocument  REM - Backing xml document
    Private moTemplates As ScriptTemplates      REM - Encapsulating library object
    Private moOutputMap As OutputMap
    Private moRoot As System.Xml.XmlNode        REM - Root libary node
    Private moVer As System.Xml.XmlNode         REM - Library version
    Private mbInternal As Boolean               REM - True when representing a library internal to the current project

    REM --- Object references/variables
    Private moPredefVars As VarDefinitions      REM - The predefined project properties provided by this library
    Private moHiddenTemplates As ScriptTemplates    REM - The hidden internal place holder for pre-defined project properties
    
    REM --- Constants
    Private Const LIB_VER = "1"





    Friend Function foLibraries() As Libraries
        foLibraries = moLibs
    End Function

    <Description("The document that is referencing this library")> _
    Public Function Document() As Document
        Document = moLibs.fDocument()
    End Function

    <Description("The file format version")> _
    Public ReadOnly Property FileVersion() As String
        Get
            FileVersion = moVer.Value
        End Get
    End Property

    <Description("A collection of Pre-defined Project Property definitions")> _
    Public Function PreDefinedProjectProperties() As VarDefinitions
        If moPredefVars Is Nothing Then
            Dim lo As ScriptTemplate = moHiddenTemplates.Item(".")
            If lo Is Nothing Then
                lo = moHiddenTemplates.Add("_Root")
            End If
            moPredefVars = lo.Properties()
            moPredefVars.fAddRemoveAllowed = True
        End If
        PreDefinedProjectProperties = moPredefVars

    End Function



    <Description("Returns true if this library is actually stored in the project (.vsdoc) file.")> _
    Public ReadOnly Property IsInternalLibrary() As Boolean
        Get
            IsInternalLibrary = mbInternal
        End Get
    End Property

    <Description("Returns true if objects within this library are currently required by the project")> _
    Public ReadOnly Property IsReferenced() As Boolean
        Get

            Dim lbOK As Boolean = False
            With Me.moLibs.fDocument()
                Dim lo As Element
                Dim ln As Integer
                With .Finder
                    For ln = 1 To .Item(FindObjectType.fotElement)
                        lo = .Item(FindObjectType.fotElement, ln)
                        If lo.Template().Templates().Library Is Me Then
                            lbOK = True
                            Exit For
                        End If
                    Next
                End With
            End With
            IsReferenced = lbOK
        End Get
    End Property

    <Description("The Display name (or short description) of the library")> _
    Public Property DisplayName() As String
        Get
            REM --- Render as non-visible if the library has been removed from the common libraries directory
            On Error Resume Next
            If mbInternal Then
                DisplayName = "(Project)"
            Else
                DisplayName = moRoot.Attributes.GetNamedItem("Display").Value
            End If
        End Get
        Set(ByVal Value As String)
            If Not mbInternal Then
                SetAttribute(moRoot, "Display", Value)
            End If
        End Set
    End Property

    <Description("The registered name of the library")> _
    Public Property Name() As String
        Get
            REM --- Render as non-visible if the library has been removed from the common libraries directory
            On Error Resume Next
            Name = moRoot.Attributes.GetNamedItem("RegName").Value

        End Get
        Set(ByVal Value As String)
            Dim lsLastName As String = Me.Name

            


            REM --- Register a new name for this library
            Dim loReg As New Register
            If Me.FileName = "" Then
                Throw New ApplicationException("Unable to change Reference Name - Library not yet saved")
            End If

            If Value <> lsLastName Then
                REM --- Make sure new name hasn't been taken
                Dim loOther As Library = moLibs.Item(Value)

                If loOther Is Nothing Then
                    moLibs.fRekey(lsLastName, Value)
                    SetAttribute(moRoot, "RegName", Value)

                    REM --- Remove the old reference
                    Dim loInfo As LibRegItem = loReg.GetLibraryInfo(lsLastName)
                    If Not loInfo Is Nothing Then
                        loInfo.Remove()
                    End If

                    REM --- Register the new name
                    Me.Register()

                    REM --- Update all other library references to this lib
                    pUpdateNameReferencesAllLibs(lsLastName, Value)
                Else
                    Err.Raise(vbObjectError, , "A library of the same name is already loaded")
                End If
            End If

        End Set
    End Property

    Private Sub pUpdateNameReferencesAllLibs(ByVal vsOld As String, ByVal vsNew As String)
        Dim lnLib As Integer
        For lnLib = 1 To foLibraries.Count
            Dim loLib As Library = foLibraries.Item(lnLib)
            pUpdateNameReferences(vsOld, vsNew, loLib)
        Next

        pUpdateNameReferences(vsOld, vsNew, Me.foLibraries.InternalLibrary)

    End Sub
    Private Sub pUpdateNameReferences(ByVal vsOld As String, ByVal vsNew As String, ByVal voLib As Library)
        If Not voLib Is Me Then
            Dim lnTls As Integer
            Dim loTL As ScriptTemplate
            For lnTls = 1 To voLib.Templates.Count
                loTL = voLib.Templates.Item(lnTls)
                Dim lnPP As Integer
                Dim loNode As System.Xml.XmlNode
                For lnPP = 1 To loTL.RequiredItems.PredefinedPropertyCount
                    loNode = loTL.RequiredItems.foGetRequiredPropertyNode(lnPP)
                    If GetAttribute(loNode, "LibKey") = vsOld Then
                        SetAttribute(loNode, "LibKey", vsNew)
                    End If
                Next
            Next

        End If
    End Sub

    <Description("A more lengthy description of the purpose or functionality of the library")> _
    Public Property Description() As String
        Get
            REM --- Render as non-visible if the library has been removed from the common libraries directory
            On Error Resume Next
            If mbInternal Then
                Description = "(Library internal to the current Project)"
            Else
                Description = moRoot.Attributes.GetNamedItem("Description").Value
                If Description = "" Then
                    Description = Me.Name
                End If
            End If

        End Get
        Set(ByVal Value As String)
            SetAttribute(moRoot, "Description", Value)
        End Set
    End Property

    <Description("A collection of Script Templates defined in the library")> _
    Public Function Templates() As ScriptTemplates
        Templates = moTemplates

    End Function

    <Description("Registers this library into the Visual Scribe registry file based on the library name")> _
    Public Sub Register()
        If mbInternal Then
            Err.Raise(vbObjectError, , "Unable to Register Libraries that are internal to a Project")
        End If

        If Me.FileName() = "" Then
            Err.Raise(vbObjectError, , "Unable to Register - library not yet saved to disk")
        End If
        Dim loReg As New Register()
        loReg.AddLibrary(Me.Name, Me.FileName)

    End Sub

    <Description("Returns the Output Map of the library")> _
    Public Function OutputMap() As OutputMap
        If moOutputMap Is Nothing Then
            moOutputMap = New OutputMap(AddSingleNode(moRoot, "OUTPUTMAP"), Me)
        End If
        OutputMap = moOutputMap
    End Function

    Friend Function foLibXML() As System.Xml.XmlDocument
        foLibXML = moLibXML
    End Function


    <Description("Saves the library to disk")> _
    Public Overrides Sub Save(<Description("When specified, provides the qualified file name to save to.")> Optional ByVal vsFileName As String = Nothing)
        REM --- Special case when internal to the project
        If mbInternal Then
            Me.Document.Save(vsFileName)
            Me.fSetChanged(False)
        Else

            Dim lsOldFileName As String = Me.FileName
            REM --- Generic save
            MyBase.Save(vsFileName)

            REM --- Update the registration arrangement
            If lsOldFileName <> vsFileName Then
                Me.Register()

            End If
        End If

    End Sub

    Friend Sub New()
    End Sub


    Friend Function fbInit( _
      ByVal voNode As System.Xml.XmlNode, ByVal voLibs As Libraries, _
      Optional ByVal vsFile As Object = Nothing, Optional ByVal voLibDoc As System.Xml.XmlDocument = Nothing _
    ) As Boolean
        REM --- Are we the 'native' library to the current project?
        fbInit = False

        Dim lbUpdate As Boolean = True
        Dim loNode As System.Xml.XmlNode = Nothing

        Dim loName As System.Xml.XmlNode = voNode.SelectSingleNode("@RegName")
        If loName Is Nothing Then
            Err.Raise(vbObjectError, , "Unrecognised Library format")
        End If
        If loName.Value = "." Then
            mbInternal = True
            loNode = voLibs.fDocument().fGetInternalLibrary()
            moLibXML = loNode.OwnerDocument
            moRoot = loNode.SelectSingleNode("SCRIPTLIBRARY")
        Else
            REM --- External library, so load the file
            If Not IsNothing(voLibDoc) Then
                moLibXML = voLibDoc
                Me.SetFileName(vsFile)
            ElseIf IsNothing(vsFile) Then
                moLibXML = New System.Xml.XmlDocument
                moRoot = Nothing
            Else
                REM --- Can we find it?
                Me.SetFileName(vsFile)
                If Not Utility.FileExists(FileName()) Then
                    Err.Raise(vbObjectError, , "Unable to load library '" & loName.Value & "': File not found (" & Me.FileName & ")")
                End If

                moLibXML = New System.Xml.XmlDocument
                Try
                    moLibXML = Me.LoadFile(vsFile)
                    fbInit = True
                Catch ex As System.Xml.XmlException
                    moLibXML = Nothing
                    Throw New ApplicationException("Unknown Library file format - '" & Me.FileName & "'", ex)
                Catch ex As Exception
                    moLibXML = Nothing
                    Throw New ApplicationException("Unable to Load Library '" & Me.FileName & "' - " & ex.Message, ex)
                End Try
            End If
            moRoot = moLibXML.SelectSingleNode("SCRIPTLIBRARY")
        End If
        moLibs = voLibs

        If moRoot Is Nothing Then
            REM --- Not a library file, so configure it as a library file
            If mbInternal Then
                moRoot = AddSingleNode(loNode, "SCRIPTLIBRARY")
            Else
                moRoot = moLibXML.CreateElement("SCRIPTLIBRARY")
                moLibXML.AppendChild(moRoot)
            End If
            moVer = SetAttribute(moRoot, "Version", LIB_VER)
            SetAttribute(moRoot, "RegName", loName.Value)
        Else
            moVer = moRoot.Attributes.GetNamedItem("Version")
        End If

        REM --- Check the version is compatible
        If Val(moVer.Value) > LIB_VER Then
            Throw New CouldntLoadException("The library version is incompatible with this version of Visual Scribe")
        End If

        REM --- In case of screwups, the RegName and the LibKey should match up
        REM --- However, we will assume that the LibKey parameter is 'correct',
        REM --- since it has been used to load the library.
        REM --- We will provide an info response to cover the situation where
        REM --- they don't match.
        If loName.Value <> GetAttribute(moRoot, "RegName") Then
            With Me.moLibs.fDocument()
                .fMessage("Library '" & loName.Value & "' has an internal name of '" & GetAttribute(moRoot, "RegName") & "'.  The internal name has been repaired.", FENVEVIK.VisualScribe.Engine.Document.DocMessageType.dmtWarning)
            End With
            SetAttribute(moRoot, "RegName", loName.Value)
        End If

        REM --- Now Load loading of the library components (as much as possible)
        lbUpdate = Me.pbLoad()

        REM --- Flag the library as clean (thus, a save later will not apply any changes it may encounter to the library)
        If fbInit Then
            fSetChanged(False)
        End If

        Return lbUpdate

    End Function

    Friend Sub fReload(ByVal voFromXML As System.Xml.XmlNode)
        REM --- Reload the library from the specified root
        moRoot = voFromXML
        moLibXML = moRoot.OwnerDocument
        moHiddenTemplates.fReload(AddSingleNode(moRoot, "HIDDENTEMPLATES"))
        moTemplates.fReload(AddSingleNode(moRoot, "TEMPLATES"))
        moOutputMap = Nothing
    End Sub

    Friend Function foLibraryRoot() As System.Xml.XmlNode
        foLibraryRoot = moRoot
    End Function

    Private Function pbLoad() As Boolean
        Dim lbOK As Boolean = True
        If moTemplates Is Nothing Then
            moTemplates = New ScriptTemplates(AddSingleNode(moRoot, "TEMPLATES"), Me)
            lbOK = moTemplates.fbLoadedSucessfully
            moHiddenTemplates = New InternalScriptTemplates(AddSingleNode(moRoot, "HIDDENTEMPLATES"), Me)
        End If
        Return lbOK
    End Function

    <Description("The File name of the current object")> _
    Public Overrides ReadOnly Property FileName() As String
        Get
            REM --- Special case - if internal to the project, file name is as per the project's file name
            If mbInternal Then
                FileName = Me.Document.FileName
            Else
                FileName = MyBase.FileName
            End If
        End Get
    End Property

    Protected Overrides Function SnapShot() As String
        SnapShot = moLibXML.OuterXml

    End Function

    <Description("Returns true if this object has changed since last loaded or saved")> _
    Public Overrides ReadOnly Property Changed() As Boolean
        Get
            REM --- Special case - if internal to the project, Changed status is as per the containing project
            If mbInternal Then
                Changed = Me.Document.Changed
            Else
                Changed = MyBase.Changed
            End If
        End Get
    End Property

    Protected Overrides Function SaveXML() As System.Xml.XmlDocument
        SaveXML = moLibXML

    End Function

    Protected Overrides Function Licence() As LicenceInfo
        Return Me.moLibs.fDocument.LicenceInfo
    End Function
End Class
