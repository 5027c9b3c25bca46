Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports System.IO
Imports FENVEVIK.VisualScribe.Utility
Imports System.Drawing
Imports System.ComponentModel

#Region "Generated Text"
''' <summary>Parser class for 'Generated Text' data type.</summary>
<Description("Parser class for 'Generated Text' data type.")> _
Public Class GeneratedText
    Inherits SimpleTextBase

    Private moInfo As GeneratedTextInfo
    Private moContextElem As FENVEVIK.VisualScribe.Engine.Element
    ''' <summary>
    ''' The flag belongs to this parser instance and is set only while its TEXT generation runs.
    ''' </summary>
    Private mbGenTextRecursion As Boolean = False

    ''' <summary>
    ''' Returns the object to be used as the Design Data Control.
    ''' </summary>
    ''' <returns>The object to be used as the Design Data Control.</returns>
    Public Overrides Function DesignDataObject() As Object

        Return New ucGeneratedTextDesign

    End Function

    ''' <summary>
    ''' Returns the object to be used as the Display Data Control.
    ''' </summary>
    ''' <returns>The object to be used as the Display Data Control.</returns>
    Public Overrides Function DisplayDataObject() As Object

        Return New ucGeneratedTextDisplay

    End Function

    ''' <summary>The User-readable name for the Data Type of the Parser.</summary>
    ''' <returns>The User-readable name for the Data Type of the Parser.</returns>
    ''' <remarks>Here the user-readable name for the data type of the Parser is
    ''' returned.  This is the name that is shown to the user wherever the data 
    ''' types are displayed in dialogs.  Note that this should never be 
    ''' localised.</remarks>
    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String

        Return "Generated Text"

    End Function
    Public Overrides Function HelpOverviewContext() As String

        Return HelpFileSuffix("GenText")

    End Function
    ''' <summary>
    ''' Gets the unique programmatic name of the Parser.
    ''' </summary>
    ''' <returns>
    ''' The unique programmatic name of the Parser.
    ''' </returns>
    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String

        Return "GenText"

    End Function

    ''' <summary>
    ''' The Control that will be used to edit instances of this Parser's Data Type.
    ''' </summary>
    ''' <returns>The Control that will be used to edit instances of this Parser's Data Type.</returns>
    ''' <remarks>By default, no control is returned for use when editing the data.  As 
    ''' assigning '''''metadata'''''' (assigning Script to Labels, Calculations, and so
    ''' forth is often referred to in the object model as '''''MetaScript'''''; the 
    ''' process of validating MetaScript and testing calculations is often called
    ''' '''''evaluation'''') is a process carried out within the DeveloperTool, 
    ''' and not at run-time, there's no necessity to actually edit the data.
    ''' 
    ''' However, if you wish to have editing capabilities - for example, if you were
    ''' to allow the user to edit a preset value when the Project were being 
    ''' exploited by End Users - then you could return a Control that provides 
    ''' these functionalities.</remarks>
    Public Overrides Function EditDataObject() As Object

        ' No edit control, so this type offers no end-user editing of its value.
        Return Nothing

    End Function

    ''' <summary>Returns a collection of ParserFunction objects that represent the allowable 
    ''' functions in the Input Script.</summary>
    ''' <returns>A collection of ParserFunction objects that represent the allowable 
    ''' functions in the Input Script.</returns>
    ''' <remarks>Here a collection of ParserFunction objects is returned.  Each of these
    ''' objects represents the functions that may appear in the input script for the 
    ''' Parser.  Functions are the main method of programming in VisualScribe ''''''
    ''' metadata'''''', and are the primary mechanism for assigning values ("''''
    ''' scripting''''") to Labels, Properties, Node Definitions, and so 
    ''' forth. 
    ''' </remarks>
    <Description("Returns a collection of ParserFunction objects that represent the allowable " & _
            "functions in the Input Script.")> _
    Public Overrides Function FunctionName( _
    <Description("Provides a Script Template context to allow dynamic functions.")> _
    Optional ByVal voContextTemplate As ScriptTemplate = Nothing) _
    As Microsoft.VisualBasic.Collection

        Dim colRes As Collection
        colRes = MyBase.FunctionName(voContextTemplate)
        Return colRes
    End Function

    ''' <summary>Generates the Output Script for a single function.</summary>
    ''' <param name="voContextElement">The context in which the Generation is 
    ''' to take place.</param>
    ''' <param name="voContextVarDef">The Property or Node that identifies 
    ''' the current Parser.</param>
    ''' <param name="vsFunction">The function to be generated.  May or may not 
    ''' be one of the functions from .FunctionName.</param>
    ''' <param name="vcolScripts">The collection of XMLNodes that represent 
    ''' inner scripts of the function.</param>
    ''' <param name="voScript">The target Output Script.</param>
    ''' <remarks>The purpose of this method is to translate the vcolScripts into
    ''' the voScript, controlled by the vsFunction.  You should use methods on the
    ''' voScript target object to validate and check the vcolScripts, which 
    ''' represent the Input script (see the methods on ''''''ScriptOutput''''''
    ''' for more information).
    ''' 
    ''' Note that this method is not used for Property/VarDef Initialisers, or
    ''' for calculations.  The purpose of this method is to generate a ''''
    ''' value'''' for the current Parser based on given functions and data.
    ''' </remarks>
    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate( _
                    <Description("The context in which the Generation is to take place.")> _
                    ByVal voContextElement As FENVEVIK.VisualScribe.Engine.Element, _
                    <Description("The Property or Node that identifies the current Parser.")> _
                    ByVal voContextVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition, _
                    <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> _
                    ByVal vsFunction As String, _
                    <Description("The collection of XMLNodes that represent inner scripts of the function.")> _
                    ByVal vcolScripts As Collection, _
                    <Description("The target Output Script.")> _
                    ByVal voScript As FENVEVIK.VisualScribe.Engine.ScriptOutput)

        Select Case vsFunction
            ' An empty function name is treated the same as TEXT. Under Option Compare Text,
            ' "text" also matches.
            Case "TEXT", ""
                ' Only one TEXT generation may run at a time on this parser instance. A nested
                ' request on the same instance, such as a script that refers back to its own
                ' property, reports a script error naming the property. Other parser instances
                ' keep their own flag and are not checked.
                If mbGenTextRecursion Then voScript.ScriptError("Recursion detected when attempting to generate " & voContextVarDef.Name & ".TEXT")
                mbGenTextRecursion = True
                Try
                    ' Requires Init or InitFromValues to have set moInfo. A missing script
                    ' surfaces from moInfo.Script as an ApplicationException.
                    voContextElement.GenerateScript(moInfo.Script)
                Catch ex As Exception
                    ' Every failure, including the missing-script exception, goes through
                    ' LogAndThrow.
                    LogAndThrow(ex)
                Finally
                    ' Clearing the flag in Finally means a failed or thrown generation does not
                    ' leave the instance marked as busy. Without it, every later TEXT request on
                    ' this parser would report recursion.
                    mbGenTextRecursion = False
                End Try
            Case Else
                MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
        End Select

    End Sub

    ''' <summary>Initialises the Parser from Element Property Data.</summary>
    ''' <param name="voSourceElement">The Element of which the Parser represents a Property.</param>
    ''' <param name="voVarDef">The Property represented by this Parser.</param>
    ''' <remarks>In this method, a Parser initialises itself from the given Element 
    ''' and VarDef objects.
    ''' 
    ''' Typically, you'd use voSourceElement.Properties(voVarDef.Name) to assign a
    ''' customised value object to the .Properties collection, passing in the 
    ''' .Properties index and the object as parameters. By assigning to the collection,
    ''' any other instances of this object in the code will share it.  Because this 
    ''' method is only called the first time a Parser attempts to work with the given
    ''' Element/Property combination, any changes made directly to the Parser value 
    ''' object in this method will be shared by all instances of this Parser in the 
    ''' project.
    ''' 
    ''' Use the .InitFromValues method to initialise the Parser with other/changing
    ''' values (such as initialising a Parser for a specific script in a calculation
    ''' or initialiser) - as this method sets the Parser's value, it should never be
    ''' called when instantiating the Parser, for example.
    ''' </remarks>
    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init( _
        <Description("The Element of which the Parser represents a Property.")> _
        ByVal voSourceElement As FENVEVIK.VisualScribe.Engine.Element, _
        <Description("The Property represented by this Parser.")> _
        ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition)

        ' A fresh value object is built on each call, which reads the property's current
        ' design-time settings.
        moInfo = New GeneratedTextInfo(voSourceElement, voVarDef)

    End Sub

    ''' <summary>Initialises the Parser from calculated Data.</summary>
    ''' <param name="voObject">The custom object defined by this Parser.</param>
    ''' <remarks>In this method, the Parser sets its value to the given value object.
    ''' The actions here must ''''''not''''''' change the object being set.
    ''' 
    ''' The Parser may assume that any given value object will have the date created 
    ''' by the receiving parser.  You will want to cast the object here so that you can 
    ''' reference the appropriate members of the specific class for this Parser.  To do 
    ''' so, use the following syntax:
    ''' 
    '''     moInstance = CType(voObject, [the custom object name])
    ''' 
    ''' The receiving Parser must maintain an internal copy of all data, as the object
    ''' passed in could change or be a reference in a calculation.  To do so, create a 
    ''' copy of the object and set the data, for example:
    ''' 
    '''     moInstance = New [the custom object name](voObject.Parameter1)
    ''' 
    ''' You can assume in this method that the value object passed in does get changed 
    ''' elsewhere during the lifetime of this instance.  This means that a Parser could
    ''' initialise its values from the moObject field in this method, for example in
    ''' the design time control object.
    ''' 
    ''' You should not refresh the value exposed by the .TextValue method from within
    ''' this method as it is called in a variety of circumstances.
    ''' 
    ''' You should consider implementing the voObject like a Property in the .NET 
    ''' Framework.
    ''' </remarks>
    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues( _
        <Description("The custom object defined by this Parser.")> _
        ByVal voObject As FENVEVIK.VisualScribe.Engine.ParserValueObject)

        ' Keeps the caller's object by reference, so later changes to it show here. An object of
        ' another type throws InvalidCastException.
        moInfo = CType(voObject, GeneratedTextInfo)

    End Sub

    ''' <summary>Returns true if the data of this type can be cast to the type specified.</summary>
    ''' <param name="vsDataType">The specified data type.</param>
    ''' <returns>true if the data of this type can be cast to the type specified, false
    ''' otherwise.</returns>
    ''' <remarks>In this type, a check is made if the data can be cast to a type that is
    ''' checked for in the base type (see the remarks for the base type method for more
    ''' information).
    ''' 
    ''' Casting functions are .CanCastTo(), .CastTo().  Calculation functions that 
    '''concern casting are .CanCalculateFromType, .CanCalculateFromOperator, and
    ''' .Combine().
    ''' 
    ''' Especially when performing type checking for calculation purposes, it's worth
    ''' remembering that the .GetType() method is available to all objects - see the 
    ''' .NET Framework for more information.
    ''' </remarks>
    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo( _
        <Description("The specified data type.")> _
        ByVal vsDataType As String) As Boolean

        Select Case vsDataType
            ' Only the base class's native type name is accepted here; every other name is decided
            ' by the base. Option Compare Text makes the match case-insensitive.
            Case MyBase.NativeType()
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select

    End Function

    ''' <summary>Casts Data from the Native format to the type specified.</summary>
    ''' <param name="vsDataType">The Data Type to which to data is to be cast.</param>
    ''' <param name="voCastFromObject">The Object Data in Native format.</param>
    ''' <param name="roCastObject">The Object Data to be returned in the new format.</param>
    ''' <param name="voCastingContext">The Context in which the casting takes place.</param>
    ''' <remarks>This method is only ever called to cast from this Parser's Native 
    ''' format into another format, as stated in the .CanCastTo statement, from the
    ''' base class.  As this is passed in a certain type of object - as designated
    ''' by the .CastingObject method in this Parser - it should be safe to then cast
    ''' that object itself to the type you wish to implement.  To do so, use the 
    ''' following syntax:
    ''' 
    '''     Dim oObject As [Object name] = CType(voCastFromObject, [Object name])
    ''' 
    ''' ([Object name] is the name of the object returned by the .CastingObject() method
    ''' in this Parser).
    ''' 
    ''' Return roCastObject as null to produce a script error and report that the cast 
    ''' could not take place.  If dependencies are made here that do not trigger an 
    ''' On Script Changed event that impact roCastObject, then register the dependency
    ''' from here (using the .GetModelRef, .GetElementRef, and .RegisterDependency 
    ''' methods on the voCastingContext item).  
    ''' </remarks>
    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo( _
        <Description("The Data Type to which to data is to be cast.")> _
        ByVal vsDataType As String, _
        <Description("The Object Data in Native format.")> _
        ByVal voCastFromObject As FENVEVIK.VisualScribe.Engine.ParserValueObject, _
        <Description("The Object Data to be returned in the new format.")> _
        ByRef roCastObject As FENVEVIK.VisualScribe.Engine.ParserValueObject, _
        <Description("The Context in which the casting takes place.")> _
        ByVal voCastingContext As FENVEVIK.VisualScribe.Engine.Node)

        Select Case vsDataType
            Case NativeType(), MyBase.NativeType()
                ' The same object reference is returned, not a copy: the value is also a Simple
                ' Text value, the type CanCastTo accepts.
                roCastObject = voCastFromObject
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
                ' This call passes NativeType, so it takes the first branch and returns after one
                ' level. roCastObject is left as the base cast produced it.
                CastTo(NativeType, roCastObject, roCastObject, voCastingContext)
        End Select

    End Sub

    ''' <summary>Gets the object that represents the data of the Parser.</summary>
    ''' <value>The object that represents the data of the Parser (read only).</value>
    ''' <returns>The object that represents the data of the Parser.</returns>
    ''' <remarks>When designing a Parser, you will use an object that is specific to
    ''' the data type you are defining (for example, getting or setting the value of a 
    ''' Label will use the Label object for details specific to a label - expanded 
    ''' scripts, formatting, and so forth).
    ''' 
    ''' However, to make the code generic and not specific to the type of data, 
    ''' it refers to objects based on a base class type.  For data that needs no
    ''' further information than the value string itself, FENVEVIKElementValueObject 
    ''' is a suitable type.
    ''' 
    ''' Secondly, this method is entirely optional.  It is used, primarily, for
    ''' the development of other/special parsers, but in general usage is not 
    ''' used in its entirety.
    ''' 
    ''' It is designed to be used to copy complex data between Parsers, but in
    ''' normal circumstances it will suffice to use the .TextValue method.
    ''' 
    ''' Note that the returned object must always represent the object's state at 
    ''' the time of update (ie, if it is used in a calculation, then it must represent
    ''' its state at the moment of calculation, regardless of when it takes place).
    ''' For this reason, you should generally never return a reference to objects 
    ''' defined in another Project.  Always copy the definitions.
    ''' </remarks>
    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject

        Get
            ' This is Nothing until Init or InitFromValues has run.
            Return moInfo

        End Get

    End Property


    ''' <summary>
    ''' Returns a string collection of operators that can be used with this Parser.
    ''' </summary>
    ''' <returns>A Collection of operator to be used when performing a calculation
    ''' on this Parser using another Parser.</returns>
    ''' <remarks>See the remarks for the .Combine and .CanCalculate methods.
    ''' 
    ''' See the documentation for more information on doing calculations with 
    ''' Parser objects.</remarks>
    <Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection

        ' Returns Nothing, not an empty collection, so callers get no operator list from this
        ' type.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns a string collection of Data Types can be used in calculations with this Parser.
    ''' </summary>
    ''' <returns>A Collection of Data Type names (the NativeType(), Not the DisplayName()).</returns>
    ''' <remarks>
    ''' Note that you should always call the MyBase.CanCalculateFromType() method, as this
    ''' recurses tough the entire hierarchy of base Parser classes from this Parser up to 
    ''' the Parent-most class to return all data types that can cascade up to this Parser.
    ''' 
    ''' See the documentation for more information on doing calculations with 
    ''' Parser objects.</remarks>
    <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
    Public Overrides Function CanCalculateFromType() As Microsoft.VisualBasic.Collection

        ' Returns Nothing, not an empty collection, so callers get no type list from this type.
        Return Nothing

    End Function


    ''' <summary>
    ''' Performs a calculation on two operands using the specified operator.
    ''' </summary>
    ''' <param name="voFinder">The set of all loaded objects for the current project.</param>
    ''' <param name="voObject1">The custom object representing the Data for the
    ''' left operand.</param>
    ''' <param name="voParser1">The Parser that identifies the Data Type of the
    ''' left operand.</param>
    ''' <param name="vsOperator">The operator to determine the type of Combination
    ''' operation on the operands.</param>
    ''' <param name="voObject2">The custom object representing the Data for the
    ''' right operand.</param>
    ''' <param name="voParser2">The Parser that identifies the Data Type of the
    ''' right operand.</param>
    ''' <param name="roObjectOut">The result as the custom object for the current
    ''' Parser.</param>
    ''' <param name="voContext">The context in which the Combination is taking place.</param>
    ''' <remarks>
    ''' To Combine with a certain Parser, you will need to know both data types 
    ''' involved, that is, cast your data from the left operand to the data type
    ''' of the right operand OR your data from the right operand to the data type of 
    ''' the left operand.
    ''' 
    ''' Use .TextValue on the Parsers' .FindType(voFinder, [Type]) or against 
    ''' objects returned by the .FindVarDef() or .FindElement() methods off the
    ''' same voFinder object.
    ''' 
    ''' See the documentation for more information on doing calculations with 
    ''' Parser objects.</remarks>
    <Description("Performs a calculation on two operands using the specified operator.")> _
    Public Overrides Sub Combine( _
        <Description("The set of all loaded objects for the current project.")> _
        ByVal voFinder As FENVEVIK.VisualScribe.Engine.FindObject, _
        <Description("The custom object representing the Data for the left operand.")> _
        ByVal voObject1 As FENVEVIK.VisualScribe.Engine.ParserValueObject, _
        <Description("The Parser that identifies the Data Type of the left operand.")> _
        ByVal voParser1 As FENVEVIK.VisualScribe.Engine.ParserBaseClass, _
        <Description("The operator to determine the type of Combination operation on the operands.")> _
        ByVal vsOperator As String, _
        <Description("The custom object representing the Data for the right operand.")> _
        ByVal voObject2 As FENVEVIK.VisualScribe.Engine.ParserValueObject, _
        <Description("The Parser that identifies the Data Type of the right operand.")> _
        ByVal voParser2 As FENVEVIK.VisualScribe.Engine.ParserBaseClass, _
        <Description("The result as the custom object for the current Parser.")> _
        ByRef roObjectOut As FENVEVIK.VisualScribe.Engine.ParserValueObject, _
        <Description("The context in which the Combination is taking place.")> _
        ByVal voContext As FENVEVIK.VisualScribe.Engine.Node)


    End Sub

    ''' <summary>Returns the design-time settings for the specified VarDefinition.  
    ''' For Property Definitions only.</summary>
    ''' <param name="voPropertyVarDef">The specified Property definition.</param>
    ''' <returns>The design time settings object.</returns>
    ''' <remarks>When a Property is loaded, this method is called in the 
    ''' initialisation phase so that all design time settings are available 
    ''' while constructing the script using the .FunctionName method.  For 
    ''' Node Definitions and Labels, it is anticipated that this method will
    ''' never be used.
    ''' 
    ''' The purpose of this method is to return an object that is a subclass
    ''' of the .DesignTimeSettings class in order to construct the scripts
    ''' available for the .FunctionName method.  </remarks>
    <Description("Returns the design-time settings for the specified VarDefinition.  " & _
        "For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings( _
       <Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) _
       As DesignTimeSettings

        ' Each call builds new settings holding a new copy of GENSCRIPT. Unsaved edits in one
        ' instance are not visible in another.
        Return New GeneratedTextDesignTimeSettings(voPropertyVarDef)

    End Function

End Class


''' <summary>
''' Holds a configuration node together with a detached, editable copy of it. Only Save writes the
''' copy back in place of the original.
''' </summary>
Friend Class XMLNodeItem

    Private moOrigXML As XmlNode  ' The source element, used to identify where to 
    ' re-insert the replacing element from the edited element.
    Private moNewXML As XmlNode   ' Non-editable version of the editable script.

    Public Sub New(ByVal voSourceXMLNode As XmlNode)

        moOrigXML = voSourceXMLNode
        ' Deep-copy the source node into a private document under a ROOT element. Edits then go to
        ' the copy, and the configuration node stays unchanged until Save.
        Dim oDocument As New XmlDocument
        Dim oRoot As XmlNode = oDocument.CreateElement("ROOT")
        oDocument.AppendChild(oRoot)
        moNewXML = oDocument.ImportNode(moOrigXML, True)
        oRoot.AppendChild(moNewXML)

    End Sub
    ''' <summary>
    ''' Gets the script for direct manipulation.
    ''' </summary>
    ''' <value>The script that has been fetched or was previously set.</value>
    ''' <remarks>When setting the script, the setting data is not used until 
    ''' the point at which the Script property is set and .Save is called.
    ''' This means that any attempt to retrieve this script from the element 
    ''' or property definition will return the script that either is being
    ''' edited or is the current definition of the script.
    ''' </remarks>
    Public Property XML() As XmlNode

        Get

            Return moNewXML

        End Get
        Set(ByVal Value As XmlNode)

            ' The new node may belong to any document. Save imports it, so its ownership does not
            ' matter here.
            moNewXML = Value

        End Set

    End Property

    Public Sub Save()

        ' Now make a copy of the element and forcefully insert it as a 
        ' child element of the same parent element.  This is to try to 
        ' circumvent any problems associated with having XML elements that
        ' are children of more than one parent.
        Dim oOrig As System.Xml.XmlNode = moOrigXML
        ' The edited copy lives in a private document. AppendChild rejects a node owned by a
        ' different document, so it is imported into the original's owner document first.
        Dim oNew As System.Xml.XmlNode = oOrig.OwnerDocument.ImportNode(moNewXML, True)
        Dim oParent As System.Xml.XmlNode = oOrig.ParentNode
        ' Does not work, for some reason, to do an .ReplaceChild, hence the following code.
        oParent.RemoveChild(oOrig)
        ' The replacement is appended as the last child. Its position among the parent's other
        ' children is therefore not kept.
        oParent.AppendChild(oNew)
        ' Point at the node just inserted. The old node no longer has a parent, so a second Save
        ' must remove the new node instead, or ParentNode would be Nothing.
        moOrigXML = oNew

    End Sub

End Class


''' <summary>'Generated Text' data type design time settings.</summary>
''' <remarks>Design time settings represent non-data based settings stored
''' on a Node Definition or Property Definition.  See the 
''' .DesignTimeSettings property on VarDefinition objects for more details.
''' 
''' Use design time settings for information such as a file path, a default 
''' value, and so forth. 
''' 
''' Note that this object can be null.  Also note that like Property 
''' Definitions, the Design Time Settings must exist on Property objects,
''' defined in Project files, not files.</remarks>
<Description("'Generated Text' data type design time settings.")> _
Public Class GeneratedTextDesignTimeSettings
    Inherits DesignTimeSettings
    
    Private moXMLItem As XMLNodeItem
    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voPropertyVarDef">The Property definition for which to 
    ''' obtain the design time settings.</param>
    ''' <remarks>There is usually no need to call this constructor yourself,
    ''' instead get a current setting by calling the .DesignTimeSettings method
    ''' on VarDefinition objects.</remarks>
    <Description("Creates a new instance.")> _
    Public Sub New( _
        <Description("The Property definition for which to obtain the " & _
                     "design time settings.")> _
         ByVal voPropertyVarDef As VarDefinition)

        MyBase.new(voPropertyVarDef)
        ' Takes a detached copy of the GENSCRIPT configuration node. Changes reach the
        ' configuration only through SaveToProperty.
        moXMLItem = New XMLNodeItem( _
                     voPropertyVarDef.Configuration().SubItem("GENSCRIPT").XMLNode)
    End Sub

    ''' <summary>Set/gets the Input Script to be generated to text.</summary>
    ''' <remarks>The .Script property represents the scripts and functions to be
    ''' generated.  Setting this script triggers the automated generation of a 
    ''' scripttemplate.  You must set this script if you intend to use the 
    ''' .Script method to produce the output script.</remarks>
    <Description("Set/gets the Input Script to be generated to text.")> _
    Public Property Script() As XmlNode

        Get

            ' This returns the editable copy, not the stored node.
            Return moXMLItem.XML

        End Get
        Set(ByVal Value As XmlNode)

            moXMLItem.XML = Value
        End Set

    End Property

    ''' <summary>
    ''' Replaces the stored GENSCRIPT node with the edited copy.
    ''' </summary>
    Protected Overrides Sub SaveToProperty()

        'Save script
        moXMLItem.Save()

    End Sub

End Class

''' <summary>'Generated Text' data type Value Object.</summary>
''' <remarks>ValueInfo objects designed as a basis for Parser implementation 
''' store information specific to that type of data.  </remarks>
<Description("'Generated Text' data type Value Object.")> _
Public Class GeneratedTextInfo
    Inherits SimpleTextInfo

    ''' <summary>
    ''' An empty string means "not generated yet". A script whose output is empty is therefore run
    ''' again on every TextValue read.
    ''' </summary>
    Private msRes As String = ""
    Private moReader As System.IO.TextReader
    Private moSettings As DesignTimeSettings
    Private moScriptToGen As XmlNode

    <Description("Creates a new instance for Property instances.")> _
    Public Sub New( _
        <Description("The Element to which this value belongs.")> _
        ByVal voBelongsToElement As Element, _
        <Description("The Node definition to which this value belongs.")> _
        ByVal voPropertyVarDef As VarDefinition)

        MyBase.new(voBelongsToElement, voPropertyVarDef)
        ' Nothing here checks that the settings are of type GeneratedTextDesignTimeSettings.
        ' Script() tolerates any other type by throwing its own exception.
        moSettings = voPropertyVarDef.DesignTimeSettings
    End Sub

    Public Sub New(ByVal voBelongsToElement As Engine.Element, ByVal voScript As XmlNode)

        MyBase.new(voBelongsToElement)
        ' Script-driven instances leave moSettings as Nothing. Property-driven instances leave
        ' moScriptToGen as Nothing until Script() resolves it.
        moScriptToGen = voScript

    End Sub

    Public Overrides Property Reader() As System.IO.TextReader
        Get
            If moReader Is Nothing Then
                ' The reader is built lazily over TextValue, so creating it runs the script and
                ' can throw. Once built, it is reused from its current position until ReInitReader
                ' drops it.
                moReader = New System.IO.StringReader(Me.TextValue)
            End If
            Return moReader
        End Get
        Set(ByVal Value As System.IO.TextReader)
            moReader = Value
        End Set
    End Property

    Public Overrides Sub ReInitReader()

        moReader = Nothing

    End Sub

    Public Overridable Function Script() As XmlNode

        ' If we're generating from a label/property or otherwise have design time settings,
        ' then get the script from our GENSCRIPT item in the design settings.
        ' OTHERWISE, if we've been given a script to generate to text, use that.

        Dim oScriptToGen As XmlNode = Nothing
        ' A script given to the constructor takes precedence. Otherwise the script comes from the
        ' GENSCRIPT design-time settings.
        If moScriptToGen Is Nothing Then
            Try
                ' If moSettings is Nothing or is not GeneratedTextDesignTimeSettings, the failure
                ' is swallowed here. It turns into the "No script available" exception below.
                oScriptToGen = CType(moSettings, GeneratedTextDesignTimeSettings).Script
            Catch

            End Try
            If oScriptToGen Is Nothing Then Throw New ApplicationException("No script available to generate")
            ' The resolved script is cached. Later edits to the settings' Script are not seen
            ' until OnRestoreFromPropertyXML clears this field.
            moScriptToGen = oScriptToGen
        End If
        Return moScriptToGen

    End Function

    ''' <summary>Returns the result of the generated script (read only).</summary>
    ''' <remarks>This property is cached, and is cleared (at which time the next
    ''' call to it will re-generate the script) when the value is restored from
    ''' the property XML.  If the script has an error when the text is
    ''' regenerated, an ApplicationException is thrown.</remarks>
    <Description("Returns the result of the generated script (read only).")> _
    Public Overrides Property TextValue() As String
        Get
            ' Generation runs only while the cache is empty. On a script error nothing is cached,
            ' so the next read tries again.
            If msRes = "" Then
                Dim oResult As Engine.ScriptResult = _
                               Me.BelongsToElement.GenerateTestScript(Script)
                If oResult.ScriptError Is Nothing Then
                    msRes = oResult.Script()
                Else
                    ' Script errors surface as an ApplicationException carrying the engine's error
                    ' text, not as an empty value.
                    Throw New ApplicationException(oResult.ScriptError.ErrorString)
                End If
            End If
            Return msRes
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Protected Overrides Sub OnSave()

    End Sub

    Protected Overrides ReadOnly Property VarReferences() As Engine.VarDefinitionReferenceDictionary
        Get
            ' moSettings is set only by the property constructor. Instances built from an explicit
            ' script have no settings here.
            Return Me.moSettings.References
        End Get
    End Property

    Protected Overrides Sub OnRestoreFromPropertyXML()

        ' The cached text, script and reader are cleared together. Clearing only the text would
        ' leave an old script and a reader over old output.
        msRes = ""
        moScriptToGen = Nothing
        Me.ReInitReader()

    End Sub

End Class
#End Region

#Region "Label"
''' <summary>Parser class for 'Label' data type.</summary>
''' <remarks>The Label parser is an implementation of the FENVEVIKElementValueObject
''' Parser, with an additional design time object.  While the data object is 
''' the same as the FENVEVIKElementValueObject Parser, the design object is 
''' sufficiently different to merit a new implementation.
'''
''' For this Parser, no end user edit object is used: the Label's value is
''' set at design time with enough power in the scripting functions to
''' allow dynamic data to also be available.</remarks>
<Description("Parser class for 'Label' data type.")> _
Public Class Label
    Inherits ElmeLiaParser

    ''' <summary>
    ''' Returns the object to be used as the Design Data Control.
    ''' </summary>
    ''' <returns>The object to be used as the Design Data Control.</returns>
    Public Overrides Function DesignDataObject() As Object

        Return New ucLabelDesignControl

    End Function

    ''' <summary>
    ''' Returns the object to be used as the Display Data Control.
    ''' </summary>
    ''' <returns>The object to be used as the Display Data Control.</returns>
    Public Overrides Function DisplayDataObject() As Object

        Return Nothing

    End Function

    ''' <summary>The User-readable name for the Data Type of the Parser.</summary>
    ''' <returns>The User-readable name for the Data Type of the Parser.</returns>
    ''' <remarks>Here the user-readable name for the data type of the Parser is
    ''' returned.  This is the name that is shown to the user wherever the data 
    ''' types are displayed in dialogs.  Note that this should never be 
    ''' localised.</remarks>
    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String

        Return "Label"

    End Function

    Public Overrides Function EditDataObject() As Object
        Return New ucLabel
    End Function

    Public Overrides Function HelpOverviewContext() As String

        Return HelpFileSuffix("label")
    End Function

    ''' <summary>
    ''' Gets the unique programmatic name of the Parser.
    ''' </summary>
    ''' <returns>
    ''' The unique programmatic name of the Parser.
    ''' </returns>
    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String

        Return "Label"

    End Function


    ''' <summary>Returns the design-time settings for the specified VarDefinition.  
    ''' For Property Definitions only.</summary>
    ''' <param name="voPropertyVarDef">The specified Property definition.</param>
    ''' <returns>The design time settings object.</returns>
    ''' <remarks>When a Property is loaded, this method is called in the 
    ''' initialisation phase so that all design time settings are available 
    ''' while constructing the script using the .FunctionName method.  For 
    ''' Node Definitions and Labels, it is anticipated that this method will
    ''' never be used.
    ''' 
    ''' The purpose of this method is to return an object that is a subclass
    ''' of the .DesignTimeSettings class in order to construct the scripts
    ''' available for the .FunctionName method.  </remarks>
    <Description("Returns the design-time settings for the specified VarDefinition.  " & _
        "For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings( _
       <Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) _
       As DesignTimeSettings

        Return New LabelDesignTimeSettings(voPropertyVarDef)

    End Function

End Class

''' <summary>'Label' data type design time settings.</summary>
''' <remarks>Design time settings represent non-data based settings stored
''' on a Node Definition or Property Definition.  See the 
''' .DesignTimeSettings property on VarDefinition objects for more details.
''' 
''' Use design time settings for information such as a file path, a default 
''' value, and so forth. 
''' 
''' Note that this object can be null.  Also note that like Property 
''' Definitions, the Design Time Settings must exist on Property objects,
''' defined in Project files, not files.</remarks>
<Description("'Label' data type design time settings.")> _
Public Class LabelDesignTimeSettings
    Inherits DesignTimeSettings

    Private moFontProp As CustomProperty
    Private moUnderline As CustomProperty
    Private moAlign As CustomProperty
    Private moFont As Font
    Private mbUnderline As Boolean
    Private mnAlign As System.Drawing.ContentAlignment

    ''' <summary>Creates a new instance.</summary>
    ''' <param name="voPropertyVarDef">The Property definition for which to 
    ''' obtain the design time settings.</param>
    ''' <remarks>There is usually no need to call this constructor yourself,
    ''' instead get a current setting by calling the .DesignTimeSettings method
    ''' on VarDefinition objects.</remarks>
    <Description("Creates a new instance.")> _
         Public Sub New( _
             <Description("The Property definition for which to obtain the design time settings.")> _
         ByVal voPropertyVarDef As VarDefinition)

        MyBase.new(voPropertyVarDef)
        Dim nAlign As Integer
        ' The sub-items are kept so that SaveToProperty writes back to the same configuration
        ' entries it read from.
        moUnderline = voPropertyVarDef.Configuration().SubItem("UNDERLINE")
        moAlign = voPropertyVarDef.Configuration().SubItem("ALIGN")
        moFontProp = voPropertyVarDef.Configuration().SubItem("FONT")
        ' Val yields 0 for missing or non-numeric text, so only a non-zero number turns underline
        ' on. For example, "1" gives True, while "" and "abc" give False.
        mbUnderline = (Val(moUnderline.Value("Value")) <> 0)
        Try
            ' Any failure here is swallowed and moFont stays Nothing. For example, an empty family
            ' name, or a missing size that Val reads as 0, leaves no font.
            moFont = New System.Drawing.Font( _
                                            New System.Drawing.FontFamily(moFontProp.Value("Family")), _
                                            CType(Val(moFontProp.Value("Size")), Single), _
                                            CType(Val(moFontProp.Value("Style")), System.Drawing.FontStyle))
        Catch ex As Exception
        End Try
        nAlign = Val(moAlign.Value("Value"))
        ' 0, the value read from a missing setting, is not a ContentAlignment member, so it falls
        ' back to TopLeft (1).
        If nAlign = 0 Then
            mnAlign = ContentAlignment.TopLeft
        Else
            ' CType does not check that the number is a defined member. For example, 32 gives
            ' MiddleCenter, but 3 passes through unchanged.
            mnAlign = CType(nAlign, ContentAlignment)
        End If

    End Sub

    ''' <summary>Sets/gets the underline status of the label text.</summary>
    <Description("Sets/gets the underline status of the label text.")> _
    Public Property Underline() As Boolean

        Get

            Return mbUnderline

        End Get
        Set(ByVal Value As Boolean)

            mbUnderline = Value

        End Set

    End Property

    ''' <summary>Sets/gets the font for the label text.</summary>
    <Description("Sets/gets the font for the label text.")> _
    Public Property Font() As System.Drawing.Font

        Get

            Return moFont

        End Get
        Set(ByVal Value As System.Drawing.Font)

            moFont = Value

        End Set

    End Property

    ''' <summary>Sets/gets the alignment for displaying the label text.</summary>
    <Description("Sets/gets the alignment for displaying the label text.")> _
    Public Property Alignment() As System.Drawing.ContentAlignment

        Get

            Return mnAlign

        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)

            mnAlign = Value

        End Set

    End Property

    Protected Overrides Sub SaveToProperty()


        ' Written as "1" or "0", which the constructor reads back through Val <> 0.
        moUnderline.Value("Value") = IIf(Me.Underline, "1", "0")
        ' With no font, the existing FONT entries are left as they were. A font that failed to
        ' load therefore does not erase the stored family, size or style.
        If Me.Font IsNot Nothing Then
            moFontProp.Value("Family") = moFont.FontFamily.Name
            moFontProp.Value("Size") = CStr(moFont.Size)
            ' Style is stored as its integer flags. For example, Bold (1) plus Italic (2) is
            ' stored as "3".
            moFontProp.Value("Style") = CStr(CInt(moFont.Style))
        End If
        ' Stored as the enum's number. A TopLeft that was defaulted from a missing 0 is saved back
        ' as "1".
        moAlign.Value("Value") = CStr(CInt(mnAlign))

    End Sub

End Class
#End Region
