' Loads named database connection strings and per-node connection assignments from an XML settings
' file beside the assembly, keeps them in memory and writes them back on Save. The constructor
' opens or creates the file, then pInit fills the list with DBConnectionItem objects and
' mcolNodesDict with ConForNode entries keyed by element and node key. The default property reads
' and changes those assignments, and Save rebuilds the CONNECTIONS section from the current list
' and dictionary.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

<Description("Provides a collection of DBConnectionItem objects")> _
Public Class DBConnectionCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Document element of the settings file; the CONNECTIONS section is found or added under it.
    ''' </summary>
    Private moRoot As XmlNode
    Private moDoc As SecureXMLFile
    ''' <summary>
    ''' Maps a key such as "E1/N2" to the ConForNode holding the connection assigned to that element
    ''' and node.
    ''' </summary>
    Private mcolNodesDict As New Utility.LookupDictionary

    <Description("Creates a new instance")> _
    Public Sub New()
        Dim lroot As XmlNode

        ' Any failure to open or read the existing file, including a missing file, falls back to a
        ' new document with an empty SETTINGS root.
        Try
            moDoc = New SecureXMLFile(XMLFilename, False)
            lroot = moDoc.Document.DocumentElement
        Catch ex As Exception
            moDoc = New SecureXMLFile(XMLFilename, True)
            lroot = moDoc.Document.CreateElement("SETTINGS")
            moDoc.Document.AppendChild(lroot)
        End Try
        moRoot = lroot
        pInit()
    End Sub

    Private Function XMLFilename() As String
        ' The settings file is always looked for in the folder the assembly was loaded from.
        Return Path.GetDirectoryName(Me.GetType.Assembly.Location) & "\RETDBSettings.sxml"
    End Function

    Private Sub pInit()
        Dim lroot As XmlNode
        Dim lnOverrides As XmlNodeList, lnOverride As XmlNode, loCon As DBConnectionItem
        Dim lnProps As XmlNodeList, lnProp As XmlNode
        Dim lsElemKey As String, lsNodeKey As String

        lroot = AddSingleNode(moRoot, "CONNECTIONS")
        lnOverrides = lroot.SelectNodes("CONNECTION")
        For Each lnOverride In lnOverrides
            loCon = New DBConnectionItem(GetAttribute(lnOverride, "Name"), GetAttribute(lnOverride, "ConStr"))
            List.Add(loCon)
            ' Only PROPERTY entries under a PROPERTIES node typed OleDBConnection count as node
            ' assignments; other PROPERTIES nodes are ignored.
            lnProps = lnOverride.SelectNodes("PROPERTIES[@Type='OleDBConnection']/PROPERTY")
            For Each lnProp In lnProps
                lsElemKey = GetAttribute(lnProp, "Element")
                lsNodeKey = GetAttribute(lnProp, "Node")
                ' When two PROPERTY entries map the same element and node, the first one read is
                ' kept and the ArgumentException from the later Add is swallowed.
                Try
                    mcolNodesDict.Add(New ConForNode(loCon, lsElemKey, lsNodeKey), psNodeStringKey(lsElemKey, lsNodeKey))
                Catch ex As System.ArgumentException
                    'present already
                End Try
            Next
        Next
    End Sub

    Private Function psNodeKey(ByVal voNode As Engine.Node) As String
        Return psNodeStringKey(voNode.NodeOfElement.Key, voNode.NodeOfVarDef.Key)
    End Function
    ''' <summary>
    ''' Builds the dictionary key: element "E1" and node "N2" give "E1/N2". Load, lookup and
    ''' assignment all use this form.
    ''' </summary>
    Private Function psNodeStringKey(ByVal vsElem As String, ByVal vsNode As String) As String
        Return vsElem & "/" & vsNode
    End Function

    <Description("Adds a new item")> _
    Public Sub Add(<Description("The connection item to add")> _
                        ByVal voCon As DBConnectionItem)
        List.Add(voCon)
    End Sub
    <Description("Returns true if the specified item is a member of this list")> _
    Public Function Contains(<Description("The item to be tested")> _
                                ByVal voItem As DBConnectionItem) As Boolean
        Return List.Contains(voItem)
    End Function
    <Description("Returns a member of the list")> _
    Public Function Item(<Description("The index of the item to retrieve (0-based)")> _
                                    ByVal vnIndex As Integer) As DBConnectionItem
        Return List.Item(vnIndex)
    End Function
    <Description("Removes the specified item from the list")> _
    Public Sub Remove(<Description("The item to remove")> _
                            ByVal voItem As DBConnectionItem)
        List.Remove(voItem)
    End Sub
    <Description("Saves any changes back to the XML source")> _
    Public Sub Save()
        Dim loCon As DBConnectionItem
        Dim lnOverrides As XmlNode, lnOverride As XmlNode, lnProps As XmlNode, lnProp As XmlNode
        Dim dentry As DictionaryEntry
        Dim lConForNode As ConForNode

        lnOverrides = AddSingleNode(moRoot, "CONNECTIONS")
        ' Clears the section so it is rebuilt only from the in-memory list; the rest of the
        ' document is left as it was.
        lnOverrides.RemoveAll()
        For Each loCon In Me
            lnOverride = AddNode(lnOverrides, "CONNECTION")
            SetAttribute(lnOverride, "Name", loCon.Name)
            SetAttribute(lnOverride, "ConStr", loCon.ConnectionStr)

            'see if this connection is in the props
            lnProps = Nothing
            ' Scans every assignment and writes those whose connection is this exact instance, so
            ' assignments to items no longer in the list are dropped from the file.
            For Each dentry In mcolNodesDict
                lConForNode = dentry.Value
                If lConForNode.Con Is loCon Then
                    ' PROPERTIES is created lazily on the first match, so a connection without
                    ' assignments gets no PROPERTIES node.
                    If lnProps Is Nothing Then
                        lnProps = AddUniqueNode(lnOverride, "PROPERTIES", "Type", "OleDBConnection")
                    End If
                    lnProp = AddNode(lnProps, "PROPERTY")
                    SetAttribute(lnProp, "Element", lConForNode.ElemKey)
                    SetAttribute(lnProp, "Node", lConForNode.NodeKey)
                End If
            Next
        Next
        ' Nothing reaches disk until this call; changes made through Add, Remove or the default
        ' property are held in memory only.
        moDoc.Save()
    End Sub

    ''' <summary>
    ''' Pairs a connection with the element and node keys it is assigned to, so Save can write those
    ''' keys back.
    ''' </summary>
    Private Class ConForNode
        Public Con As DBConnectionItem
        Public ElemKey As String
        Public NodeKey As String
        Public Sub New()
        End Sub

        Public Sub New(ByVal voCon As DBConnectionItem, ByVal vsElem As String, ByVal vsNode As String)
            Con = voCon : ElemKey = vsElem : NodeKey = vsNode
        End Sub

    End Class

    <Description("Returns the connection to be used for a specific node. All other node types return Nothing")> _
    Default Public Property ConnectionForNode(ByVal voNode As Engine.Node) As DBConnectionItem
        Get
            ' For an unmapped node the lookup error is skipped and lt stays Nothing, so the error
            ' from lt.Con is skipped too and the second Return yields Nothing.
            On Error Resume Next
            Dim lt As ConForNode
            lt = mcolNodesDict.Item(psNodeKey(voNode))
            Return lt.Con
            Return Nothing
        End Get
        Set(ByVal value As DBConnectionItem)
            ' Only items already in the list may be assigned, because Save writes assignments only
            ' under the list's own connections.
            If Not Contains(value) Then Throw New ArgumentException("The specified Connection Item is not a member of the collection")
            ' Any existing mapping is removed first so the Add below does not fail on a duplicate
            ' key; the node is reassigned.
            If ConnectionForNode(voNode) IsNot Nothing Then
                mcolNodesDict.Remove(psNodeKey(voNode))
            End If
            mcolNodesDict.Add(New ConForNode(value, voNode.NodeOfElement.Key, voNode.NodeOfVarDef.Key), psNodeKey(voNode))
        End Set
    End Property

End Class
