Imports System.ComponentModel

''' <summary>The base class for all Parsers.</summary>
<Description("The base class for all Parsers.")> _
Public MustInherit Class ParserBaseClass
  ''' <summary>
  ''' Set only by Init. InitFromValues leaves it unchanged, so a Parser keeps the VarDefinition from
  ''' any earlier Init.
  ''' </summary>
  Private moSourceVarDef As VarDefinition
  ''' <summary>
  ''' Set by Init and cleared by InitFromValues, so SourceElement is Nothing for a Parser built from
  ''' calculated data.
  ''' </summary>
  Private moSourceElement As Element

  ''' <summary>The User-readable name for the Data Type of the Parser.</summary>
  <Description("The User-readable name for the Data Type of the Parser.")> _
  Public MustOverride Function DisplayName() As String
  ''' <summary>Gets the unique programmatic name of the Parser.</summary>
  <Description("Gets the unique programmatic name of the Parser.")> _
  Public MustOverride Function NativeType() As String
  ''' <summary>Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.</summary>
  <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
  Public MustOverride Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings

  ''' <summary>Returns the Element to which this item belongs.</summary>
  <Description("Returns the Element to which this item belongs.")> _
  Protected Overridable ReadOnly Property SourceElement() As Element
    Get
      Return moSourceElement
    End Get
  End Property

  ''' <summary>Returns the VarDefinition that this item represents.</summary>
  <Description("Returns the VarDefinition that this item represents.")> _
  Protected Overridable ReadOnly Property SourceVarDef() As VarDefinition
    Get
      Return moSourceVarDef
    End Get
  End Property

  ''' <summary>Returns a string collection of operators that can be used with this Parser.</summary>
  <Description("Returns a string collection of operators that can be used with this Parser.")> _
  Public Overridable Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection
    ' An empty collection means this Parser offers no operators for Combine; derived Parsers add
    ' their operator strings.
    Return New Microsoft.VisualBasic.Collection
  End Function

  ''' <summary>Returns a string collection of Data Types can be used in calculations with this Parser.</summary>
  <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
  Public Overridable Function CanCalculateFromType() As Microsoft.VisualBasic.Collection
    ' By default a Parser can only calculate with operands of its own Data Type.
    Dim colTypes As New Microsoft.VisualBasic.Collection
    colTypes.Add(NativeType)
    Return colTypes
  End Function

  ''' <summary>Returns true if the data of this type can be cast to the type specified.</summary>
  <Description("Returns true if the data of this type can be cast to the type specified.")> _
  Protected Overridable Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
    ' Base rule: only the identity cast is allowed. A derived class that widens this must also
    ' override CastTo to match.
    Return NativeType = vsDataType
  End Function

  ''' <summary>Casts Data from the Native format to the type specified.</summary>
  <Description("Casts Data from the Native format to the type specified.")> _
  Protected Overridable Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
                                   <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
                                   <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
    ' The identity cast returns the same object rather than a copy, so changes to the result also
    ' change the source value.
    If vsDataType = NativeType() Then
      roCastObject = voCastFromObject
    Else
      Throw New CantCastException("Unable to Cast Data of this Type")
    End If
  End Sub

  ''' <summary>Returns true if the data of this type can be cast from the specified type.</summary>
  <Description("Returns true if the data of this type can be cast from the specified type.")> _
  Protected Overridable Function CanCastFrom(<Description("The specified data type from which to cast.")> ByVal vsDataType As String) As Boolean
    ' Mirrors CanCastTo: only the native type is accepted unless a derived class overrides this.
    Return NativeType = vsDataType
  End Function

  ''' <summary>Casts Data from the specified format to the native format.</summary>
  <Description("Casts Data from the specified format to the native format.")> _
  Protected Overridable Sub CastFrom(<Description("The type from which to cast the data.")> ByVal vsDataType As String, _
                                     <Description("The Object data in the specified format.")> ByVal voCastForeignObject As ParserValueObject, _
                                     <Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As ParserValueObject, _
                                     <Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)
    ' The identity cast passes the same object through; any other type fails unless CastFrom is
    ' overridden.
    If vsDataType = NativeType() Then
      roCastNativeObject = voCastForeignObject
    Else
      Throw New CantCastException("Unable to Cast Data of this Type")
    End If
  End Sub

  ''' <summary>Performs a calculation on two operands using the specified operator.</summary>
  <Description("Performs a calculation on two operands using the specified operator.")> _
  Public Overridable Sub Combine(<Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
                                 <Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, _
                                 <Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
                                 <Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
                                 <Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, _
                                 <Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
                                 <Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
                                 <Description("The context in which the Combination is taking place.")> ByVal voContext As Node)

  End Sub

  ''' <summary>A string that identifies a User control that can be used to configure the Design-time Properties of the Parser.</summary>
  <Description("A string that identifies a User control that can be used to configure the Design-time Properties of the Parser.")> _
  Public Overridable Function DesignDataTypeName() As String
    ' An empty string means no design-time control is offered for this Parser.
    Return ""
  End Function

  ''' <summary>A string that identifies a User control that can be used to display the data of the Parser.</summary>
  <Description("A string that identifies a User control that can be used to display the data of the Parser.")> _
  Public Overridable Function DisplayDataTypeName() As String
    Return ""
  End Function

  ''' <summary>A string that identifies a User control that can be used to configure the Script-Building-Time Properties of the Parser.</summary>
  <Description("A string that identifies a User control that can be used to configure the Script-Building-Time Properties of the Parser.")> _
  Public Overridable Function EditDataTypeName() As String
    Return ""
  End Function

  ''' <summary>Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.</summary>
  <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
  Public Overridable Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection
    ' An empty collection means no functions are offered in the Input Script for this Parser.
    Dim colAllCalls As New Microsoft.VisualBasic.Collection
    Return colAllCalls
  End Function

  ''' <summary>Generates the Output Script for a single function.</summary>
  <Description("Generates the Output Script for a single function.")> _
  Public Overridable Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
                                  <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
                                  <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
                                  <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, _
                                  <Description("The target Output Script.")> ByVal voScript As ScriptOutput)
    ' By default every function is reported as unsupported through the Output Script, without
    ' throwing.
    voScript.ScriptError("Function '" & vsFunction & "' not supported")
  End Sub

  ''' <summary>Initialises the Parser from Element Property Data.</summary>
  <Description("Initialises the Parser from Element Property Data.")> _
  Public Overridable Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, _
                              <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
    ' Only Property definitions may initialise a Parser. The check runs before any field is set,
    ' so a failed call leaves the previous source in place.
    If voVarDef.DefType <> enumVarDefType.vdtProperty Then
      ' In .NET, Err.Raise with &H80040000 surfaces as an exception carrying this message.
      Err.Raise(&H80040000, , "Parser '" & Me.DisplayName() & "' cannot be initialised with non-Property nodes")
    End If
    moSourceVarDef = voVarDef
    moSourceElement = voSourceElement
  End Sub

  ''' <summary>Initialises the Parser from calculated Data.</summary>
  <Description("Initialises the Parser from calculated Data.")> _
  Public Overridable Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
    ' Values computed during generation have no owning Element; the VarDefinition from an earlier
    ' Init is kept.
    moSourceElement = Nothing
  End Sub

  ''' <summary>Returns the Assembly qualified name identifies the specified object.</summary>
  <Description("Returns the Assembly qualified name identifies the specified object.")> _
  Public Shared Function sGetComponentName(<Description("The object for which to generate the string identifier.")> ByVal voObj As Object) As String
    Dim tTyp As Type
    ' Nothing gives an empty name, which ParserBaseClass2 treats as "not yet resolved".
    If voObj Is Nothing Then
      Return ""
    End If
    ' A Type is accepted directly, so callers can name a control type without creating an
    ' instance.
    If TypeOf voObj Is Type Then
      tTyp = DirectCast(voObj, Type)
    Else
      tTyp = voObj.GetType
    End If
    ' The assembly-qualified name includes the assembly, so Type.GetType can load the type from
    ' outside this assembly.
    Return tTyp.AssemblyQualifiedName
  End Function

  ''' <summary>Gets the object that represents the data of the Parser.</summary>
  <Description("Gets the object that represents the data of the Parser.")> _
  Public Overridable ReadOnly Property ObjectValue() As ParserValueObject
    Get
      ' The base class holds no value; derived Parsers return their own ParserValueObject.
      Return Nothing
    End Get
  End Property

  ''' <summary>Gets a boolean value that indicates if data from the specified Parser can be cast to the data for this Parser.</summary>
  <Description("Gets a boolean value that indicates if data from the specified Parser can be cast to the data for this Parser.")> _
  Public Function CanCastDataFrom(<Description("The Parser to be cast from.")> ByVal voParser As ParserBaseClass) As Boolean
    ' Either side may provide the conversion: this Parser casting from the other type, or the
    ' other Parser casting to this type.
    If Not (CanCastFrom(voParser.NativeType()) OrElse voParser.CanCastTo(Me.NativeType())) Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>Casts data from the specified Parser to the format supported by this Parser.</summary>
  <Description("Casts data from the specified Parser to the format supported by this Parser.")> _
  Public Sub CastDataFrom(<Description("The object data in the format of the other Parser.")> ByVal voObject As ParserValueObject, _
                          <Description("The Parser from which to cast.")> ByVal voParser As ParserBaseClass, _
                          <Description("The resultant cast data in object format.")> ByRef roNewObject As ParserValueObject, _
                          <Description("The context of the Casting.")> ByVal voCastingContext As Node)
    ' The same native type needs no conversion, and the object is shared, not copied.
    If voParser.NativeType() <> Me.NativeType() Then
      ' The source Parser's CastTo is preferred. This Parser's CastFrom is used only when the
      ' source cannot cast to this type.
      If Not voParser.CanCastTo(NativeType) Then
        If CanCastFrom(voParser.NativeType) Then
          CastFrom(voParser.NativeType, voObject, roNewObject, voCastingContext)
        Else
          Err.Raise(&H80040000, , "Unable to Cast '" & voParser.DisplayName() & "' as '" & Me.DisplayName & "'")
        End If
      Else
        voParser.CastTo(Me.NativeType, voObject, roNewObject, voCastingContext)
      End If
    Else
      roNewObject = voObject
    End If
    ' A cast override that returns without setting the result is caught here, so Nothing is never
    ' handed back to the caller.
    If roNewObject Is Nothing Then
      Throw New ApplicationException("Unable to Cast data to type '" & Me.DisplayName & "' - Casting not implemented")
    End If
  End Sub
#Region " Interactive Help "
  ''' <summary>Returns the path and name of the .chm file containing help for this Data Type.</summary>
  <Description("Returns the path and name of the .chm file containing help for this Data Type.")> _
  Public Overridable Function HelpFile() As String
    ' An empty string disables help for this Data Type and also empties the GUI and Design help
    ' topics.
    Return ""         ' i.e no help
  End Function
  ''' <summary>Returns the name of the html file within the help file that provides overview help for this Data Type.</summary>
  <Description("Returns the name of the html file within the help file that provides overview help for this Data Type.")> _
  Public Overridable Function HelpOverviewContext() As String
    Return ""         ' i.e no help
  End Function
  ''' <summary>Returns the name of the html file within the help file that provides help about the User Interface for this Data Type.</summary>
  <Description("Returns the name of the html file within the help file that provides help about the User Interface for this Data Type.")> _
  Public Overridable Function HelpEditorContext() As String
    ' Derived from the overview topic name, with "_GUI" inserted before the extension.
    Return psGetHelpContext("_GUI")
  End Function
  Private Function psGetHelpContext(ByVal vsSuffix As String) As String
    ' With no overview topic, the derived topic is also empty.
    Dim sOverviewContext As String = HelpOverviewContext()
    If sOverviewContext <> "" Then
      ' The suffix goes before the extension and any folder is kept: "Topics\Number.htm" with
      ' "_GUI" gives "Topics\Number_GUI.htm". The If guards against a Nothing folder.
      Dim sGUIContext As String = System.IO.Path.Combine(If(System.IO.Path.GetDirectoryName(sOverviewContext), ""), IO.Path.GetFileNameWithoutExtension(sOverviewContext) & vsSuffix & System.IO.Path.GetExtension(sOverviewContext))
      Return sGUIContext
    Else
      Return ""
    End If
  End Function
  ''' <summary>Returns the name of the html file within the help file that provides help about the Design Time Interface for this Data Type.</summary>
  <Description("Returns the name of the html file within the help file that provides help about the Design Time Interface for this Data Type.")> _
  Public Overridable Function HelpDesignContext() As String
    ' Same rule as HelpEditorContext with "_Design": "Number.htm" gives "Number_Design.htm".
    Return psGetHelpContext("_Design")
  End Function
#End Region
End Class
