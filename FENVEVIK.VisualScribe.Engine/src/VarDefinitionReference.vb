' Holds a key that names a VarDefinition and resolves it against the definitions reachable from a
' context template. The key is read from a CustomProperty sub-item's "Key" value, from an XML
' node's inner text, from a plain string, or from another reference. Save writes it back to
' whichever of those sources backs the instance. FindVarReference builds and caches a collection
' of every available VarDefinition, keyed by Key, on its first call and then looks the key up in
' it.
Imports System.ComponentModel

''' <summary>Provides a Reference to a VarDefinition.</summary>
<Description("Provides a Reference to a VarDefinition.")> _
Public Class VarDefinitionReference
  Private msRefKey As String
  Private msDisplayName As String
  Private moRefXML As System.Xml.XmlNode
  Private moRefCP As CustomProperty

  ''' <summary>
  ''' Built only on the first FindVarReference call and never rebuilt, so later calls ignore their
  ''' context argument and do not see definitions added afterwards.
  ''' </summary>
  Private mcolAllVarDefs As Microsoft.VisualBasic.Collection

  ''' <summary>Fired when the .ReferenceKey property changes.</summary>
  <Description("Fired when the .ReferenceKey property changes.")> _
  Public Event RefKeyChanged(ByVal sender As Object, ByVal e As EventArgs)

  ''' <summary>Creates a new instance.</summary>
  <Description("Creates a new instance.")> _
  Public Sub New(<Description("The Property VarDefinition that contains the Reference Key.")> ByVal voPropertyVarDef As VarDefinition, _
                 <Description("The XML Sub Key within the Property VarDefinition.")> ByVal vsSubKey As String, _
                 <Description("A string providing a short description to indicate what is being referenced.")> ByVal vsDisplayName As String)
    ' The CustomProperty is kept so that Save can write an edited key back under the same "Key"
    ' value.
    moRefCP = voPropertyVarDef.Configuration.SubItem(vsSubKey)
    msRefKey = moRefCP.Value("Key")
    msDisplayName = vsDisplayName
  End Sub
  ''' <summary>Creates a new instance.</summary>
  <Description("Creates a new instance.")> _
  Public Sub New(<Description("An XMLNode that conatins the Reference Key.")> ByVal voValueNode As System.Xml.XmlNode, _
                 <Description("A string providing a short description to indicate what is being referenced.")> ByVal vsDisplayName As String)
    ' A reference built from an XML node saves back into that node's inner text.
    moRefXML = voValueNode
    msRefKey = moRefXML.InnerText
    msDisplayName = vsDisplayName
  End Sub
  ''' <summary>Creates a new instance.</summary>
  <Description("Creates a new instance.")> _
  Public Sub New(<Description("The Reference Key.")> ByVal vsReferenceKey As String, _
                 <Description("A string providing a short description to indicate what is being referenced.")> ByVal vsDisplayName As String)
    ' With neither an XML node nor a CustomProperty set, Save has nothing to write to for this
    ' instance.
    msDisplayName = vsDisplayName
    msRefKey = vsReferenceKey
  End Sub
  ''' <summary>Creates a new instance.</summary>
  <Description("Creates a new instance.")> _
  Public Sub New(<Description("An existing Reference to be copied.")> ByVal voCopyFrom As VarDefinitionReference)
    ' The copy holds the same XML node and CustomProperty as the original, so saving either one
    ' writes to the same source; the cached collection is not copied and is rebuilt on first
    ' lookup.
    With voCopyFrom
      msDisplayName = .DisplayName
      moRefCP = .moRefCP
      msRefKey = .ReferenceKey
      moRefXML = .moRefXML
    End With
  End Sub
  ''' <summary>Returns the VarDefinition referenced as defined by the Reference Key.</summary>
  <Description("Returns the VarDefinition referenced as defined by the Reference Key.")> _
  Public Function FindVarReference(<Description("The context from where to begin the search.")> ByVal voContextVarDef As VarDefinition) As VarDefinition
    ' A context is required only on the first call; once the collection is cached, Nothing is
    ' accepted.
    If mcolAllVarDefs Is Nothing Then
      If voContextVarDef Is Nothing Then
        Throw New ApplicationException("Unable to find Reference - Template context specified for this instance")
      Else
        'find all VarDefnitions defined within the
        'same Template as the ContextVarDef and store
        'them in the collection
        mcolAllVarDefs = pcolGetAllAvailVarDefs(voContextVarDef.VarDefinitions.Template, voContextVarDef)
      End If
    End If


    If Me.ReferenceKey = "" Then
      Throw New NullReferenceException(Me.DisplayName & " not yet specified.")
    End If


    Try
      ' The Collection indexer throws for an absent key, and the catch rewords that using
      ' DisplayName, e.g. a DisplayName of "Source Field" gives "Source Field not found.".
      Return CType(mcolAllVarDefs(Me.ReferenceKey), VarDefinition)
    Catch ex As Exception
      Throw New ApplicationException(Me.DisplayName & " not found.")
    End Try
  End Function
  ''' <summary>The display name of the item.</summary>
  <Description("The display name of the item.")> _
  Public ReadOnly Property DisplayName() As String
    Get
      Return msDisplayName
    End Get
  End Property
