' Keeps the settings and runtime values for properties that refer to several database tables.
' DesignTimeSettingsWithTableSelect keeps table reference keys in a clsMultipleReference built on
' first use from the "ITEMS" configuration sub-item and kept in step with the inherited References
' dictionary, and it syncs and saves that list in SaveToProperty. FieldSelectDesignTimeSettings
' adds a "GENTYPE" reference to the database-type property, plus two flags stored as "1" or "0".
' At run time FieldSelectInfo finds the tables through node references keyed "TABLEREF" plus an
' index, finds the target database through "GENTYPE", and builds its field set from the element's
' stored property data when it is first needed.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine

''' -----------------------------------------------------------------------------
''' Summary: Base class for Design Time settings classes that require multiple Database Table references.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("Base class for Design Time settings classes that require multiple Database Table references.")> _
Public MustInherit Class DesignTimeSettingsWithTableSelect
   Inherits DesignTimeSettings


#Region " Members "

  ''' <summary>
  ''' Stays Nothing until pInitMultiRef runs; the table-reference members call that first.
  ''' </summary>
  Dim moMultiRef As clsMultipleReference
  ''' <summary>
  ''' The configuration sub-item the reference list is loaded from and saved to, fetched once in the
  ''' constructor.
  ''' </summary>
  Dim moItems As CustomProperty
  Dim moVarDef As VarDefinition

#End Region

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance.")> _
  Public Sub New(<System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

    MyBase.New(voPropertyVarDef)

    moItems = voPropertyVarDef.Configuration.SubItem("ITEMS")

    moVarDef = voPropertyVarDef

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Adds a reference to a 'Database Table' item.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Adds a reference to a 'Database Table' item.")> _
  Sub TableRefAdd(<System.ComponentModel.Description("Key that uniquely identifies the source of the table.")> ByVal vsKey As String)

    pInitMultiRef()

    moMultiRef.Add(vsKey)

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the reference key to a 'Database Table' item.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the reference key to a 'Database Table' item.")> _
  Function TableRefKey(<System.ComponentModel.Description("The (1-based) index into the collection.")> ByVal vnIndex As String) As String

    ' Does not call pInitMultiRef, so the list must already exist from an earlier call such as
    ' TableRefCount, TableRefAdd or References.
    Return moMultiRef.ItemKey(vnIndex)

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the number of 'Database Table' references.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the number of 'Database Table' references.")> _
  Function TableRefCount() As Integer

    pInitMultiRef()

    Return moMultiRef.Count

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Removes a 'Database Table' reference from the collection.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Removes a 'Database Table' reference from the collection.")> _
  Sub TableRefRemove(<System.ComponentModel.Description("The reference key to remove.")> ByVal vsKey As String)

    pInitMultiRef()

    moMultiRef.Remove(vsKey)

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Clears all 'Database Table' references.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Clears all 'Database Table' references.")> _
  Sub TableRefClear()

    pInitMultiRef()

    moMultiRef.Clear()

  End Sub

  Protected Overrides Sub SaveToProperty()

    pInitMultiRef()

    ' Synced again just before saving so that references added or removed since the list was built
    ' are written with it.
    moMultiRef.SynchroniseVarDefRefs(MyBase.References)

    moMultiRef.Save()

  End Sub

#Region " Initialisation "

  ''' <summary>
  ''' Builds the list only once; later calls do nothing, so earlier edits made through TableRefAdd
  ''' or TableRefRemove are not reloaded and lost.
  ''' </summary>
  Private Sub pInitMultiRef()

    If moMultiRef Is Nothing Then

      moMultiRef = New clsMultipleReference(moItems)

      ' Calls MyBase.References rather than the override, so initialising from inside References
      ' does not recurse.
      moMultiRef.SynchroniseVarDefRefs(MyBase.References)

    End If

  End Sub

  ''' <summary>
  ''' Overridden so that any reader of References, including the constructors of derived classes,
  ''' triggers loading of the table references first.
  ''' </summary>
  Public Overrides Function References() As VarDefinitionReferenceDictionary

    pInitMultiRef()

    Return MyBase.References

  End Function

#End Region

End Class

''' -----------------------------------------------------------------------------
''' Summary: 'Table Field Selection' data type design time settings.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("'Table Field Selection' data type design time settings.")> _
Public Class FieldSelectDesignTimeSettings
   Inherits DesignTimeSettingsWithTableSelect


#Region " Members "

  Dim moShowFullNames As CustomProperty
  Dim moSingleSelection As CustomProperty

  Dim mbShowFullNames As Boolean
  Dim mbSingleSelection As Boolean

#End Region


#Region " Initialisation "

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance.")> _
  Public Sub New(<System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

    MyBase.New(voPropertyVarDef)

    ' Calling References here goes through the override, so the table-reference list is loaded
    ' before the database-type reference is added under the key "GENTYPE".
    References.Add(New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For"), "GENTYPE")

    moShowFullNames = voPropertyVarDef.Configuration.SubItem("FULLNAMES")
    moSingleSelection = voPropertyVarDef.Configuration.SubItem("SINGLESELECTION")

    ' Val turns "1" or "1.0" into 1, which gives True; "0" or non-numeric text gives 0, which
    ' gives False.
    mbShowFullNames = Val(moShowFullNames.Value) = 1
    mbSingleSelection = Val(moSingleSelection.Value) = 1

  End Sub

#End Region

  ''' -----------------------------------------------------------------------------
  ''' Summary: Sets/gets a value indicating whether to show fully qualified field names in the select list.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Sets/gets a value indicating whether to show fully qualified field names in the select list.")> _
  Public Property ShowFullNames() As Boolean
    Get
      Return mbShowFullNames
    End Get
    Set(ByVal value As Boolean)
      ' Changes only the field; the configuration item is written in SaveToProperty.
      mbShowFullNames = value
    End Set
  End Property

  ''' -----------------------------------------------------------------------------
  ''' Summary: Sets/gets a value indicating whether to only allow a single field to be selected.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Sets/gets a value indicating whether to only allow a single field to be selected.")> _
  Public Property SingleSelection() As Boolean
    Get
      Return mbSingleSelection
    End Get
    Set(ByVal value As Boolean)
      mbSingleSelection = value
    End Set
  End Property

  Protected Overrides Sub SaveToProperty()

    ' The base call saves the table references first; the flags are then written as "1" or "0",
    ' the same encoding the constructor reads with Val.
    MyBase.SaveToProperty()

    moSingleSelection.Value = IIf(mbSingleSelection, "1", "0")
    moShowFullNames.Value = IIf(mbShowFullNames, "1", "0")

  End Sub

End Class

''' -----------------------------------------------------------------------------
''' Summary: A base class for Parser Value Object class that require multiple Database Table References.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("A base class for Parser Value Object class that require multiple Database Table References.")> _
Public MustInherit Class ParserValueObjectWithTableSelect
   Inherits ParserValueObject


  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns a Node Reference corresponding with the specified Refernence index.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns a Node Reference corresponding with the specified Refernence index.")> _
  Public MustOverride Function TableRef(<System.ComponentModel.Description("The (1-based) index of the reference to return.")> ByVal vnIndex As Integer) As NodeReference


  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance of the class
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance of the class")> _
  Public Sub New(<System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <System.ComponentModel.Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> Optional ByVal voPropertyDef As VarDefinition = Nothing)

    MyBase.New(voBelongsToElement, voPropertyDef)

  End Sub

End Class

''' -----------------------------------------------------------------------------
''' Summary: 'Table Field Selection' data type Value Object.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("'Table Field Selection' data type Value Object.")> _
Public Class FieldSelectInfo
   Inherits ParserValueObjectWithTableSelect


#Region " Members "

  Dim moFieldInfo As MultiTableFields

#End Region

#Region " Initialisations "

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance of the class
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance of the class")> _
  Public Sub New(<System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <System.ComponentModel.Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

    ' Leaves moFieldInfo Nothing; FieldInfo builds it on first access, and
    ' OnRestoreFromPropertyXML builds it after a restore.
    MyBase.New(voBelongsToElement, voPropertyVarDef)

  End Sub

  Private Sub pInit()

    ' Builds the field set from this element's property node for the property's name, using both
    ' its value object and its stored data.
    moFieldInfo = New MultiTableFieldsSingleSourced(BelongsToElement.PropertyNode(VarDefinition.Name).ValueObject, BelongsToElement.PropertyNodeData(VarDefinition.Name))

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance of the class
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance of the class")> _
  Public Sub New(<System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <System.ComponentModel.Description("The set of tables from which to make field selections.")> ByVal voFieldInfo As MultiTableFields, <System.ComponentModel.Description("Node reference to a 'Database Type Selection' Node.")> ByVal voGenFor As NodeReference)

    ' Used when the field set and the database-type node are already known, so no property
    ' definition is passed to the base constructor.
    MyBase.New(voBelongsToElement)

    moFieldInfo = voFieldInfo
    ' Stores a clone under "GENTYPE", the key GenerateForNodeRef reads.
    NodeReferences.Add(voGenFor.Clone(), "GENTYPE")

  End Sub

#End Region

  Public Overrides Function TableRef(ByVal vnIndex As Integer) As NodeReference

    ' The key is "TABLEREF" followed by the index, so index 2 looks up "TABLEREF2".
    Return NodeReferences.Item("TABLEREF" & vnIndex)

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the Table(s) to select from.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the Table(s) to select from.")> _
  Public ReadOnly Property FieldInfo() As MultiTableFields
    Get
      ' Built on first access when neither the restore step nor the three-argument constructor has
      ' set it.
      If moFieldInfo Is Nothing Then
        pInit()
      End If

      Return moFieldInfo
    End Get
  End Property

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the item that specifies which database to generate for.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the item that specifies which database to generate for.")> _
  Public Overridable Function GenerateFor() As GenerateForInfo

    ' Follows the "GENTYPE" reference to its node and returns that node's "DBSelection" value
    ' object as the generation target.
    Return GenerateForNodeRef.FindNodeRef.ValueObject("DBSelection")

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns a node reference that refers to the item that specifies which database to generate for.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns a node reference that refers to the item that specifies which database to generate for.")> _
  Public Overridable Function GenerateForNodeRef() As NodeReference

    Return NodeReferences.Item("GENTYPE")

  End Function

  Protected Overrides Sub OnRestoreFromPropertyXML()

    ' Rebuilt from the freshly restored property data, replacing any field set built before the
    ' restore.
    pInit()

  End Sub

  Protected Overrides Sub OnSave()

    ' Persists the field selections through the MultiTableFields object.
    moFieldInfo.Save()

  End Sub

End Class
