' Keeps a template's required predefined project properties as ROOTPROPERTY nodes under a
' ROOTPROPERTIES element in the template's XML, and hands the same XML to RequiredTemplates for
' the required parent templates. Each node stores the property's Key, plus a LibKey when the
' property lives in a library other than the template's own. Lookups resolve a node back to a
' VarDefinition through the document's loaded libraries. Add and delete notify the template before
' raising their events. The Friend helpers repair or pin down entries that have no LibKey when
' properties move between libraries.
Option Explicit On
Imports System.ComponentModel
Imports System.Xml

''' <summary>
''' Maintains a collection of Required Project Properties and Parent Templates.
''' </summary>
<Description("Maintains a collection of Required Project Properties and Parent Templates.")> _
Public Class RequiredItems
    Private moTemplate As ScriptTemplate
    Private moXML As XmlNode
    ''' <summary>
    ''' The ROOTPROPERTIES element; every count, index and key lookup runs against its ROOTPROPERTY
    ''' children.
    ''' </summary>
    Private moProps As XmlNode
    Private moReqParents As RequiredTemplates

    ''' <summary>
    ''' Raised when a Predefined Project Property is added
    ''' </summary>
    <Description("Raised when a Predefined Project Property is added")> _
    Public Event PredefinedPropertyAdded(ByVal sender As Object, ByVal e As VarDefinitions.VarDefNewNameEventArgs)

    ''' <summary>
    ''' Raised when a Predefined Project Property is removed
    ''' </summary>
    <Description("Raised when a Predefined Project Property is removed")> _
    Public Event PredefinedPropertyRemoved(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Adds a Required Project Property.
    ''' </summary>
    ''' <param name="voVarDef">The Project Property definition to add.</param>
    <Description("Adds a Required Project Property.")> _
    Public Function PredefinedPropertyAdd(<Description("The Project Property definition to add.")> ByVal voVarDef As VarDefinition) As VarDefinition
        ' Only definitions held in their own library's PreDefinedProjectProperties collection are
        ' accepted.
        If voVarDef.VarDefinitions IsNot voVarDef.VarDefinitions.Template.Templates.Library.PreDefinedProjectProperties Then
            Throw New ApplicationException("Variable Definition is not a predefined Project Property")
        End If
        Dim oNode As XmlNode
        With voVarDef
            oNode = AddUniqueNode(moProps, "ROOTPROPERTY", "Key", .Key)
            ' A missing LibKey means the property belongs to the template's own library, so the
            ' name is written only for properties from another library.
            If .VarDefinitions.Template.Templates.Library IsNot moTemplate.Templates.Library Then
                SetAttribute(oNode, "LibKey", .VarDefinitions.Template.Templates.Library.Name)
            End If
        End With
        ' The template is told before listeners hear the event, so handlers see the updated
        ' requirements.
        moTemplate.fReqPropertiesChanged()
        RaiseEvent PredefinedPropertyAdded(Me, New VarDefinitions.VarDefNewNameEventArgs(voVarDef.Name))
        Return voVarDef
    End Function

    ''' <summary>
    ''' Returns the number of Required Predefined Project Properties.
    ''' </summary>
    <Description("Returns the number of Required Predefined Project Properties.")> _
    Public Function PredefinedPropertyCount() As Integer
        PredefinedPropertyCount = moProps.SelectNodes("ROOTPROPERTY").Count
    End Function

    ''' <summary>
    ''' Returns the specified Required Predefined Project Property.
    ''' </summary>
    ''' <param name="vvKey">The key or index identifying the item.</param>
    <Description("Returns the specified Required Predefined Project Property.")> _
    Public Function PredefinedPropertyItem(<Description("The key or index identifying the item.")> ByVal vvKey As Object) As VarDefinition
        Dim oNode As XmlNode
        oNode = foGetRequiredPropertyNode(vvKey)
        Dim oLib As Library
        Dim oItem As VarDefinition
        Dim oLibProps As Library = moTemplate.Templates.Library
        ' A key or index that matches no node leaves oItem as Nothing, so the caller gets Nothing
        ' rather than an exception.
        If oNode IsNot Nothing Then
            Dim sLib As String
            sLib = GetAttribute(oNode, "LibKey")
            If sLib <> "" Then
                oLib = oLibProps.Document.Libraries.Item(sLib)
                If oLib Is Nothing Then
                    Throw New LibNotLoadedException("Required Property not found - Library '" & sLib & "' not loaded", sLib)
                End If
            End If
            ' With no LibKey, the lookup falls back to the template's own library.
            If oLib Is Nothing Then oLib = moTemplate.Templates.Library
            oItem = oLib.PreDefinedProjectProperties.ItemFromKey(GetAttribute(oNode, "Key"))
            If oItem Is Nothing Then
                Throw New BadReferenceException("Required Property definition not found")
            End If
        End If
        oLibProps = Nothing
        PredefinedPropertyItem = oItem
    End Function

    ''' <summary>
    ''' Looks for entries without a LibKey that no longer resolve in the template's library. For
    ''' each one, it copies the definition with the same Key from voFromLibrary into the template's
    ''' library. It returns True if at least one definition was copied. Lookup failures are
    ''' swallowed, so an unresolved entry is simply treated as missing.
    ''' </summary>
    Friend Function fbCopyDefaultPropertyLibs(ByVal voFromLibrary As Library) As Boolean
        Dim bFound As Boolean = False
        Dim nIdx As Integer
        For nIdx = 1 To PredefinedPropertyCount()
            Dim oPropDef As VarDefinition = Nothing
            Try
                oPropDef = PredefinedPropertyItem(nIdx)
            Catch ex As Exception

            End Try
            If oPropDef Is Nothing Then
                Dim oXML As XmlNode = foGetRequiredPropertyNode(nIdx)
                Dim sLib As String = GetAttribute(oXML, "LibKey")
                ' Entries that name a library are skipped, because copying into the template's own
                ' library would not satisfy them.
                If sLib = "" Then
                    Dim oCopyFrom As VarDefinition = Nothing
                    Try
                        oCopyFrom = voFromLibrary.PreDefinedProjectProperties.ItemFromKey(GetAttribute(oXML, "Key"))
                    Catch e As Exception
                    End Try

                    If oCopyFrom IsNot Nothing Then
                        moTemplate.Templates.Library.PreDefinedProjectProperties.foCopyFrom(oCopyFrom)
                        bFound = True
                    End If
                End If
            End If
        Next
        fbCopyDefaultPropertyLibs = bFound
    End Function

    ''' <summary>
    ''' Writes voToLibrary's name into the LibKey of each entry that has none, and returns True if
    ''' any entry changed. When vbCheckForValidity is False, every entry without a LibKey is
    ''' renamed. When it is True, only those that fail to resolve are renamed.
    ''' </summary>
    Friend Function fbExplicityNamePropertyLibs(ByVal voToLibrary As Library, ByVal vbCheckForValidity As Boolean) As Boolean
        Dim bFound As Boolean = False
        Dim nIdx As Integer
        For nIdx = 1 To PredefinedPropertyCount()
            Dim oPropDef As VarDefinition = Nothing
            If vbCheckForValidity Then
                Try
                    oPropDef = PredefinedPropertyItem(nIdx)
                Catch ex As Exception

                End Try
            End If
            If oPropDef Is Nothing Then
                Dim oXML As XmlNode = foGetRequiredPropertyNode(nIdx)

                Dim sLib As String = GetAttribute(oXML, "LibKey")
                If sLib = "" Then
                    SetAttribute(oXML, "LibKey", voToLibrary.Name)
                    bFound = True
                End If
            End If
        Next
        fbExplicityNamePropertyLibs = bFound
    End Function


    ''' <summary>
    ''' Removes the Predefined Project Property from the collection.
    ''' </summary>
    ''' <param name="vvKey">The key or index identifying the item.</param>
    <Description("Removes the Predefined Project Property from the collection.")> _
    Public Sub PredefinedPropertyDelete(<Description("The key or index identifying the item.")> ByVal vvKey As Object)
        Dim oNode As XmlNode
        oNode = foGetRequiredPropertyNode(vvKey)
        ' The template update and the removal event still happen even when no node matched vvKey.
        If oNode IsNot Nothing Then oNode.ParentNode.RemoveChild(oNode)
        moTemplate.fReqPropertiesChanged()
        RaiseEvent PredefinedPropertyRemoved(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns the Required Containers collection.
    ''' </summary>
    <Description("Returns the Required Containers collection.")> _
    Public Function ParentTemplates() As RequiredTemplates
        ParentTemplates = moReqParents
    End Function

    ''' <summary>
    ''' A String is matched against the Key attribute, and any other value is treated as a 1-based
    ''' index. For example, index 1 reads SelectNodes item 0.
    ''' </summary>
    Friend Function foGetRequiredPropertyNode(ByVal vvKey As Object) As XmlNode
        Dim oXML As XmlNode
        Select Case VarType(vvKey)
            Case VariantType.String
                oXML = moProps.SelectSingleNode("ROOTPROPERTY[@Key = '" & vvKey & "']")
            Case Else
                oXML = CType(moProps.SelectNodes("ROOTPROPERTY").Item(vvKey - 1), XmlNode)
        End Select
        foGetRequiredPropertyNode = oXML
    End Function

    Friend Sub New(ByVal voTemplate As ScriptTemplate, ByVal voNode As XmlNode)
        moXML = voNode
        moTemplate = voTemplate
        ' RequiredTemplates is built on the same template node, so both kinds of requirement share
        ' one XML element.
        moProps = AddSingleNode(moXML, "ROOTPROPERTIES")
        moReqParents = New RequiredTemplates(moTemplate, moXML)
    End Sub

End Class
