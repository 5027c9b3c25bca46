Imports System.ComponentModel

''' <summary>The base class for all Value Objects associated with Parsers</summary>
<Description("The base class for all Value Objects associated with Parsers")> _
Public MustInherit Class ParserValueObject
  ''' <summary>
  ''' Loaded on the first use of PropertyXML and kept from then on; Restore does not reset it.
  ''' </summary>
  Private moXML As System.Xml.XmlNode
  Private moDoc As Document
  ' Always belongs to one element.
  Private moBelongsToElement As Element

  ''' <summary>
  ''' Built on the first call to NodeReferences. Restore sets it back to Nothing so the references
  ''' are rebuilt from restored data.
  ''' </summary>
  Private moNodeRefs As NodeReferenceDictionary = Nothing

  Private moVarDef As VarDefinition
#Region "Register Support"
  ''' <summary>Returns a collection of Node References needed by this Value</summary>
  <Description("Returns a collection of Node References needed by this Value")> _
  Public Overridable Function NodeReferences() As NodeReferenceDictionary
    ' Built once per value. Design-time references, when present, seed the dictionary.
    If moNodeRefs Is Nothing Then
      ' VarReferences is Nothing for non-Property values, or when the design-time settings cannot
      ' be read.
      If VarReferences Is Nothing Then
        moNodeRefs = New NodeReferenceDictionary(Me)
      Else
        moNodeRefs = New NodeReferenceDictionary(VarReferences, Me)
      End If
    End If
    Return moNodeRefs
  End Function
  ''' <summary>Sets/gets any extra objects that may need to be cached by this value</summary>
  <Description("Sets/gets any extra objects that may need to be cached by this value")> _
  Default Protected Property CacheObject(<Description("The key to store the object against")> ByVal vsKey As String) As Object
    ' provides a helper function to add any Node extra Object caching required by the value.
    ' Get/set any cached object for this node.
    Get
      ' The cache is stored in the Document under the owning Element, this value's VarDefinition
      ' and the key, not on this object.
      Return moBelongsToElement.Document.fCachedNodeObject(BelongsToElement, Me.VarDefinition, vsKey)
    End Get
    Set(ByVal value As Object)
      moBelongsToElement.Document.fCachedNodeObject(BelongsToElement, Me.VarDefinition, vsKey) = value
    End Set
  End Property
  ''' <summary>Returns a collection of VarDefinition References (Property values only)</summary>
  <Description("Returns a collection of VarDefinition References (Property values only)")> _
  Protected Overridable ReadOnly Property VarReferences() As VarDefinitionReferenceDictionary
    Get
      ' Any error, such as a non-Property value with no VarDefinition, makes this property return
      ' Nothing instead of throwing.
      On Error GoTo HErr
      Return moVarDef.DesignTimeSettings.References
HErr:
    End Get
  End Property
  ''' <summary>Returns the Property VarDefinition to which this Value belongs (Property values only)</summary>
  <Description("Returns the Property VarDefinition to which this Value belongs (Property values only)")> _
  Protected Overridable Function VarDefinition() As VarDefinition
    Return moVarDef
  End Function
  ''' <summary>foVarDefinition: Not intended to be called by parser writers.</summary>
  Friend Function foVarDefinition() As VarDefinition
    Return VarDefinition()
  End Function
  ''' <summary>Returns the XML data representing the value of this item (Property values only)</summary>
  <Description("Returns the XML data representing the value of this item (Property values only)")> _
  Protected Overridable ReadOnly Property PropertyXML() As System.Xml.XmlNode
    Get
      ' Read from the owning Element once and then cached. Non-Property values always get Nothing.
      If moXML Is Nothing Then
        If Me.VarDefinition Is Nothing = False Then
          moXML = BelongsToElement.PropertyNodeData(Me.VarDefinition.Name)
        End If
      End If
      Return moXML
    End Get
  End Property
  ''' <summary>When overridden, saves any changes made to the value back to the Property XML.</summary>
  <Description("When overridden, saves any changes made to the value back to the Property XML.")> _
  Protected MustOverride Sub OnSave()
  ''' <summary>Saves any changes made to the value back to the project (Property values only)</summary>
  <Description("Saves any changes made to the value back to the project (Property values only)")> _
  Public Sub Save()
    ' Non-Property values have nothing to persist, so Save does nothing for them.
    If IsProperty Then
      OnSave()
      ' The change is announced only after OnSave has written the value.
      BelongsToElement.fPropertyNodeValueChanged(New Element.NodeEventArgs(Me.VarDefinition.Name))
    End If
  End Sub
  ''' <summary>When overridden, restores the value back to that defined by the Property XML, undoing any changes made (Property values only)</summary>
  <Description("When overridden, restores the value back to that defined by the Property XML, undoing any changes made (Property values only)")> _
  Protected MustOverride Sub OnRestoreFromPropertyXML()
  ''' <summary>Restores the value from the data stored in the project (Property values only)</summary>
  <Description("Restores the value from the data stored in the project (Property values only)")> _
  Public Sub Restore()
    If IsProperty Then
      OnRestoreFromPropertyXML()
      ' References are cleared so the next NodeReferences call rebuilds them from the restored
      ' data.
      moNodeRefs = Nothing
      Dim oNode As Node
      oNode = BelongsToElement.Node(Me.VarDefinition.Name, enumVarDefType.vdtProperty)
      ' Cached casts of the old value are cleared, so later casts use the restored data.
      oNode.fClearCastCache()
    Else
      Throw New ApplicationException("Unable to Restore non-Property Node values")
    End If
  End Sub
#End Region
  ''' <summary>Returns true if this value represents a native Property value</summary>
  <Description("Returns true if this value represents a native Property value")> _
  Protected Function IsProperty() As Boolean
    ' A value counts as a Property value exactly when it was created with a Property
    ' VarDefinition.
    Return Not Me.VarDefinition() Is Nothing
  End Function
  ''' <summary>Creates a new instance of the class</summary>
  <Description("Creates a new instance of the class")> _
  Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                 <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> Optional ByVal voPropertyVarDef As VarDefinition = Nothing)
    MyBase.New()
    moVarDef = voPropertyVarDef
    moBelongsToElement = voBelongsToElement
    ' The Document is captured at creation, so voBelongsToElement must not be Nothing.
    moDoc = moBelongsToElement.Document
  End Sub
  ''' <summary>Returns the Element to which this Value belongs</summary>
  <Description("Returns the Element to which this Value belongs")> _
  Public ReadOnly Property BelongsToElement() As Element
    Get
      Return moBelongsToElement
    End Get
  End Property
  ''' <summary>The Element that is currently being generated.</summary>
  <Description("The Element that is currently being generated.")> _
  Public Function ContextElement() As Element
    ' During generation, the Element being generated takes precedence over the owning Element.
    If moDoc.foCurrentGeneratingContext Is Nothing Then
      Return moBelongsToElement
    Else
      Return moDoc.foCurrentGeneratingContext
    End If
  End Function
End Class
