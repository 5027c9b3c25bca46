' Keeps a project's referenced script libraries in sync with the LIBRARY child elements of one XML
' node. Each element's RegName is the library's key and its Order attribute is its 1-based
' priority slot. The constructor runs pLoad once, which builds the collection from the XML and
' from optional preloaded documents, file names and extra names. Add, Remove, fRekey,
' RaisePriority and LowerPriority each change the XML and the collection together, then rebuild
' the document's Finder entries. The internal library, reserved name ".", is held apart from the
' collection and is always resolved separately.
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.VisualScribe.RegLib


''' <summary>
''' Lower Order numbers mean higher priority: RaisePriority moves a library toward Order 1. Add
''' always appends at Count() + 1. The internal "." library is not counted and is never given an
''' Order by pLoad.
''' </summary>
<Description("Provides a collection of all referenced Libaries in the Project")> _
Public Class Libraries

    <Description("Fired when a library is Added to the collection")> _
    Public Event LibraryAdded(ByVal sender As Object, ByVal e As LibraryEventArgs)

    <Description("Fired before a library is removed from the collection")> _
    Public Event BeforeLibraryRemove(ByVal sender As Object, ByVal e As LibraryEventArgs)

    <Description("Fired after a library has been renamed")> _
    Public Event LibraryRenamed(ByVal sender As Object, ByVal e As LibraryRenameEventArgs)

    ''' <summary>
    ''' Parent node whose LIBRARY children persist each library's RegName and Order; every
    ''' structural change edits this node as well as mcolLibs.
    ''' </summary>
    Private moXML As XmlNode
    ''' <summary>
    ''' Keyed by RegName and excludes the internal library, so Count() and integer indexes in pLoad
    ''' and LowerPriority cover external libraries only.
    ''' </summary>
    Private mcolLibs As clsCollection

    Private moDoc As Document
    ''' <summary>
    ''' The library loaded from the "." node; Item(".") and the template rebuild reach it through
    ''' this field rather than through mcolLibs.
    ''' </summary>
    Private moIntLib As Library

    ''' <summary>
    ''' Set to Nothing at the end of pLoad, so these documents are only consulted while the
    ''' constructor runs.
    ''' </summary>
    Private mcolLibDocs As Collection ' Holds dynamically created XmlDocuments, used instead of loading from disk
    Private mcolLibFiles As Collection ' Hold filenames to SCRIPTLIBRARY xml data files

    Friend Function fDocument() As Document
        Return moDoc
    End Function

    Friend Sub New(ByVal voNode As XmlNode, ByVal voDoc As Document, _
                        Optional ByVal vcolLibDocs As Collection = Nothing, _
                        Optional ByVal vcolLibFiles As Collection = Nothing, _
                        Optional ByVal vcolAlsoLoadLibraries As Collection = Nothing)
        moXML = voNode
        moDoc = voDoc
        mcolLibDocs = vcolLibDocs
        mcolLibFiles = vcolLibFiles
        ' Loading happens inside the constructor, so a load that throws, such as an incompatible
        ' output map, means no instance is returned.
        pLoad(vcolAlsoLoadLibraries)
    End Sub


    <Description("Returns the number of Libraries in the collection")> _
    Public Function Count() As Short
        ' The internal library is not counted, so a project with only "." and two referenced
        ' libraries reports 2.
        Return mcolLibs.Count
    End Function


    <Description("Adds a new or existing library to the collection")> _
    Public Function Add(<Description("The key uniquely which identifies the library")> ByVal vsKey As String, _
                        <Description("When true, creates a new library")> Optional ByVal vbCreateNew As Boolean = False _
                        ) As Library
        ' Because Item maps "." to the internal library, Add(".") always falls through to the
        ' "already present" error.
        Dim loLib As Library = Item(vsKey)
        If loLib Is Nothing Then
            Dim loReg As New FENVEVIK.VisualScribe.RegLib.Register
            ' The registry entry decides which branch is allowed: a new library needs the name to
            ' be unregistered, an existing one needs a registered path.
            Dim loInfo As LibRegItem = loReg.GetLibraryInfo(vsKey)
            Dim loXMLNode As XmlNode
            If vbCreateNew Then
                ' When Creating a New Library, we will not ignore the Library if it is present
                If (loInfo IsNot Nothing) AndAlso (loInfo.Path <> "") Then
                    ' A registered entry with a non-empty Path blocks creation even though the
                    ' library is not in this project.
                    Err.Raise(Number:=-2147221503, Description:="The Library '" & vsKey & "' already exists on the system (" & loInfo.Path & ")")
                End If
                ' Create the New Library, and set its Registered Name to that of the Key
                loLib = New Library
                ' Create the Library Node
                Try
                    loXMLNode = modXML.AddUniqueNode(moXML, "LIBRARY", "RegName", vsKey)
                    ' With two libraries loaded the new node gets Order "3", the lowest priority.
                    modXML.SetAttribute(loXMLNode, "Order", CStr(Count() + 1))
                    ' No path is passed, so the library is initialised from its node alone and
                    ' inherits the project's output map below.
                    loLib.fbInit(loXMLNode, Me)
                    ' Replace the Output Map of the Library with that of the Project
                    Dim oMap As OutputMap
                    oMap = loLib.OutputMap
                    oMap.fReplaceOutputMap(moDoc.OutputMap)
                Catch ex As Exception
                    ' Remove the Library Node, and continue throwing the Error
                    If loXMLNode IsNot Nothing Then loXMLNode.ParentNode.RemoveChild(loXMLNode)
                    ' The half-built node is removed first so a failed Add leaves no LIBRARY
                    ' element behind.
                    Throw ex
                End Try
            Else
                If (loInfo Is Nothing) OrElse (loInfo.Path = "") Then
                    ' This check runs before any node is created, so nothing needs cleaning up
                    ' here.
                    Err.Raise(Number:=-2147221502, Description:="The library '" & vsKey & "' is not present on this system.")
                End If
                Try
                    loLib = New Library
                    loXMLNode = modXML.AddUniqueNode(moXML, "LIBRARY", "RegName", vsKey)
                    modXML.SetAttribute(loXMLNode, "Order", CStr(Count() + 1))
                    ' The registered path is passed so fbInit can read the library's own content,
                    ' including its output map.
                    loLib.fbInit(loXMLNode, Me, loInfo.Path)
                    ' Check the Output Map matches, if not produce errors / warnings / reset to project
                    Dim oMap As OutputMap
                    oMap = loLib.OutputMap
                    ' Three cases when the signatures differ: if the internal library has more
                    ' than just its root template, the project map wins; else if other libraries
                    ' are present, they define the map; otherwise the project adopts this
                    ' library's map. In the first two cases a library without templates is
                    ' silently converted and one with templates is rejected.
                    If loLib.OutputMap.Signature <> InternalLibrary.OutputMap.Signature Then
                        ' The Output Maps do not match
                        If InternalLibrary.Templates.Count > 1 Then
                            ' If the project has any templates "merge" this Library with an empty output map
                            If loLib.Templates.Count = 0 Then
                                ' Change the output map of the Library
                                loLib.OutputMap.fReplaceOutputMap(moDoc.OutputMap)
                                moDoc.fMessage("The output map of Library '" & loLib.Name & "' has been automatically changed to match the output map of this Project", Document.DocMessageType.dmtInfo)
                            Else
                                ' Thrown inside the Try, so the catch below removes the new node
                                ' before rethrowing.
                                Throw New BadOutputMapException("The Output Map for the library '" & loLib.Name & "' is incompatible with the Output Map in this project")
                            End If
                        ElseIf moDoc.Libraries.Count > 0 Then
                            ' If the project has no templates, use the fist libary as defining the Output Map
                            If loLib.Templates.Count = 0 Then
                                ' Change the output map of this Library
                                loLib.OutputMap.fReplaceOutputMap(moDoc.OutputMap)
                                moDoc.fMessage("The output map of Library '" & loLib.Name & "' has been automatically changed to match the output map of this Project", Document.DocMessageType.dmtInfo)
                            Else
                                Throw New BadOutputMapException("The Output Map for the library '" & loLib.Name & "' is incompatible Output Map(s) of the other loaded library(s)")
                            End If
                        Else
                            ' Replace the Project's Output Map with that of the Library
                            moDoc.OutputMap.fReplaceOutputMap(oMap)
                            ' Here the project's map is rewritten, so this first library defines
                            ' the output map for all later additions.
                            moDoc.fMessage("The Output Map for the project was set to the Output Map provided by the Library '" & loLib.Name & "'", Document.DocMessageType.dmtInfo)
                        End If
                    End If
                Catch ex As Exception
                    ' Remove the Library Node, and continue throwing the Error
                    If loXMLNode IsNot Nothing Then loXMLNode.ParentNode.RemoveChild(loXMLNode)
                    Throw ex
                End Try
            End If
            ' Keyed by the caller's vsKey, which is also the RegName written into the node.
            mcolLibs.Add(loLib, vsKey)
            fDocument.fSyncRootProperties()
            RaiseEvent LibraryAdded(Me, New LibraryEventArgs(loLib))
        Else
            Err.Raise(Number:=-2147221501, Description:="Library '" & vsKey & "' is already present")
        End If

        ' Also runs after the "already present" error path is skipped by the raise, so it is only
        ' reached on success.
        fPopulateFunctionsFinder()

        Return loLib
    End Function


    <Description("Removes the specified library from the project")> _
    Public Sub Remove(<Description("The library name or (1-based) index")> ByVal vvKey As Object)
        Dim nOrder As Short
        Dim loLib As Library
        ' A string key goes straight to the collection, bypassing the "." mapping Item applies, so
        ' the internal library is not reached this way.
        If VarType(vvKey) = VariantType.String Then
            loLib = CType(mcolLibs.Item(vvKey), Library)
        Else
            ' Non-string keys are resolved by the Order attribute, not by collection position.
            loLib = Item(vvKey)
        End If
        If loLib IsNot Nothing Then
            ' Raise an Error if the Library is Referenced
            If loLib.IsReferenced Then
                ' Thrown before anything is changed, so a referenced library stays fully loaded.
                Throw New ReferencedException("Unable to Remove Library - Script Templates from this Library are referenced by Elements in the Project")
            End If

            ' Remove the Libary Node
            Dim loNode As XmlNode
            loNode = moXML.SelectSingleNode("LIBRARY[@RegName='" & loLib.Name & "']")
            If loNode IsNot Nothing Then
                ' The removed library's Order is kept so the libraries after it can be shifted up.
                nOrder = modXML.GetAttribute(loNode, "Order")
                loNode.ParentNode.RemoveChild(loNode)
            End If

            ' Handlers see the library after its XML node is gone but while it is still in the
            ' collection.
            RaiseEvent BeforeLibraryRemove(Me, New LibraryEventArgs(loLib))
            mcolLibs.Remove(loLib.Name)

            If nOrder > 0 Then
                ' Update the Order of the Other Libraries after the removed one
                Dim oLibs As XmlNodeList = moXML.SelectNodes("LIBRARY")
                Dim i As Short
                For i = 0 To oLibs.Count - 1
                    loNode = oLibs.Item(i)
                    ' Removing Order 2 of 4 turns the remaining Orders 3 and 4 into 2 and 3,
                    ' keeping the numbering gap-free.
                    If Val(modXML.GetAttribute(loNode, "Order")) >= nOrder Then modXML.SetAttribute(loNode, "Order", Val(modXML.GetAttribute(loNode, "Order")) - 1)
                Next
            End If

            fPopulateFunctionsFinder()
            fPopulateTemplatesFinder()
            ' The Finder rebuild runs after the collection change so removed templates no longer
            ' appear.
            fDocument.fSyncRootProperties()
        End If
    End Sub

    Friend Sub fRekey(ByVal vsOldKey As String, ByVal vsNewKey As String)
        Dim loLib As Library = CType(mcolLibs.Item(vsOldKey), Library)
        ' Both the collection entry and the XML node must exist; the library object is captured
        ' before the key changes.
        If loLib Is Nothing Then Err.Raise(-2147221504, Description:="Unable to rename Library - Library not found")
        Dim loNode As XmlNode = moXML.SelectSingleNode("LIBRARY[@RegName='" & vsOldKey & "']")
        If loNode Is Nothing Then Err.Raise(-2147221504, Description:="Unable to rename Library - Library not found")

        ' Only RegName changes; the Order attribute is left alone, so the library keeps its
        ' priority slot.
        mcolLibs.ReKey(vsOldKey, vsNewKey)
        modXML.SetAttribute(loNode, "RegName", vsNewKey)

        fPopulateFunctionsFinder()
        fPopulateTemplatesFinder()
        ' The event carries the old key so listeners can update anything still keyed by it.
        RaiseEvent LibraryRenamed(Me, New LibraryRenameEventArgs(loLib, vsOldKey))
    End Sub

    <Description("Returns the specified Library object from the collection")> _
    Public Function Item(<Description("The library name or (1-based) index")> ByVal vvKey As Object) _
                                            As Library
        ' A string is a RegName, where "." means the internal library; anything else is treated as
        ' an Order value.
        If VarType(vvKey) = VariantType.String Then
            ' Name based look up
            If vvKey = "." Then
                Return moDoc.Libraries.InternalLibrary
            Else
                Return mcolLibs.Item(vvKey)
            End If
        Else
            ' Index Based Look Up
            Dim loNode As XmlNode = moXML.SelectSingleNode("LIBRARY[@Order = '" & vvKey & "']")
            If loNode IsNot Nothing Then
                ' The XPath compares Order as text, so an index of 2 only matches an attribute
                ' stored exactly as "2"; the RegName found there is then used as the collection
                ' key.
                Return mcolLibs.Item(loNode.Attributes.GetNamedItem("RegName").Value)
            End If
        End If
        Return Nothing
    End Function


    <Description("Returns the Library name for the specified library")> _
    Public Function Key(<Description("The (1-based) index into the library collection")> ByVal vnIndex As Short) As String
        ' The index must match an existing Order; otherwise Item returns Nothing and reading Name
        ' fails.
        Dim o As Library = Item(vnIndex)
        Return o.Name
    End Function

    <Description("Raises the priority of the specified library by one position")> _
    Public Sub RaisePriority(<Description("The library name or (1-based) index")> ByVal vvKey As Object)
        Dim nOrder As Short
        Dim xmla, xmlb As XmlNode
        pGetLibAndOrder(vvKey, xmla, nOrder)
        ' Order 1 is already the highest priority, so nothing happens there.
        If xmla IsNot Nothing AndAlso nOrder > 1 Then
            xmlb = moXML.SelectSingleNode("LIBRARY[@Order = '" & CStr(nOrder - 1) & "']")
            If xmlb IsNot Nothing Then
                xmlb.Attributes.GetNamedItem("Order").Value = CStr(nOrder)
                ' Both Order attributes are swapped, so a library at Order 3 trades places with
                ' the one at Order 2 and numbering stays contiguous.
                xmla.Attributes.GetNamedItem("Order").Value = CStr(nOrder - 1)
                fPopulateTemplatesFinder()
                fPopulateFunctionsFinder()
            End If
        End If
    End Sub


    <Description("Lowers the priority of the specified library by one position")> _
    Public Sub LowerPriority(<Description("The library name or (1-based) index")> ByVal vvKey As Object)
        Dim nOrder As Short
        Dim xmla, xmlb As XmlNode
        pGetLibAndOrder(vvKey, xmla, nOrder)
        ' The last slot equals Count(), so a library there cannot move lower.
        If xmla IsNot Nothing AndAlso nOrder < mcolLibs.Count Then
            xmlb = moXML.SelectSingleNode("LIBRARY[@Order = '" & CStr(nOrder + 1) & "']")
            If xmlb IsNot Nothing Then
                xmlb.Attributes.GetNamedItem("Order").Value = CStr(nOrder)
                ' Mirror of RaisePriority: Order 2 and Order 3 trade places.
                xmla.Attributes.GetNamedItem("Order").Value = CStr(nOrder + 1)
                fPopulateTemplatesFinder()
                fPopulateFunctionsFinder()
            End If
        End If
    End Sub

    Private Sub pGetLibAndOrder(ByVal vvKey As Object, ByRef roNode As XmlNode, ByRef rnOrder As Short)
        ' If the library or its node is not found, the ByRef outputs keep the caller's values,
        ' which the callers' guards then reject.
        Dim loLib As Library = Item(vvKey)
        If loLib IsNot Nothing Then
            roNode = moXML.SelectSingleNode("LIBRARY[@RegName = '" & loLib.Name & "']")
            If roNode IsNot Nothing Then
                rnOrder = Val(roNode.Attributes.GetNamedItem("Order").Value)
            End If
        End If
    End Sub

    <Description("Returns the Library Internal to the project")> _
    Public Function InternalLibrary() As Library
        Return moIntLib
    End Function

    Private Sub pLoad(Optional ByVal vcolAlsoLoadLibraries As Collection = Nothing)
        Try
            ' Loading only happens while the collection is unset, so a second call does nothing.
            If mcolLibs Is Nothing Then
                Dim loLibNode As XmlNode
                Dim loRegister As New Register
                Dim loInfo As LibRegItem
                Dim loLibs As XmlNodeList
                If vcolAlsoLoadLibraries IsNot Nothing Then
                    Dim nHigh As Short = 0, n As Short
                    loLibs = moXML.SelectNodes("LIBRARY")
                    For Each loLibNode In loLibs
                        n = CShort(Val(modXML.GetAttribute(loLibNode, "Order")))
                        ' Finds the highest existing Order, e.g. 3 when Orders 1 to 3 exist, so
                        ' the extra libraries are numbered after it.
                        If n > nHigh Then nHigh = n
                    Next

                    ' Add the additional libraries to the *end* of the Library List
                    Dim vsAlsoLoadLib As String
                    Dim xmlAlsoLoadLibNode As XmlNode
                    For Each vsAlsoLoadLib In vcolAlsoLoadLibraries
                        xmlAlsoLoadLibNode = modXML.AddUniqueNode(moXML, "LIBRARY", "RegName", vsAlsoLoadLib)
                        nHigh = nHigh + 1
                        ' Extra names become LIBRARY nodes with Orders 4, 5 and so on, and are
                        ' then loaded like any other node.
                        modXML.SetAttribute(xmlAlsoLoadLibNode, "Order", CStr(nHigh))
                    Next
                End If

                mcolLibs = New clsCollection
                Dim lsName As String
                Dim loLib As Library
                Dim lbLoaded As Boolean
                ' Ensures a "." node exists and that loLibs, which drives the count below,
                ' includes it.
                Do
                    ' Make sure we have at least one Library - "." is a reserved name for the internal Library
                    loLibs = moXML.SelectNodes("LIBRARY")
                    ' If there is no "." LIBRARY node, one is added and the node list is
                    ' read again.
                    If moXML.SelectSingleNode("LIBRARY[@RegName = '.']") Is Nothing Then
                        loLibNode = modXML.AddNode(moXML, "LIBRARY")
                        modXML.SetAttribute(loLibNode, "RegName", ".")
                    Else
                        Exit Do
                    End If
                Loop

                ' Runs once per LIBRARY node; the "." node is always handled in the final pass so
                ' the first external library can define the output map.
                Dim nCount As Short = loLibs.Count
                Dim nOrder As Short = 1
                Dim nIndex As Short = 1
                Do While nCount > 0
                    ' Decrement the Count
                    nCount = nCount - 1
                    If nCount = 0 Then
                        ' The Last Library is the Internal Library, which has an Order of 0
                        loLibNode = moXML.SelectSingleNode("LIBRARY[@RegName = '.']")
                        nIndex = nIndex + 1
                    Else
                        ' There are at least two libraries - the current and the Internal
                        Do
                            ' Scans Order values upward and skips gaps: with Orders 1 and 3
                            ' present, the scan finds 1, then tries 2 and moves on to 3.
                            loLibNode = moXML.SelectSingleNode("LIBRARY[@Order = '" & nIndex & "']")
                            nIndex = nIndex + 1
                        Loop Until loLibNode IsNot Nothing
                    End If
                    Try
                        lsName = loLibNode.Attributes.GetNamedItem("RegName").Value
                        loLib = mcolLibs.Item(lsName)
                        If Not loLib Is Nothing Then
                            ' Thrown inside the inner Try, so a repeated RegName is reported as an
                            ' error and its node removed.
                            Throw New CouldntLoadException("Library '" & lsName & "' is already loaded")
                        End If
                        loLib = New Library
                        If lsName <> "." Then
                            Dim loLibDoc As XmlDocument = Nothing
                            Dim lsFile As String = Nothing
                            If mcolLibDocs IsNot Nothing Then
                                Try
                                    ' A missing key in a Collection throws, so the empty catches
                                    ' simply leave the document or file name as Nothing.
                                    loLibDoc = mcolLibDocs.Item(lsName)
                                Catch
                                End Try
                            End If
                            If mcolLibFiles IsNot Nothing Then
                                Try
                                    lsFile = mcolLibFiles.Item(lsName)
                                Catch
                                End Try
                            End If
                            If loLibDoc Is Nothing Then
                                loInfo = loRegister.GetLibraryInfo(lsName)
                                If loInfo Is Nothing OrElse loInfo.Path = "" Then
                                    ' Libraries without a preloaded document must be registered
                                    ' with a path; otherwise the node is dropped by the catch
                                    ' below.
                                    Err.Raise(Number:=-2147221504, Description:="Library '" & lsName & "' not found on this system")
                                End If
                                lbLoaded = loLib.fbInit(loLibNode, Me, loInfo.Path)
                            Else
                                ' A preloaded document takes priority over the registry, and the
                                ' optional file name is passed along with it.
                                lbLoaded = loLib.fbInit(loLibNode, Me, lsFile, loLibDoc)
                            End If
                        Else
                            ' We Don't need any info for the internal Library
                            lbLoaded = loLib.fbInit(loLibNode, Me)
                        End If
                    Catch oEx As Exception
                        moDoc.fMessage(oEx.Message, Document.DocMessageType.dmtError)
                        ' Any load failure is reported as a document message and the node is
                        ' removed, so the project keeps loading without that library.
                        If loLibNode IsNot Nothing Then loLibNode.ParentNode.RemoveChild(loLibNode)
                        loLib = Nothing
                    End Try

                    ' Save the Library
                    If loLib IsNot Nothing Then
                        ' Ignore Duplicate Loaded Libraries
                        If mcolLibs.Exists(loLib.Name) Then
                            ' A library whose loaded Name is already in the collection is reported
                            ' and skipped, and its node stays in the XML.
                            moDoc.fMessage("Unable to load a second library called '" & loLib.Name & "'", Document.DocMessageType.dmtWarning)

                        Else
                            If mcolLibs.Count > 0 And loLib.Name <> "." Then
                                ' Check the Output Map Matches the Rest
                                Dim oMap, oNewMap As OutputMap
                                oMap = Item(1).OutputMap
                                oNewMap = loLib.OutputMap
                                ' Item(1) is the first library stored in this pass, whose Order
                                ' was set to "1" below. A mismatching library with templates
                                ' throws here, outside the inner Try, so the whole load fails
                                ' instead of only skipping it.
                                If oNewMap.Signature <> oMap.Signature Then
                                    ' If the new library has no templates, replace with the first library's output map
                                    If loLib.Templates.Count = 0 Then
                                        oNewMap.fReplaceOutputMap(oMap)
                                        moDoc.fMessage("The output map of Library '" & loLib.Name & "' has been automatically changed to match the output map of Library '" & Item(1).Name & "'", Document.DocMessageType.dmtInfo)
                                    Else
                                        Throw New BadOutputMapException("The output map of Library '" & loLib.Name & "' (" & oNewMap.Name & ") is incompatible with the current project")
                                    End If
                                End If
                            End If
                            If loLib.Name = "." Then
                                ' Guarantees the internal library has at least a "_Root" template.
                                If loLib.Templates.Count = 0 Then
                                    ' Try to add a blank root to it
                                    loLib.Templates.Add("_Root")
                                End If
                                ' The Internal Library is Special
                                moIntLib = loLib
                                ' Test the Library's Output Map matched first Library
                                If mcolLibs.Count > 0 Then
                                    Dim omap As OutputMap = moIntLib.OutputMap
                                    Dim oNewMap As OutputMap = Item(1).OutputMap
                                    If oNewMap.Signature <> omap.Signature Then
                                        ' If the Internal Library has no templates, replace with the project's output map
                                        If moIntLib.Templates.Count > 1 Then
                                            Throw New BadOutputMapException("The output map of Library '" & Item(1).Name & "' (" & oNewMap.Name & ") is incompatible with the current project")
                                        Else
                                            omap.fReplaceOutputMap(oNewMap)
                                            moDoc.fMessage("The output map of Library '" & Item(1).Name & "' will be used as the default map for this project", Document.DocMessageType.dmtInfo)
                                        End If
                                    End If
                                End If
                            Else
                                If lbLoaded Then
                                    moDoc.fMessage("Library '" & loLib.Name & "' loaded successfully", Document.DocMessageType.dmtInfo)
                                Else
                                    moDoc.fMessage("Library '" & loLib.Name & "' loaded, but Errors found", Document.DocMessageType.dmtWarning)
                                End If
                                ' Add the Library
                                mcolLibs.Add(loLib, loLib.Name)
                                ' Orders are rewritten as libraries are stored, so Orders 2 and 5
                                ' with nothing in between become 1 and 2.
                                modXML.SetAttribute(loLibNode, "Order", nOrder)
                                ' Increment the Order Index
                                nOrder = nOrder + 1
                            End If
                            ' Raised for the internal library as well, even though it is not added
                            ' to the collection.
                            RaiseEvent LibraryAdded(Me, New LibraryEventArgs(loLib))
                        End If
                    End If
                Loop
                ' Runs once after every node has been processed, so the Finder sees the final set
                ' of templates.
                fPopulateTemplatesFinder()
            End If
            mcolLibDocs = Nothing
        Catch oEx As Exception
            ' Rethrows so failures such as output map conflicts reach the constructor's caller.
            Throw oEx
        End Try
    End Sub

    Friend Sub fPopulateTemplatesFinder()
        ' Clear all Templates in the Finder
        moDoc.Finder.fClearCollection(FindObjectType.fotScriptTemplate)

        ' Rebuild the Collection
        Dim i As Short
        Dim loLib As Library
        ' Walks the collection by position, then adds the internal library separately because it
        ' is not in mcolLibs.
        For i = 1 To mcolLibs.Count
            loLib = mcolLibs.Item(i)
            pPopulateTemplatesFromLib(loLib)
        Next
        ' Needs pLoad to have set moIntLib; it is always set because a "." node is guaranteed
        ' before loading.
        pPopulateTemplatesFromLib(moIntLib)
    End Sub

    Private Sub pPopulateTemplatesFromLib(ByVal voLib As Library)
        Dim loFinder As FindObject = moDoc.Finder
        Dim nIndex As Short
        Dim oTmpl As ScriptTemplate
        For nIndex = 1 To voLib.Templates.Count
            oTmpl = voLib.Templates.Item(nIndex)
            ' Each template is registered under its own Key.
            loFinder.fAdd(FindObjectType.fotScriptTemplate, oTmpl.Key, oTmpl)
        Next
        loFinder = Nothing
    End Sub

    Friend Sub fPopulateFunctionsFinder()
    End Sub

    <Description("Returns the Registered Name of an unloaded, unregistered library file")> _
    Public Shared Function GetLibFileRegName(<Description("The qualified filename of the file to inspect")> ByVal vsFile As String) As String
        ' A temporary Library is used only to load and parse the file; it is not registered or
        ' added to any collection.
        Dim loLib As New Library
        Dim loXML As XmlDocument = loLib.fLoadFile(vsFile)
        Dim loNode As XmlNode = loXML.SelectSingleNode("SCRIPTLIBRARY/@RegName")
        ' Files without a SCRIPTLIBRARY root carrying a RegName attribute are rejected as
        ' incompatible.
        If loNode Is Nothing Then Throw New CouldntLoadException("The file '" & vsFile & "' is not in a compatible format")
        Return loNode.Value
    End Function

End Class


<Description("Provides information about a particular Libary during an event.")> _
Public Class LibraryEventArgs
    Inherits System.EventArgs

    <Description("The specified Library.")> _
    Public Library As Library

    <Description("Creates a new instance.")> _
    Public Sub New( _
                    <Description("The specified library.")> ByVal voLib As Library)
        ' Passed to LibraryAdded and BeforeLibraryRemove; the library is still loaded when either
        ' event fires.
        Library = voLib
    End Sub

End Class

<Description("Provides information about a particular Libary and its renaming during an event.")> _
Public Class LibraryRenameEventArgs
    Inherits LibraryEventArgs

    <Description("The old name of the specified library.")> _
    Public OldName As String

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The specified library.")> ByVal voLib As Library, _
                   <Description("The old name of the specified library.")> ByVal vsOldName As String)
        MyBase.New(voLib)
        ' The library passed in already has its new name, so OldName is the only way to reach the
        ' previous key.
        OldName = vsOldName
    End Sub

End Class