#Region " Save "
  ''' <summary>Saves any changes to the Reference Key back to the source item.</summary>
  <Description("Saves any changes to the Reference Key back to the source item.")> _
  Public Sub Save()
    ' An XML node takes precedence, and the CustomProperty is used only when no node is held.
    If moRefXML Is Nothing = False Then
      moRefXML.InnerText = msRefKey
    Else
      If moRefCP Is Nothing = False Then
        moRefCP.Value("Key") = msRefKey
      End If
    End If
  End Sub
#End Region
  ''' <summary>The Reference Key.</summary>
  <Description("The Reference Key.")> _
  Public Property ReferenceKey() As String
    Get
      Return msRefKey
    End Get
    Set(ByVal Value As String)
      ' Assigning the current value again raises no event.
      If Value <> Me.ReferenceKey Then
        msRefKey = Value
        RaiseEvent RefKeyChanged(Me, EventArgs.Empty)
      End If
    End Set
  End Property
  ''' <summary>
  ''' Gathers, in order, the template's own definitions, the predefined properties of its
  ''' RequiredItems, and the Properties of each parent template, leaving out voIgnoreVar so a
  ''' property is not offered as a reference to itself.
  ''' </summary>
  Private Function pcolGetAllAvailVarDefs(ByVal voTemplate As ScriptTemplate, ByVal voIgnoreVar As VarDefinition) As Microsoft.VisualBasic.Collection

    'place all VarDefinitions found within the template
    'into a collection object.

    Dim colAvailVarDefs As New Microsoft.VisualBasic.Collection
    Dim itmItem As VarDefinition
    Dim itmColl As ScriptTemplate.VarDefinitionRODictionary
    Dim i As Integer
    Dim oParentTemplates As RequiredItems

    itmColl = voTemplate.VarDefinitions(enumKeyBy.Key)
    For Each entry As DictionaryEntry In itmColl
      itmItem = CType(entry.Value, VarDefinition)
      If itmItem Is voIgnoreVar = False Then
        colAvailVarDefs.Add(itmItem, itmItem.Key)
      End If
    Next

    oParentTemplates = voTemplate.RequiredItems
    For i = 1 To oParentTemplates.PredefinedPropertyCount()
      ' If PredefinedPropertyItem throws, itmItem keeps the previous item, whose Add then fails as
      ' a duplicate and is swallowed below.
      Try
        itmItem = oParentTemplates.PredefinedPropertyItem(i)
      Catch
      End Try
      If itmItem Is voIgnoreVar = False Then
        Try
          ' Add throws on a key already present, and the empty Catch keeps the first entry, so the
          ' template's own definitions win over predefined and parent ones.
          colAvailVarDefs.Add(itmItem, itmItem.Key)
        Catch
        End Try
      End If

    Next
    For Each parentEntry As DictionaryEntry In oParentTemplates.ParentTemplates
      Dim vartempl As ScriptTemplate
      vartempl = CType(parentEntry.Value, ScriptTemplate)
      If Not (vartempl Is Nothing) Then
        'only proceed if the collection is valid
        For i = 1 To vartempl.Properties.Count
          ' Properties is indexed from 1, matching the loop bounds.
          itmItem = vartempl.Properties.Item(i)
          Try
            If Not (itmItem Is voIgnoreVar) Then
              colAvailVarDefs.Add(itmItem, itmItem.Key)
            End If
          Catch
          End Try
        Next
      End If
    Next

    oParentTemplates = Nothing

    Return colAvailVarDefs
  End Function
  ''' <summary>Returns true if the ReferenceKey refers to a node definition within the script template</summary>
  <Description("Returns true if the ReferenceKey refers to a node definition within the script template")> _
  Public Function IsInTemplate(<Description("The Script Template to check.")> ByVal voTemplate As ScriptTemplate) As String
    Dim itmColl As ScriptTemplate.VarDefinitionRODictionary
    itmColl = voTemplate.VarDefinitions(enumKeyBy.Key)
    Dim itmItem As VarDefinition
    Try
      ' Whether a missing key throws or yields Nothing, both cases end in False.
      itmItem = CType(itmColl.Item(Me.ReferenceKey), VarDefinition)
      Return Not (itmItem Is Nothing)
    Catch ex As Exception
      Return False
    End Try
  End Function
End Class
