' Holds one project as an XML document rooted at SCRIPTPROJECT, with internal-library, libraries,
' root-element and custom-property sections, and drives script generation over it. InitNew and
' InitOpen run in a fixed order. pClearOut makes a fresh finder and fresh caches, and pInit
' registers parser and template-type extensions into that finder and builds the parser child-token
' table. pLoadXML then builds the libraries before the root element, because the root takes its
' template from the internal library. Generate clears caches before and after a run and sets the
' generating and cancelled flags that engine classes read. Option Compare Text makes string
' comparisons here, including Select Case tokens, case-insensitive.
Option Compare Text
Option Explicit On

Imports System.ComponentModel

'-- Represents a Visual Scribe Project
'-- The Entry component into the Visual Scribe Engine.

<Description("The Entry component into the Visual Scribe Engine.  Represents a Visual Scribe Project.")> _
Partial Public Class Document
    Inherits FileObject

    'Public Structures, Types and Enums

    <Description("Indicates the type of message during a StatusMessage Event")> _
    Public Enum DocMessageType
        <Description("An information-only message")> _
        dmtInfo = 1
        <Description("A warning message")> _
        dmtWarning = 2
        <Description("An error message")> _
        dmtError = 3
    End Enum

    'Private types, enums & constants

    Private Const FILE_ROOT As String = "SCRIPTPROJECT"
    Private Const FILE_VER As Short = 1

    'Property Variables

    Private moXML As Xml.XmlDocument

    ''' <summary>
    ''' Filled lazily from the internal library by the OutputMap property; fReLoad resets it.
    ''' </summary>
    Private moOutputMap As OutputMap
    Private moLibraries As Libraries
    Private moCustom As CustomProperty

    'Private Variables
    Private moTemplate As TemplateTypeBaseClass
    Private moRootElement As RootElement

    Private moRootTemplate As ScriptTemplate

    ''' <summary>
    ''' Registry of extensions and project items; it is kept across fReLoad but replaced by
    ''' pClearOut.
    ''' </summary>
    Private moFinder As FindObject
    Private moIntLibXML As Xml.XmlNode

    ''' <summary>
    ''' True only while Generate runs; CancelGeneration has no effect while it is False.
    ''' </summary>
    Private mbGenerating As Boolean = False
    Private mbGenerationCancelled As Boolean = False

    ''' <summary>
    ''' TickCount taken at the start of Generate, read by fMillisecondsSinceStart.
    ''' </summary>
    Private mnClockStart As Int32

    Private mcolBuiltInParser As New clsCollection
    ''' <summary>
    ''' Maps a parser's native type plus a function path to its parent path; built by
    ''' pGetAllTokensWithChildren.
    ''' </summary>
    Private mcolTokensWithChildren As Collection

    ''' <summary>
    ''' Cached node objects keyed Element.Key/VarDefinition.Key/item key; fReLoad can install a
    ''' collection carried over from before.
    ''' </summary>
    Private mcolNodeObjectCache As New clsCollection

    Private moLicense As LicenceInfo

    Private mbDocExists As Boolean
    Private mnFileVer As Short

    <Description("Fired after a certain percentage of Output Script has been generated")> _
    Public Event PercentGenerated(ByVal sender As Object, ByVal e As PercentDoneArgs)

    <Description("Fired to provide information or error status messages during certain processes")> _
    Public Event StatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)

    ''' <summary>
    ''' Routes through the overridable OnStatusMessage, so an override in a subclass also sees
    ''' messages raised by engine classes.
    ''' </summary>
    Friend Sub fMessage(ByVal vsMessage As String, ByVal vnType As DocMessageType)
        '-- Allows friends to fire the StatusMessage event without having to raise it themselves - Bug in .NET
        OnStatusMessage(New StatusMessageEventArgs(vsMessage, vnType))
    End Sub

    <Description("Raises the StatusMessage event")> _
    Protected Overridable Sub OnStatusMessage(<Description("Provides status message information")> ByVal e As StatusMessageEventArgs)
        RaiseEvent StatusMessage(Me, e)
    End Sub
    ''' <summary>
    ''' Elapsed milliseconds of the current or last generation, measured from mnClockStart.
    ''' </summary>
    Friend ReadOnly Property fMillisecondsSinceStart() As Int32
        Get
            Return (Environment.TickCount - mnClockStart)
        End Get
    End Property

    Private moGeneratingContextElement As Element

    Friend Property foCurrentGeneratingContext() As Element
        Get
            Return moGeneratingContextElement
        End Get
        Set(ByVal Value As Element)
            moGeneratingContextElement = Value
        End Set
    End Property

    <Description("Gets the currently supported version for the Project file")> _
    Public Function FileVersion() As Int16
        Return Me.mnFileVer
    End Function

    <Description("Gets the Root Element that contains all other Elements in the Project")> _
    Public Function DocumentElement() As Element
        Return moRootElement
    End Function

    <Description("Gets the Output Map of the current Project")> _
    Public ReadOnly Property OutputMap() As OutputMap
        Get
            ' Looked up on first use only; any load that replaces the libraries must clear this
            ' field, as fReLoad does.
            If moOutputMap Is Nothing Then
                moOutputMap = moLibraries.InternalLibrary.OutputMap
            End If
            Return moOutputMap
        End Get
    End Property

    <Description("Gets the collection of currently referenced Visual Scribe Libraries")> _
    Public Function Libraries() As Libraries
        Return moLibraries
    End Function

    Private Sub pOpenFile(ByVal vsProjectFile As String, ByVal vcolAlsoLoadLibraries As Collection)
        ' This local hides the field; the field itself is assigned inside pLoadXML.
        Dim moXML As Xml.XmlDocument
        Try
            moXML = LoadFile(vsProjectFile)
        Catch Ex As Xml.XmlException
            Dim loEx As Xml.XmlException = Ex
            'All Xml Exceptons - picked up when file is 'bad' XML. - Assume Not VB8 Document...
            Throw New CouldntLoadException("Unknown file format: " & vsProjectFile, loEx)
        End Try
        pLoadXML(moXML, Nothing, Nothing, vcolAlsoLoadLibraries)
    End Sub

    Private Sub pLoadXML(ByVal voXML As Xml.XmlDocument, Optional ByVal vcolLibDocs As Collection = Nothing, Optional ByVal vcolLibFiles As Collection = Nothing, Optional ByVal vcolAlsoLoadLibraries As Collection = Nothing)

        Dim loNode As Xml.XmlNode

        ' Finds the document element only if it is named SCRIPTPROJECT; for the empty document
        ' from InitNew, it is created here.
        loNode = voXML.SelectSingleNode(FILE_ROOT)

        If loNode Is Nothing Then
            loNode = voXML.CreateElement(FILE_ROOT)
            voXML.AppendChild(loNode)

        End If

        moXML = voXML

        moFinder.fClearProject()

        moIntLibXML = modXML.AddSingleNode(loNode, "INTERNAL-LIBRARY")

        ' Libraries must exist before the root element, which takes its "." template from the
        ' internal library.
        moLibraries = New Libraries(modXML.AddSingleNode(loNode, "LIBRARIES"), Me, vcolLibDocs, vcolLibFiles, vcolAlsoLoadLibraries)

        moRootElement = New RootElement
        moRootElement.fInitFromRoot(modXML.AddSingleNode(loNode, "ELEMENT"), Me, moLibraries.InternalLibrary.Templates().Item("."))

        moCustom = New CustomProperty(modXML.AddSingleNode(loNode, "CUSTOM"))

        Me.fSyncRootProperties()
        '-- Now that the Libraries are loaded, Refresh the Property Caches

    End Sub

    Friend Sub fSyncRootProperties()
        ' Collects the templates in use, then the properties they require, and passes these with
        ' the root element to SynchroniseRootProperties.
        Dim colTemplates As Collection = modScriptUtil.colUsedTemplates(Me, Nothing)
        Dim colProps As Collection = colRequiredProperties(colTemplates, Libraries())
        SynchroniseRootProperties(Me.DocumentElement, colProps, True)
    End Sub
    Friend Function foDocXML() As Xml.XmlDocument
        Return moXML
    End Function

    Private Function poXML() As Xml.XmlDocument
        'On error resume next
        On Error Resume Next


        ' Empty document used by InitNew; PreserveWhitespace keeps whitespace nodes when text is
        ' later loaded or saved.
        Dim loDoc As New Xml.XmlDocument
        loDoc.PreserveWhitespace = True
        Return loDoc
    End Function

    <Description("Gets user definable Properties that are stored with the Project.")> _
    Public Function CustomProperties() As CustomProperty
        Return moCustom
    End Function

    Private Sub pInit(ByVal vsExtensionsFile As String)
        Dim loExtension As Extension
        Dim loLoader As New ExtensionLoader(vsExtensionsFile)
        Dim loObject As Object
        Dim lsType As String

        ' Each extension is instantiated. Parsers are registered by NativeType and template types
        ' by DisplayName, and a Nothing instance is reported as an error and skipped.
        For Each loExtension In loLoader
            Try
                loObject = loExtension.GetInstance
                If TypeOf loExtension Is ParserExtension Then
                    lsType = "Parser"
                Else
                    lsType = "Template Type"
                End If
                If loObject Is Nothing Then
                    OnStatusMessage(New StatusMessageEventArgs("Unable to Load " & lsType & " - " & loExtension.ToString, DocMessageType.dmtError))
                Else
                    If TypeOf loExtension Is ParserExtension Then
                        moFinder.fAdd(FindObjectType.fotParser, CType(loObject, ParserBaseClass).NativeType, loExtension.GetInstance)
                    Else
                        moFinder.fAdd(FindObjectType.fotScriptTemplateType, CType(loObject, TemplateTypeBaseClass).DisplayName, loExtension.GetInstance)
                    End If
                    OnStatusMessage(New StatusMessageEventArgs(lsType & " '" & loExtension.ToString & "' loaded", DocMessageType.dmtInfo))
                End If
            Catch Ex As Exception
                ' Any exception is reported and then rethrown, which stops loading the remaining
                ' extensions.
                OnStatusMessage(New StatusMessageEventArgs("Error Initialising Extensions - " & Ex.Message, DocMessageType.dmtError))
                Throw Ex
            End Try
        Next

        ' Built only after every parser is registered, because the table reads the parsers back
        ' from the finder.
        pGetAllTokensWithChildren()

    End Sub

    <Description("Provides Random access to all items within the current project")> _
    Public Function Finder() As FindObject
        Return moFinder
    End Function


    Friend Function fGetInternalLibrary() As Xml.XmlNode
        Return moIntLibXML
    End Function

    Friend Property fCachedNodeObject(ByVal voElement As Element, ByVal voVarDef As VarDefinition, ByVal vsKey As String) As Object
        Get
            Dim loNodeCache As NodeObjectCache
            Dim lsKey As String = psGetCachedNodeKey(voElement, voVarDef, vsKey)

            loNodeCache = CType(mcolNodeObjectCache.Item(lsKey), NodeObjectCache)

            ' With no entry found, the getter ends without a Return, so it yields Nothing.
            If loNodeCache IsNot Nothing Then
                'Exists 
                Return loNodeCache.ValueObject
            End If
        End Get
        Set(ByVal Value As Object)
            Dim lsKey As String = psGetCachedNodeKey(voElement, voVarDef, vsKey)
            ' Stored under the same Element.Key/VarDefinition.Key/item key string that the getter
            ' builds.
            mcolNodeObjectCache.Add(New NodeObjectCache(voElement, voVarDef, lsKey, Value), lsKey)
        End Set
    End Property

    ''' <summary>
    ''' Exposes the whole cache; fReLoad accepts such a collection and installs it after clearing.
    ''' </summary>
    Friend Property fCachedNodeCollection() As clsCollection
        Get
            Return mcolNodeObjectCache
        End Get
        Set(ByVal value As clsCollection)
            mcolNodeObjectCache = value
        End Set
    End Property

    ''' <summary>
    ''' For element key E1, definition key V2 and item key x, the result is E1/V2/x.
    ''' </summary>
    Private Function psGetCachedNodeKey(ByVal voElement As Element, ByVal voVarDef As VarDefinition, ByVal vsKey As String) As String
        Return voElement.Key & "/" & voVarDef.Key & "/" & vsKey
    End Function

    <Description("Clears all cached data")> _
    Public Sub Refresh()
        moRootElement.fClearCache(True, True, True)
    End Sub

    <Description("Generates the Output Script(s)")> _
    Public Function Generate(<Description("Only used when the Output Script for a selected set of Elements is required.  If not supplied, then the Output Script for the entire Project is generated. ")> Optional ByVal vcolElements As Collection = Nothing, <Description("When more than one Output Script is defined in the Output Map, this parameter allows the generation of a single Output Script.  When not supplied, all Output Scripts are generated.")> Optional ByVal vnOutputScriptNum As Integer = -1, <Description("When True, sends the script Output to a faster processor, but granularity is lost on Warnings and Errors")> Optional ByVal vbUseDirect As Boolean = False) As GenerateResult

        '-- Generates the Output Scripts
        Dim nCount As Integer = 0

        ' Direct output is rejected before any state changes.
        If vbUseDirect Then
            Throw New ArgumentException("The 'UseDirect' feature is not yet supported", "vbUseDirect")
        End If

        mnClockStart = Environment.TickCount
        fMessage("Generating Commenced...", DocMessageType.dmtInfo)

        Dim oRes As GenerateResult
        Dim loElement As Element
        Dim loMap As OutputMap

        Try
            loMap = Me.OutputMap

            ' Caches are cleared before generating so no stale node objects are used, and cleared
            ' again in Finally.
            Refresh()

            ' The Boolean passed is True only when the whole project is being generated.
            oRes = New GenerateResult(loMap, Me, vnOutputScriptNum, vcolElements Is Nothing, vbUseDirect)

            mbGenerating = True
            ' Cleared on each start, so a cancel from an earlier run cannot stop this one.
            mbGenerationCancelled = False

            If vcolElements Is Nothing Then

                ' Whole-project generation runs from the root's SubElements(""), not from the root
                ' element itself.
                moRootElement.SubElements("").fGenerate(oRes)

            Else
                For Each loElement In vcolElements
                    'Make sure it's generated in Correct Order

                    loElement.fGenerate(oRes)

                    nCount += 1
                    ' Integer percent of the selected elements done; for example, 3 of 8 gives 300
                    ' \ 8 = 37.
                    RaiseEvent PercentGenerated(Me, New PercentDoneArgs((nCount * 100) \ vcolElements.Count))
                Next
            End If

        Catch Ex As Exception
            ' Failures before the result exists, such as in OutputMap or Refresh, propagate. Later
            ' failures are recorded on the result, which is still returned.
            If oRes Is Nothing Then
                Throw Ex
            Else
                oRes.fSetScriptError(Ex.Message)
            End If
        Finally
            mbGenerating = False
            mbGenerationCancelled = False
            ' Flags and caches are reset even on error, so IsGenerating is False once Generate
            ' returns.
            Refresh()

            'Give This bit a chance to fail without stopping other bits..
            If Not oRes Is Nothing Then
                ' Errors while writing the summary message are swallowed so that the result is
                ' still returned.
                Try
                    If oRes.ScriptError Is Nothing Then
                        Dim lbWarnings As Boolean = False
                        Dim lnOutCount As Int32
                        ' Reads moOutputMap, which was filled by the OutputMap call at the start,
                        ' and stops at the first script that has warnings.
                        For lnOutCount = 1 To moOutputMap.Outputs
                            If Not oRes.Script(CType(lnOutCount, Short)) Is Nothing AndAlso oRes.Script(CType(lnOutCount, Short)).Warnings.Count > 0 Then
                                lbWarnings = True
                                Exit For
                            End If
                        Next

                        fMessage("Generating Complete." & IIf(lbWarnings, " Warnings Present", ""), CType(IIf(lbWarnings, DocMessageType.dmtWarning, DocMessageType.dmtInfo), DocMessageType))

                    Else
                        fMessage("Generating aborted due to Error.", DocMessageType.dmtError)
                    End If
                Catch

                End Try
            End If
        End Try

        Return oRes
    End Function

    ''' <summary>
    ''' Lets engine classes report progress; in Generate, only the selected-elements loop raises the
    ''' event itself.
    ''' </summary>
    Friend Sub fOnPercentGenerated(ByVal e As PercentDoneArgs)
        OnPercentGenerated(e)
    End Sub

    <Description("Raises the PercentGenerated event")> _
    Protected Sub OnPercentGenerated(<Description("Provides information about the percent generated")> ByVal e As PercentDoneArgs)
        RaiseEvent PercentGenerated(Me, e)
    End Sub

    Friend Function foGetBuiltInParser(ByVal vsToken As String) As ParserBaseClass
        ' Option Compare Text makes these matches case-insensitive, and any other token falls
        ' through and returns Nothing. A new parser is constructed on every call, but only the
        ' first one per token is kept.
        Select Case vsToken
            Case "IF"
                Return poGetBuiltInParser(vsToken, New clsParserIF2)
            Case "ME"
                Return poGetBuiltInParser(vsToken, New clsParserMe)
        End Select

    End Function

    Private Function poGetBuiltInParser(ByVal vsToken As String, ByVal voNewParser As ParserBaseClass) As ParserBaseClass
        Dim loParser As ParserBaseClass
        loParser = CType(mcolBuiltInParser.Item(vsToken), ParserBaseClass)
        If loParser Is Nothing Then
            loParser = voNewParser
            ' Initialised once with Nothing before caching; later calls return the same instance
            ' until pClearOut.
            loParser.InitFromValues(Nothing)
            mcolBuiltInParser.Add(loParser, vsToken)
        End If
        Return loParser
    End Function

    <Description("Gets a value indicating if Output Script Generation is currently taking place.")> _
    Public Function IsGenerating() As Boolean
        '-- Returns byVal value saying whether we are generatong.
        Return mbGenerating
    End Function

    <Description("Notifies the Engine to cancel the current Generation in progress.")> _
    Public Sub CancelGeneration()
        ' Ignored when not generating; engine classes read the flag through fbGenerationCancelled.
        If mbGenerating Then
            mbGenerationCancelled = True
        End If
    End Sub

    Friend ReadOnly Property fbGenerationCancelled() As Boolean
        Get
            Return Me.mbGenerationCancelled
        End Get
    End Property

    <Description("Initialises the newly created object by opening an existing Project.")> _
    Public Sub InitOpen(<Description("The name of the Project to open  (*.vsdoc).")> ByVal vsFileToOpen As String, <Description("In some situations, extra Visual Scribe library or libraries (*.vslib) may be required to successfully load the Project.  vcolAlsoLoadLibraries is a string collection of Library Registered Names to be loaded.  Note that these libraries are extra to the libraries already referenced by the project. ")> Optional ByVal vcolAlsoLoadLibraries As Collection = Nothing, <Description("The name of the File that contains the Registered extensions (Parsers and Script Template Types) to be used.  This is typically Extensions.xml in the same directory as RegLib.dll")> Optional ByVal vsExtensionFile As String = "")
        ' Order matters: fresh finder and caches, then extensions, then the file. The changed flag
        ' is cleared last so a freshly opened project is not marked as changed.
        pClearOut()
        pInit(vsExtensionFile)
        pOpenFile(vsFileToOpen, vcolAlsoLoadLibraries)
        fSetChanged(False)
    End Sub

    <Description("Initialises the newly created object by creating a new Visual Scribe Project.")> _
    Public Sub InitNew(<Description("The name of the File that contains the Registered extensions (Parsers and Script Template Types) to be used.  This is typically Extensions.xml in the same directory as RegLib.dll")> Optional ByVal vsExtensionFile As String = "")

        pClearOut()
        pInit(vsExtensionFile)

        Dim loXML As Xml.XmlDocument
        loXML = poXML()
        ' Loads an empty document, so pLoadXML creates the SCRIPTPROJECT root.
        pLoadXML(loXML, Nothing)

        fSetChanged(False)

    End Sub

    ''' <summary>
    ''' Rebuilds the project from another XML document while keeping the registered extensions. The
    ''' finder is saved across pClearOut and cleared of project items, the output map is reset to
    ''' follow the new libraries, and the supplied node cache is installed before loading.
    ''' </summary>
    Friend Sub fReLoad(ByVal voXMLDoc As Xml.XmlDocument, ByVal vcolCachedNodeObjects As clsCollection, ByVal vcolLibDocs As Collection, ByVal vcolLibFiles As Collection)
        Dim loFinder As FindObject = moFinder
        pClearOut()
        loFinder.fClearProject()
        moFinder = loFinder
        moOutputMap = Nothing
        Me.mcolNodeObjectCache = vcolCachedNodeObjects
        pLoadXML(voXMLDoc, vcolLibDocs, vcolLibFiles, Nothing)
    End Sub

    ''' <summary>
    ''' Resets the root template, finder, built-in parser cache and node cache; the token table and
    ''' the output map are left unchanged.
    ''' </summary>
    Private Sub pClearOut()
        moTemplate = New clsRootTemplate
        moFinder = New FindObject
        mcolBuiltInParser = New clsCollection
        mcolNodeObjectCache = New clsCollection
    End Sub

    ''' <summary>
    ''' Links each predefined property required by the new element's template into the root template
    ''' when no property with that key is there yet. It throws if the name is already used by
    ''' another root property.
    ''' </summary>
    Friend Sub fElementAdded(ByVal voElement As Element)

        Dim nCount As Int32

        Dim loRootTemplate As ScriptTemplate = Me.DocumentElement.Template
        Dim loTemplate As ScriptTemplate = voElement.Template

        Dim loProperty As VarDefinition
        Dim loReqItem As VarDefinition
        Dim loRequired As RequiredItems

        loRequired = loTemplate.RequiredItems

        For nCount = 1 To loRequired.PredefinedPropertyCount
            Try
                ' Reset first, so a failed fetch skips this item rather than reusing the previous
                ' one.
                loReqItem = Nothing
                loReqItem = loRequired.PredefinedPropertyItem(nCount)
            Catch
            End Try
            If loReqItem IsNot Nothing Then
                Try
                    loProperty = loRootTemplate.Properties.ItemFromKey(loReqItem.Key)
                Catch
                    loProperty = Nothing
                End Try
                If loProperty Is Nothing Then
                    'Make sure The name is unique in the tempate
                    If loRootTemplate.Properties.Item(loReqItem.Name) IsNot Nothing Then
                        Throw New DuplicateNameException("Unable to Create Element - Required Project Property Item '" & loReqItem.Name & "' conflicts with existing Project Property with the same name")
                    End If
                    loRootTemplate.Properties.fAddLinkedDef(loReqItem)
                End If
            End If
        Next

        loRequired = Nothing

    End Sub


    ''' <summary>
    ''' Looks up NativeType.function in the table; a missing key makes the Collection throw, and
    ''' that is returned as an empty string.
    ''' </summary>
    Friend Function fsParentToken(ByVal voParser As ParserBaseClass, ByVal vsFunction As String) As String

        '-- Gets the full token of any parents in a series of children. Allows onlyh the CHILD token to be specified in the Yield statement

        If mcolTokensWithChildren Is Nothing Then  'Shouldn't happen, but just incase - they explicitly just provide one
            pGetAllTokensWithChildren()
        End If

        Try

            Return CType(mcolTokensWithChildren(voParser.NativeType & "." & vsFunction), String)

        Catch
            'None found
            Return ""
        End Try

    End Function

    Private Sub pGetAllTokensWithChildren()

        Dim lnCount As Int32
        mcolTokensWithChildren = New Collection
        Dim loParser As ParserBaseClass

        ' The type-only Item call gives the loop's upper bound, and parsers are then fetched by
        ' 1-based index.
        For lnCount = 1 To moFinder.Item(FindObjectType.fotParser)
            loParser = CType(moFinder.Item(FindObjectType.fotParser, lnCount), ParserBaseClass)
            pGetTokensWithChildren(mcolTokensWithChildren, loParser)
        Next

    End Sub

    ''' <summary>
    ''' Stores the parser's native type with value "." and, for each function path, every prefix
    ''' with its parent path. Trace for type IF with functions BODY then BODY.ELSE: BODY stores
    ''' IF.BODY with ".". For BODY.ELSE, IF.BODY was already seen, so its value becomes ".BODY" and
    ''' that becomes the parent; IF.BODY.ELSE is then stored with ".BODY".
    ''' </summary>
    Private Sub pGetTokensWithChildren(ByVal vcolWithChildren As Collection, ByVal voParser As ParserBaseClass)

        Dim colFunc As Collection = voParser.FunctionName

        Dim lsToken As String = voParser.NativeType

        '-- Now Determine All intermediate steps
        Dim colChildTokens As New Collection

        '-- Hierarchy Format ...Rather than recurse, we'll build it up bit by bit...
        '-- If say we are given....IF.BODY.ELSE
        '-- We we load...
        '--      IF
        '--      IF.BODY
        '-- and also note down
        '       IF.BODY.ELSE

        Dim colSplit() As String
        Dim lnCount As Int32
        Dim lsChild As String
        Dim lsChildFullToken As String
        Dim lsParent As String

        If Not colFunc Is Nothing AndAlso colFunc.Count > 0 Then


            vcolWithChildren.Add(".", lsToken)    'Flags that comprehensive list needs to be built

            Dim loFunc As ParserFunction


            'Catch the case where there is no children - left as a single element...
            For Each loFunc In colFunc
                lsChild = lsToken
                colSplit = Split(loFunc.Name, ".")
                lsChildFullToken = ""
                lsParent = "."
                For lnCount = LBound(colSplit) To UBound(colSplit)
                    lsChild = lsChild & "." & colSplit(lnCount)
                    lsChildFullToken = lsChildFullToken & "." & colSplit(lnCount)
                    Try
                        'Try to add it.
                        colChildTokens.Add(lsChildFullToken, lsChild)
                        vcolWithChildren.Add(lsParent, lsChild)
                    Catch
                        'Earlier lookup works, but we need to refine it
                        Try
                            vcolWithChildren.Remove(lsChild)
                            lsParent = lsChildFullToken
                            vcolWithChildren.Add(lsChildFullToken, lsChild)
                        Catch
                            'it was already deleted..
                        End Try
                    End Try
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Serialised text of the current project XML.
    ''' </summary>
    Protected Overrides Function SnapShot() As String
        Return moXML.OuterXml
    End Function

    ''' <summary>
    ''' Returns the live document held by this object.
    ''' </summary>
    Protected Overrides Function SaveXML() As System.Xml.XmlDocument
        Return moXML
    End Function

    <Description("Creates a new instance.")> _
    Public Sub New()
        ' Adds the components folder to the private probing path unless it is already listed.
        ' Wrapping in semicolons matches whole entries only; for example, ";bin;Visual Scribe
        ' Components;" contains ";Visual Scribe Components;".
        Dim Path = "Visual Scribe Components"
        If AppDomain.CurrentDomain.RelativeSearchPath Is Nothing OrElse (";" & AppDomain.CurrentDomain.RelativeSearchPath.Trim & ";").IndexOf(";" & Path & ";") = -1 Then
            AppDomain.CurrentDomain.AppendPrivatePath(Path)
        End If
        ' Read once per instance; Licence and LicenceInfo both return this same object.
        moLicense = GetLicense()
        moLicense.LicenceStatusString()

    End Sub


    <Description("Returns the current Visual Scribe Licencing Information.")> _
    Public Shared Function GetLicense() As LicenceInfo
        ' Built from the assembly's major and minor version and a VisualScribe.lic file beside the
        ' assembly; a version part above 255 makes the Byte conversion throw OverflowException.
        Dim loVersion As Version = GetType(Document).Assembly.GetName().Version
        Dim loLicence As New Licence(CType(loVersion.Major, Byte) _
      , CType(loVersion.Minor, Byte), _
        System.IO.Path.GetDirectoryName(GetType(Document).Assembly.Location) & "\VisualScribe.lic")
        Return loLicence.Info
    End Function


    Protected Overrides Function Licence() As LicenceInfo
        Return moLicense
    End Function

    <Description("Returns the Licencing Information for the currently loaded Project.")> _
    Public Function LicenceInfo() As LicenceInfo
        Return moLicense
    End Function

End Class

''' <summary>
''' Carries the text and severity of one StatusMessage event.
''' </summary>
<Description("Event Arguments for Status Message events.")> _
Public Class StatusMessageEventArgs
    Inherits EventArgs

    <Description("The Status Message.")> _
    Public Message As String

    <Description("The Type of the Status message.")> _
    Public MessageType As Document.DocMessageType

    <Description("Creates a new Instance.")> _
    Public Sub New(<Description("The Status message")> ByVal vsMessage As String, <Description("The Type of Status message")> ByVal vnType As Document.DocMessageType)
        Message = vsMessage
        MessageType = vnType
    End Sub

End Class
