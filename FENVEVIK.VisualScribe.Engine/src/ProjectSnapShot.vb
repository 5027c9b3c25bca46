' Captures a deep XML copy of one part of a project so that part can later be restored: a whole
' document, a library, a template, a variable definition, an element collection, an element, an
' element's properties, or just an element's name. Each constructor records a SnapShotInfo with
' the type and keys needed to find the item again, then calls pInit, which copies the XML and
' assigns a GUID key. Validate commits the snapshot to its ProjectUndo and merges it into the
' previous snapshot when both have the same action name. Rollback dispatches on the info type.
' Each branch finds the live item, replaces its XML with the saved copy and reloads the item.
Imports System

<System.ComponentModel.Description("Takes a snapshot of the state of the current project, or of part of the current project")> _
Public Class ProjectSnapShot

    Private moDoc As Document
    Private moDocXML As Xml.XmlNode
    ''' <summary>
    ''' Deep copy held in a private XmlDocument, so later edits to the live XML leave it unchanged.
    ''' </summary>
    Private moSnapshotXML As Xml.XmlNode
    Private msValidateName As String = ""
    Private mbValidated As Boolean = False
    ''' <summary>
    ''' Per-library XML copies and file names, both keyed by library name; they are filled only for
    ''' document snapshots.
    ''' </summary>
    Private mcolLibs As Collection
    ''' <summary>
    ''' Copy of the document's node cache, taken only by the document, element and
    ''' element-collection constructors and written back on their rollbacks.
    ''' </summary>
    Private mcolNodeCache As clsCollection
    Private mcolLibFiles As Collection
    Private moUndo As ProjectUndo
    Private msGUIDKey As String
    Private moElements As Elements
    Private msName As String
    Private moInfo As SnapShotInfo

    <System.ComponentModel.Description("Fired before this snapshot is automatically removed from the collection of snapshots")> _
    Public Event BeforeAutoRemove(ByVal sender As Object, ByVal e As EventArgs)

    Friend Sub fOnBeforeAutoRemove()
        RaiseEvent BeforeAutoRemove(Me, EventArgs.Empty)
    End Sub

    <System.ComponentModel.Description("Provides further information about the current Snapshot.")> _
    Public ReadOnly Property Info() As SnapShotInfo
        Get
            Return moInfo
        End Get
    End Property

    Friend Sub New(ByVal voVarDef As VarDefinition, ByVal voUndo As ProjectUndo)
        ' Linked definitions are read-only, so there is nothing to restore.
        If TypeOf voVarDef Is VarDefinitionLinked Then
            Throw New ApplicationException("Unable to Snapshot a Linked Variable Definition - Linked Variable Defininitions are Read-only")
        End If
        moDoc = voVarDef.VarDefinitions.Template.Templates.Library.Document
        moInfo = New SnapShotInfo(SnapShotType.VarDef, voVarDef.Key, voVarDef.VarDefinitions.Template.Key, voVarDef.VarDefinitions.Template.Templates.Library.Name)
        pInit(voVarDef.foXML, voUndo)
    End Sub

    Friend Sub New(ByVal voDoc As Document, ByVal voUndo As ProjectUndo)
        Dim lnLib As Integer
        Dim loLibXML As Xml.XmlDocument
        Dim loLibNode As Xml.XmlNode
        Dim loLib As Library

        moDoc = voDoc
        mcolLibs = New Collection
        mcolLibFiles = New Collection
        ' Libraries is indexed from 1 to Count.
        For lnLib = 1 To moDoc.Libraries.Count
            loLib = moDoc.Libraries.Item(lnLib)
            ' Each library's XML is imported into its own XmlDocument, so the document rollback
            ' has an independent copy.
            loLibXML = New Xml.XmlDocument
            loLibNode = loLibXML.ImportNode(loLib.foLibXML.DocumentElement, True)
            loLibXML.AppendChild(loLibNode)
            mcolLibs.Add(loLibXML, loLib.Name)
            mcolLibFiles.Add(loLib.FileName, loLib.Name)
            loLib = Nothing
        Next
        mcolNodeCache = moDoc.fCachedNodeCollection.Copy

        moInfo = New SnapShotInfo(SnapShotType.Document, "", "", "")
        pInit(moDoc.foDocXML.DocumentElement, voUndo)
    End Sub

    Friend Sub New(ByVal voLibrary As Library, ByVal voUndo As ProjectUndo)
        moDoc = voLibrary.Document
        moInfo = New SnapShotInfo(SnapShotType.Library, voLibrary.Name, "", "")
        pInit(voLibrary.foLibraryRoot, voUndo)
    End Sub

    Friend Sub New(ByVal voElement As Element, ByVal vnType As ProjectUndo.ElementSnapShotType, ByVal voUndo As ProjectUndo)
        moDoc = voElement.Document

        mcolNodeCache = moDoc.fCachedNodeCollection.Copy
        Select Case vnType
            Case ProjectUndo.ElementSnapShotType.Properties
                moInfo = New SnapShotInfo(SnapShotType.ElementProperties, voElement.Key, "", "")
                pInit(voElement.foPropertyRoot, voUndo)
            Case ProjectUndo.ElementSnapShotType.WholeElement
                moInfo = New SnapShotInfo(SnapShotType.Element, voElement.Key, "", "")
                pInit(voElement.foRoot, voUndo)
            Case Else
                moInfo = New SnapShotInfo(SnapShotType.ElementName, voElement.Key, "", "")
                msName = voElement.Name
                ' A name-only snapshot stores no XML, so moSnapshotXML stays Nothing and rollback
                ' restores only msName.
                pInit(Nothing, voUndo)
        End Select
    End Sub

    Friend Sub New(ByVal voElements As Elements, ByVal voUndo As ProjectUndo)
        moDoc = voElements.Document
        ' An element collection is found again by its sub-element info key together with its
        ' parent element's key.
        moInfo = New SnapShotInfo(SnapShotType.Elements, voElements.SubElementInfo.Key, voElements.ParentElement.Key, "")
        mcolNodeCache = moDoc.fCachedNodeCollection.Copy
        pInit(voElements.foXML, voUndo)
    End Sub

    Friend Sub New(ByVal voTemplate As ScriptTemplate, ByVal voUndo As ProjectUndo)
        moDoc = voTemplate.Templates.Library.Document
        moInfo = New SnapShotInfo(SnapShotType.Template, voTemplate.Key, voTemplate.Templates.Library.Name, "")
        pInit(voTemplate.foXML, voUndo)
    End Sub

    <System.ComponentModel.Description("Submits the current snapshot as a valid snapshot.")> _
    Public Function Validate(<System.ComponentModel.Description("Provides a display name for the current snapshot.")> _
                       ByVal vsActionName As String, _
                           <System.ComponentModel.Description("When true, always submits the current snapshot as a valid snapshot.")> _
                            Optional ByVal vbAlwaysUse As Boolean = False) As ProjectSnapShot
        Dim loLast As ProjectSnapShot
        Dim lbUse As Boolean = False

        ' A snapshot that is already validated skips all work, and the function then returns
        ' Nothing.
        If Me.mbValidated = False Then

            moUndo.fAboutToValidate(Me)
            ' LastValidated is read after fAboutToValidate has been notified.
            loLast = moUndo.LastValidated

            ' Example: if "Typing" follows another "Typing" snapshot, the new one is removed and
            ' the earlier one is returned, so both edits undo as one step; vbAlwaysUse, a
            ' different name or no earlier snapshot all keep it.
            If vbAlwaysUse Then
                lbUse = True
            ElseIf loLast IsNot Nothing Then
                If loLast.msValidateName <> vsActionName Then
                    lbUse = True
                End If
            Else
                lbUse = True
            End If

            If lbUse Then
                Me.msValidateName = vsActionName
                Me.mbValidated = True
                moUndo.LastValidated = Me
                moUndo.fValidCountInc()
                Validate = Me
            Else
                ' The discarded snapshot is still marked validated, so repeating the call does
                ' nothing.
                moUndo.Remove(Me)
                Me.msValidateName = vsActionName
                Me.mbValidated = True
                Validate = loLast
            End If
        End If
    End Function

    <System.ComponentModel.Description("Returns the Action name or Display name of the Snapshot.")> _
    Public ReadOnly Property ActionName() As String
        Get
            Return Me.msValidateName
        End Get
    End Property

    <System.ComponentModel.Description("Returns True if the snapshot has been validated with the .Validate method.")> _
    Public ReadOnly Property Validated() As Boolean
        Get
            Return Me.mbValidated
        End Get
    End Property

    Private Sub pInit(ByVal voXML As Xml.XmlNode, ByVal voUndo As ProjectUndo)
        If voXML IsNot Nothing Then
            Dim loDoc As New Xml.XmlDocument
            moDocXML = voXML
            ' The deep import copies the whole subtree, and appending it as root makes loDoc its
            ' OwnerDocument, which pRollBackDocument passes to fReLoad.
            moSnapshotXML = loDoc.ImportNode(voXML, True)
            loDoc.AppendChild(moSnapshotXML)
        End If
        moUndo = voUndo
        ' Every snapshot gets a fresh GUID, returned by sKey.
        msGUIDKey = System.Guid.NewGuid.ToString
    End Sub

    Friend Function sKey() As String
        Return msGUIDKey
    End Function

    Friend WriteOnly Property fProjectUndo() As ProjectUndo
        Set(ByVal Value As ProjectUndo)
            moUndo = Value
        End Set
    End Property

    <System.ComponentModel.Description("Returns the ProjectUndo object to which this snapshot belongs.")> _
    Public Function ProjectUndo() As ProjectUndo
        Return moUndo
    End Function

    ''' <summary>
    ''' Each handled type exits early, so only an unmatched type reaches the exception below.
    ''' </summary>
    Friend Sub Rollback()
        Select Case moInfo.Type
            Case SnapShotType.Document
                pRollBackDocument()
                Exit Sub
            Case SnapShotType.Template
                pRollBackTemplate()
                Exit Sub
            Case SnapShotType.VarDef
                pRollBackVarDef()
                Exit Sub
            Case SnapShotType.Elements
                pRollBackElements()
                Exit Sub
            Case SnapShotType.ElementName
                pRollBackElement(ProjectUndo.ElementSnapShotType.Name)
                Exit Sub
            Case SnapShotType.Element
                pRollBackElement(ProjectUndo.ElementSnapShotType.WholeElement)
                Exit Sub
            Case SnapShotType.ElementProperties
                pRollBackElement(ProjectUndo.ElementSnapShotType.Properties)
                Exit Sub
            Case SnapShotType.Library
                pRollBackLibrary()
                Exit Sub
        End Select
        Throw New ApplicationException("Not yet implemented")
    End Sub

    Private Sub pRollBackLibrary()
        Dim loLib As Library
        Dim loXML As Xml.XmlNode

        loLib = CType(moInfo.FindItem(moDoc), Library)
        loXML = poRollBackXML(loLib.foLibraryRoot, moSnapshotXML)
        loLib.fReload(loXML)
    End Sub

    Private Sub pRollBackElements()
        Dim loElements As Elements
        Dim loXML As Xml.XmlNode

        loElements = CType(moInfo.FindItem(moDoc), Elements)
        loXML = poRollBackXML(loElements.foXML, moSnapshotXML)
        ' The node cache is restored before the collection reloads from the swapped XML.
        moDoc.fCachedNodeCollection = mcolNodeCache
        loElements.fReload(loXML)
    End Sub

    Private Sub pRollBackElement(ByVal vnType As ProjectUndo.ElementSnapShotType)
        Dim loElement As Element
        Dim loXML As Xml.XmlNode
        loElement = CType(moInfo.FindItem(moDoc), Element)
        ' The cache is restored for every element variant, including the name-only case.
        moDoc.fCachedNodeCollection = mcolNodeCache
        Select Case vnType
            Case ProjectUndo.ElementSnapShotType.Properties
                loXML = poRollBackXML(loElement.foPropertyRoot, moSnapshotXML)
                ' fReloadProperties takes no XML argument; it runs after the property root has
                ' been replaced in place.
                loElement.fReloadProperties()
            Case ProjectUndo.ElementSnapShotType.WholeElement
                loXML = poRollBackXML(loElement.foRoot, moSnapshotXML)
                loElement.fReload(loXML)
            Case Else
                loElement.fSetNameNoEvent(msName)
        End Select

    End Sub

    Private Sub pRollBackTemplate()
        Dim loTemplate As ScriptTemplate
        Dim loXML As Xml.XmlNode

        loTemplate = CType(moInfo.FindItem(moDoc), ScriptTemplate)
        loXML = poRollBackXML(loTemplate.foXML, moSnapshotXML)
        loTemplate.fReload(loXML)
    End Sub

    Private Sub pRollBackVarDef()
        Dim loVarDef As VarDefinition
        Dim loXML As Xml.XmlNode

        loVarDef = CType(moInfo.FindItem(moDoc), VarDefinition)
        loXML = poRollBackXML(loVarDef.foXML, moSnapshotXML)
        loVarDef.fReload(loVarDef.VarDefinitions, loXML)
    End Sub

    Private Sub pRollBackDocument()
        ' A document rollback does no node swap and reloads from the snapshot's own XmlDocument,
        ' together with the saved cache, library XML and file names.
        moDoc.fReLoad(moSnapshotXML.OwnerDocument, mcolNodeCache, mcolLibs, mcolLibFiles)
    End Sub

    Private Function poRollBackXML(ByVal voOldXML As Xml.XmlNode, ByVal voNewXML As Xml.XmlNode) As Xml.XmlNode
        Dim loNew As Xml.XmlNode

        ' A node from another XmlDocument cannot be inserted directly, so it is imported first;
        ' ReplaceChild needs the old node to still have a parent.
        loNew = voOldXML.OwnerDocument.ImportNode(voNewXML, True)
        voOldXML.ParentNode.ReplaceChild(loNew, voOldXML)

        Return loNew
    End Function

    <System.ComponentModel.Description("Returns the Action name or Display name of the Snapshot.")> _
    Public Overrides Function ToString() As String
        ' Empty until Validate sets the action name.
        Return ActionName
    End Function
End Class
