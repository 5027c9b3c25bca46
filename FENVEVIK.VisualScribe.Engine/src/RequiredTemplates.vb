' Maps aliases to ScriptTemplates and mirrors that map in XML as PTEMPLATE nodes under
' PARENTTEMPLATES. The constructor gets that node through AddSingleNode and rebuilds the
' dictionary from it, resolving each stored Key through the document's Finder. Add and Remove
' update the XML and the dictionary together. Every non-null template entered has its
' evReplacedWith and BeforeDelete events handled, so a deleted template drops out of the
' collection and a replacement is swapped in under the same alias. pAddToDictionary and
' pRemoveFromDictionary keep that handler wiring in step with dictionary membership.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.ComponentModel

<Description("Maintains a collection of Required Containers")> Public Class RequiredTemplates
    Inherits DictionaryBase

#Region "Class Variable Declarations"
    Private moXML As XmlNode
    Private moTemplate As ScriptTemplate
    Private moParentTemplates As XmlNode

#End Region 'Class Variable Declarations

#Region "Constants"
    Private Const PARENT_TEMPLATE As String = "PTEMPLATE"
#End Region 'Constants

#Region "Constructors"
    Friend Sub New(ByVal voTemplate As ScriptTemplate, ByVal voNode As XmlNode)
        moXML = voNode
        moTemplate = voTemplate
        moParentTemplates = AddSingleNode(moXML, "PARENTTEMPLATES")
        pLoad()
    End Sub
#End Region 'Constructors

#Region "Methods"

    ''' <summary>
    ''' Clears the dictionary first so a reload cannot collide with old entries. Each node gives the
    ''' alias from its Alias attribute and the template from its Key attribute. Two nodes with the
    ''' same Alias would make Dictionary.Add throw ArgumentException.
    ''' </summary>
    Private Sub pLoad()
        Dictionary.Clear()
        Dim oNode As XmlNode
        Dim oTempl As ScriptTemplate
        Dim oNodes As XmlNodeList = moParentTemplates.SelectNodes(PARENT_TEMPLATE)
        Dim sKey As String
        For Each oNode In oNodes
            sKey = GetAttribute(oNode, "Alias")
            With moTemplate.Templates().Library().Document()
                oTempl = CType(.Finder().Item(FindObjectType.fotScriptTemplate, GetAttribute(oNode, "Key")), ScriptTemplate)
            End With
            pAddToDictionary(sKey, oTempl)
        Next oNode

    End Sub

    <Description("Returns the specified Required Container")> Public Function Item( _
                        <Description("The alias of the Required Container to be returned")> _
                        ByVal vsAlias As String) As ScriptTemplate
        ' The underlying dictionary returns Nothing for an alias it does not hold, so an unknown
        ' alias yields Nothing rather than an exception.
        Item = CType(Dictionary(vsAlias), ScriptTemplate)
    End Function

    <Description("Adds a Container Script Template to the collection")> Public Sub Add( _
                        <Description("The Script Template to be added")> ByVal voScriptTemplate As ScriptTemplate, _
                        <Description("The Alias to which it can be referenced in the Input Script")> ByVal vsAlias As String)

        ' A duplicate alias is rejected before any XML is written, so the XML and the dictionary
        ' stay in step; keys use the dictionary's default case-sensitive comparison.
        If Dictionary.Contains(vsAlias) Then
            Throw New AlreadyInCollectionException("This alias is already present")
        Else
            ' The node is keyed by Alias and stores the template's Key, which is what pLoad later
            ' resolves through the Finder.
            Dim oNewNode As XmlNode = AddUniqueNode(moParentTemplates, PARENT_TEMPLATE, "Alias", vsAlias)
            SetAttribute(oNewNode, "Key", voScriptTemplate.Key)
            pAddToDictionary(vsAlias, voScriptTemplate)
        End If

    End Sub

    ''' <summary>
    ''' Attaches one pair of handlers per entry. pRemoveFromDictionary detaches exactly that pair,
    ''' so every add needs a matching remove or the template keeps this collection subscribed.
    ''' </summary>
    Private Sub pAddToDictionary(ByVal vsAlias As String, ByVal voScriptTemplate As ScriptTemplate)
        Dictionary.Add(vsAlias, voScriptTemplate)
        If Not voScriptTemplate Is Nothing Then
            AddHandler voScriptTemplate.evReplacedWith, AddressOf Me.RefTemplate_evReplacedWith
            AddHandler voScriptTemplate.BeforeDelete, AddressOf Me.RefTemplate_BeforeDelete
        End If
    End Sub

    Private Sub pRemoveFromDictionary(ByVal vsAlias As String, ByVal voScriptTemplate As ScriptTemplate)
        Dictionary.Remove(vsAlias)
        If Not voScriptTemplate Is Nothing Then
            RemoveHandler voScriptTemplate.evReplacedWith, AddressOf Me.RefTemplate_evReplacedWith
            RemoveHandler voScriptTemplate.BeforeDelete, AddressOf Me.RefTemplate_BeforeDelete
        End If
    End Sub

    <Description("Removes a Container Script Template from the collection")> Public Sub Remove( _
                        <Description("The Alias identifying the Script Template")> ByVal vsAlias As String)

        ' Removal is driven by the XML node: if no PTEMPLATE carries the alias, neither the XML
        ' nor the dictionary changes.
        Dim oNode As XmlNode = moParentTemplates.SelectSingleNode("PTEMPLATE[@Alias = '" & vsAlias & "']")
        If Not oNode Is Nothing Then
            oNode.ParentNode.RemoveChild(oNode)
            ' Item is read before the entry goes so that the template's handlers can be detached.
            pRemoveFromDictionary(vsAlias, Item(vsAlias))
        End If
    End Sub

    ''' <summary>
    ''' Raised by a referenced template just before deletion; its alias is removed from both the XML
    ''' and the dictionary. A template not held here gives an empty entry whose Value is Nothing, so
    ''' nothing happens.
    ''' </summary>
    Private Sub RefTemplate_BeforeDelete(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oEnt As DictionaryEntry = poFindTemplate(CType(sender, ScriptTemplate))
        If Not oEnt.Value Is Nothing Then Remove(CStr(oEnt.Key))

    End Sub

    ''' <summary>
    ''' Keeps the alias but moves it to the new template, detaching the handlers from the old
    ''' template and attaching them to the new one; only the dictionary is touched here.
    ''' </summary>
    Private Sub RefTemplate_evReplacedWith(ByVal sender As Object, ByVal voNewTemplate As ScriptTemplate)

        Dim oEnt As DictionaryEntry = poFindTemplate(CType(sender, ScriptTemplate))
        If Not oEnt.Value Is Nothing Then
            pRemoveFromDictionary(CStr(oEnt.Key), _
                                  CType(oEnt.Value, ScriptTemplate))
            pAddToDictionary(CStr(oEnt.Key), voNewTemplate)
        End If

    End Sub

    ''' <summary>
    ''' Linear scan comparing by reference; returns the first matching entry, or a default
    ''' DictionaryEntry with Key and Value both Nothing when none matches.
    ''' </summary>
    Private Function poFindTemplate(ByVal voTemplate As ScriptTemplate) As DictionaryEntry
        Dim oEnt As DictionaryEntry
        For Each oEnt In Me
            If oEnt.Value Is voTemplate Then
                poFindTemplate = oEnt
                Exit For
            End If
        Next oEnt
    End Function

#End Region 'Methods

End Class
