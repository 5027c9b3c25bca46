' Node represents one input, output or property of an Element and computes its value lazily,
' caching a ParserValueObject and a parser per data format in two keyed collections. A native
' value comes from the template (outputs), from a parser initialised with the element and var
' definition (properties and unsourced inputs), or from a connected source node. Other formats are
' cast from the native value with parsers found through the document's Finder. Flags stop
' re-entrant calls, and a data type change empties the caches. TextSettableNode sets property
' values from text, ElementNodeException adds element context to value errors, NodeVariable wraps
' a Name attribute, and OutputMap keeps its input/output script mapping in XML and copies changes
' into the document's map.
Option Explicit On 
<System.ComponentModel.Description("Corresponds to an Input Node, Output Node or Property of an Element.")> _
Public Class Node
    ''' <summary>
    ''' For nodes from the first constructor this matches moFromElement; for sourced nodes it is the
    ''' element that owns moInputSourceNode.
    ''' </summary>
    Private moSourceElement As Element
    Private moSourceVarDef As VarDefinition
    ' &Cache the datatypes that this node can take and relevent parsers
    Private mcolObject As clsCollection
    ''' <summary>
    ''' Parser cache keyed by the same format strings as mcolObject; a cached parser for a format is
    ''' what pGetValues takes to mean that format's value is already computed.
    ''' </summary>
    Private mcolParser As clsCollection
    Private moNodeVariable As NodeVariable
    ''' <summary>
    ''' True while the template computes this output's value, so a re-entrant request for the same
    ''' value raises instead of recursing without end.
    ''' </summary>
    Private mbCallingOutput As Boolean = False
    ''' <summary>
    ''' Guards DataType for input nodes, where the template's type lookup may come back to this
    ''' node.
    ''' </summary>
    Private mbCallingDataTypeFromTemplate As Boolean = False
    ''' <summary>
    ''' Set only by the second constructor; then values, parsers and the NodeVariable all come from
    ''' moInputSourceNode.
    ''' </summary>
    Private mbSourcedByInputNode As Boolean = False
    Private moInputSourceNode As Node

    ''' <summary>
    ''' Nothing means the type has not been worked out yet; the DataTypeChangedInt handler sets it
    ''' back to Nothing.
    ''' </summary>
    Private msDataType As String = Nothing

    ''' <summary>
    ''' Declared WithEvents so moFromVarDefInt_DataTypeChanged runs when this definition's data type
    ''' changes.
    ''' </summary>
    Private WithEvents moFromVarDef As VarDefinition
    Private moFromElement As Element
    Private moXML As System.Xml.XmlNode

    Private sLastXML As String
    Private mbParserInitRecursion As Boolean = False
    ''' <summary>
    ''' Native data type seen by the previous ValueObject call; when it changes, every cached value
    ''' and parser is discarded.
    ''' </summary>
    Private msLastRealFormat As String = ""

    Private Const NULL_NODE_ERROR As String = "Input node not connected"

    <System.ComponentModel.Description("Returns the corresponding Node Variable for this Node.")> _
    Public ReadOnly Property NodeVariable() As NodeVariable
        Get
            ' Sourced nodes share their source node's variable, and outputs ask the template
            ' first, falling back to a new variable backed by a NODEVAR child of this node's XML;
            ' other nodes reach the end of the Get and return Nothing.
            If mbSourcedByInputNode Then
                If Not (moInputSourceNode Is Nothing) Then
                    Return moInputSourceNode.NodeVariable
                Else
                    ' Input node not connected
                    Err.Raise(vbObjectError, , NULL_NODE_ERROR)
                End If
            ElseIf moFromVarDef.DefType = enumVarDefType.vdtOutput Then
                If moNodeVariable Is Nothing Then
                    ' Kept in moNodeVariable, so the template is asked only until a variable has
                    ' been obtained.
                    moNodeVariable = moFromElement.Template().fTemplate().OutputNodeVariable(moFromElement, moFromVarDef.Name)
                    If moNodeVariable Is Nothing Then
                        moNodeVariable = New NodeVariable()
                        moNodeVariable.fInit(AddSingleNode(moXML, "NODEVAR"))
                    End If
                End If
                Return moNodeVariable
            End If
        End Get
    End Property

    <System.ComponentModel.Description("Gets the Element that this Node belongs to.")> _
    Public Function NodeOfElement() As Element
        Return moFromElement
    End Function
    <System.ComponentModel.Description("Gets the VarDefinition on the Script Template that this Node is an instance of.")> _
    Public Function NodeOfVarDef() As VarDefinition
        Return moFromVarDef
    End Function

    <System.ComponentModel.Description("Gets the Source Element for the data in this Node (for Sourced nodes only).")> _
    Public Function SourceElement() As Element
        Return moSourceElement
    End Function
    <System.ComponentModel.Description("Gets the VarDefinition on the Script Template that the Source Node is an instance of.")> _
    Public Function SourceVarDef() As VarDefinition
        Return moSourceVarDef
    End Function
    <System.ComponentModel.Description("Internal Use Only.")> _
    Default Protected Property CachedParser(ByVal vsCastType As String) As ParserBaseClass
        Get
            ' Callers test the result for Nothing to find a format that has no parser yet.
            CachedParser = CType(mcolParser.Item(vsCastType), ParserBaseClass)
        End Get
        Set(ByVal Value As ParserBaseClass)
            ' The collection is keyed by the format string, the same key NodeObject uses.
            mcolParser.Add(Value, vsCastType)
        End Set
    End Property

    ''' <summary>
    ''' Keeps only the native-format value and parser and drops every cast format, so later requests
    ''' for other formats are cast again from the current native value.
    ''' </summary>
    Friend Sub fClearCastCache()
        Dim vOb As Object
        Dim vParser As Object

        ' reset cached casts
        Dim sType As String = DataType()

        ' Read before the collections are recreated, because the new collections start empty.
        vOb = NodeObject(sType)
        vParser = CachedParser(sType)
        mcolObject = New clsCollection
        mcolParser = New clsCollection
        If Not (vOb Is Nothing) Then NodeObject(sType) = vOb
        If Not (vParser Is Nothing) Then CachedParser(sType) = CType(vParser, ParserBaseClass)

    End Sub

    ''' <summary>
    ''' Values per format; ValueObject fills an entry through pGetValues before reading it.
    ''' </summary>
    Protected Property NodeObject(ByVal vsCastType As String) As Object
        Get
            Return mcolObject(vsCastType)
        End Get
        Set(ByVal Value As Object)
            mcolObject.Add(Value, vsCastType)
        End Set
    End Property

    <System.ComponentModel.Description("Gets the Data Type of this Node as a string value.")> _
    Public Function DataType() As String
        ' Worked out once and kept in msDataType: inputs ask the template with this element, so
        ' the type can depend on what is connected, properties use the var definition's own type,
        ' and outputs ask the template.
        If msDataType Is Nothing Then
            Select Case moFromVarDef.DefType

                Case enumVarDefType.vdtInput
                    ' determine the datatype from the parent template
                    If mbCallingDataTypeFromTemplate Then
                        Throw New System.ApplicationException("Unable to Determine Data Type - recursion detected")
                    End If
                    ' The flag is cleared on both success and failure, so one failed lookup does
                    ' not leave later calls reporting recursion.
                    Try
                        mbCallingDataTypeFromTemplate = True
                        msDataType = moFromElement.Template().fTemplate().InputTypeFromElement(moFromVarDef.Name, moFromElement)
                        mbCallingDataTypeFromTemplate = False
                    Catch ex As Exception
                        mbCallingDataTypeFromTemplate = False
                        Throw ex
                    End Try

                Case enumVarDefType.vdtProperty
                    msDataType = moFromVarDef.DataType()

                Case enumVarDefType.vdtOutput
                    msDataType = moFromElement.Template().fTemplate().OutputTypeFromElement(moFromVarDef.Name, moFromElement)
            End Select
        End If
        Return msDataType
    End Function

    <System.ComponentModel.Description("Gets or sets the Value of the Node as a ValueObject, in any supported Data Type.")> _
    Public ReadOnly Property ValueObject(<System.ComponentModel.Description("The required Data Format.  """" means the native or default format.")> Optional ByVal vsDataFormat As String = "") As ParserValueObject
        Get
            Dim sRealFormat As String = DataType
            ' Example: if the previous call saw native type A and DataType now returns B, pInit
            ' empties both caches and every format is recomputed from B.
            If (msLastRealFormat <> "") And (msLastRealFormat <> sRealFormat) Then pInit()

            msLastRealFormat = sRealFormat
            ' An empty format means the native type.
            Dim sFormat As String = psRealDataFormat(vsDataFormat)
            pGetValues(sFormat)
            ' pGetValues has stored an entry for sFormat by now or has thrown.
            Return CType(Me.NodeObject(sFormat), ParserValueObject)
        End Get
    End Property
    Protected ReadOnly Property psRealDataFormat(ByVal vsFormat As String) As String
        Get
            ' Turns the empty format into the native data type and raises if the node has no type.
            If vsFormat = "" Then
                Dim sType As String = Me.DataType
                If sType = "" Then
                    Err.Raise(vbObjectError, , "Data Type not set for this Item") ' just in case
                End If
                Return sType
            End If
            Return vsFormat
        End Get
    End Property

    ''' <summary>
    ''' Fills NodeObject and CachedParser for one format. If a parser is already cached nothing is
    ''' done. Otherwise the native value is produced (from the source node, the template output, or
    ''' a self-initialising parser), or, for any other format, the native value is fetched through
    ''' ValueObject and cast. Both recursion flags are checked first, so a calculation that leads
    ''' back into this node raises an exception instead of looping.
    ''' </summary>
    Private Sub pGetValues(ByVal vsDataFormat As String)

        ' first check recursion level
        If mbCallingOutput Then
            Throw New System.ApplicationException("Unable to calculate Value - recursion detected in operation")
        End If
        If mbParserInitRecursion Then
            Throw New System.ApplicationException("Unable to calculate Value - recursion detected in operation")
        End If

        Dim oData As ParserValueObject
        Dim oParserPersistantValue As ParserBaseClass
        Dim bParserAlreadyInitialised As Boolean

        Dim bValueMustBeCalculated As Boolean = False
        If vsDataFormat = "" Then
            ' Should be caught - but just in case
            Err.Raise(vbObjectError, , "Internal Error: Data Format not set")
        End If
        oData = CType(Me.NodeObject(vsDataFormat), ParserValueObject)
        oParserPersistantValue = CType(Me.CachedParser(vsDataFormat), ParserBaseClass)

        ' Check if the value has never been retrieved (i.e. parser cannot be retrieved with current format code)
        If oParserPersistantValue Is Nothing Then bValueMustBeCalculated = True

        If bValueMustBeCalculated Then

            ' Native branch: the requested format equals the node's own data type.
            If vsDataFormat = DataType() Then ' return native value
                If mbSourcedByInputNode Then
                    If moInputSourceNode Is Nothing Then
                        Err.Raise(vbObjectError, , NULL_NODE_ERROR)
                    Else
                        ' The source node computes and caches its own native value; this node
                        ' keeps a reference to the result.
                        oData = moInputSourceNode.ValueObject(vsDataFormat)                   ' native
                        pGetParser(vsDataFormat, oParserPersistantValue, bParserAlreadyInitialised)
                        If Not bParserAlreadyInitialised Then
                            Try
                                mbParserInitRecursion = True
                                oParserPersistantValue.InitFromValues(oData)
                            Catch ex As Exception
                                ' The parser was cached by pGetParser before initialisation, and a
                                ' cached parser marks the format as computed, so it is removed to
                                ' let the next call try again.
                                mcolParser.Remove(vsDataFormat)
                                Throw ex
                            Finally
                                mbParserInitRecursion = False
                            End Try
                        End If
                    End If
                Else

                    ' ***** Get the native value
                    If moFromVarDef.DefType = enumVarDefType.vdtOutput Then
                        Try
                            mbCallingOutput = True
                            moFromElement.Template().fTemplate().OutputValue(moFromElement, moFromVarDef.Name, oData)                     ' native
                            mbCallingOutput = False
                        Catch ex As Exception
                            mbCallingOutput = False
                            ' Wraps the failure with this element and var definition unless an
                            ' inner node has already done so.
                            pHandleValueError(ex)
                        End Try
                        pGetParser(vsDataFormat, oParserPersistantValue, bParserAlreadyInitialised)
                        If Not bParserAlreadyInitialised Then
                            Try
                                mbParserInitRecursion = True
                                oParserPersistantValue.InitFromValues(oData)
                            Catch ex As Exception
                                mcolParser.Remove(vsDataFormat)
                                Throw ex
                            Finally
                                mbParserInitRecursion = False
                            End Try
                        End If
                    Else
                        ' Properties and unsourced inputs: a new parser reads its value directly
                        ' from the element and var definition.
                        Try
                            pGetParser(vsDataFormat, oParserPersistantValue, bParserAlreadyInitialised)
                            If Not bParserAlreadyInitialised Then
                                Try
                                    mbParserInitRecursion = True
                                    oParserPersistantValue.Init(moFromElement, moFromVarDef)
                                Catch ex As Exception
                                    mcolParser.Remove(vsDataFormat)
                                    Throw ex
                                Finally
                                    mbParserInitRecursion = False
                                End Try
                            End If
                        Catch ex As Exception
                            pHandleValueError(ex)
                        End Try
                    End If
                    ' sets data and asks parser to fetch it.  Parser fetches with current format.
                    oData = oParserPersistantValue.ObjectValue     ' native
                End If
            Else
                'Now cast to the desired format
                oData = ValueObject()

                Dim oNativeParser As ParserBaseClass
                ' The native parser is already cached by the ValueObject call above, so this only
                ' fetches it.
                pGetParser(DataType(), oNativeParser, bParserAlreadyInitialised)

                Dim oValue As ParserValueObject
                oValue = Nothing

                ' The Finder's parser for the target format acts as a prototype that decides
                ' whether the cast is possible and performs it; a per-node parser replaces it at
                ' the next pGetParser call.
                oParserPersistantValue = CType(moFromElement.Document().Finder().Item(FindObjectType.fotParser, vsDataFormat), ParserBaseClass)
                If oParserPersistantValue Is Nothing Then
                    Throw New CantCastException("Unable to Cast to Data Type '" + vsDataFormat + "' - not a loaded type")
                End If
                If oParserPersistantValue.CanCastDataFrom(oNativeParser) = False Then
                    Throw New CantCastException("Unable to Cast from Data Type '" + oNativeParser.DisplayName() + "' to Data Type '" + oParserPersistantValue.DisplayName() + "' - operation not possible")
                Else
                    ' CastDataFrom fills oValue; if it stays Nothing, the parser has no cast for
                    ' this pair.
                    oParserPersistantValue.CastDataFrom(oData, oNativeParser, oValue, Me)

                    If oValue Is Nothing Then
                        Throw New CantCastException("Unable to Cast to Data Type '" + vsDataFormat + "' Casting not implemented")
                    End If

                    ' Gets the node's own parser for the target format, a new instance for
                    ' unsourced nodes or the source node's parser for sourced ones, and
                    ' initialises it from the cast value if it is new.
                    pGetParser(vsDataFormat, oParserPersistantValue, bParserAlreadyInitialised)
                    If Not bParserAlreadyInitialised Then
                        Try
                            oParserPersistantValue.InitFromValues(oValue)
                        Catch ex As Exception
                            mcolParser.Remove(vsDataFormat)
                            Throw ex
                        End Try
                    End If
                    oData = oValue
                End If


            End If
            ' Storing the value here, together with the parser cached above, marks this format as
            ' computed.
            Me.NodeObject(vsDataFormat) = oData
        End If

    End Sub
    ''' <summary>
    ''' An exception that is already an ElementNodeException passes through unchanged, so a failure
    ''' deep in a chain of nodes is wrapped only once, with the innermost element's details.
    ''' </summary>
    Private Sub pHandleValueError(ByVal ex As Exception)
        If TypeOf ex Is ElementNodeException Then
            Throw ex ' just report error once
        Else
            Throw New ElementNodeException(moFromElement, moFromVarDef, ex)
        End If
    End Sub
    ''' <summary>
    ''' Uses the Finder's loaded parser for the type as a prototype and creates a new instance of
    ''' its runtime type with the parameterless constructor, so each node owns its own parser state.
    ''' </summary>
    Private Function poCreateParser(ByVal vsType As String) As ParserBaseClass

        If vsType = "" Then
            Err.Raise(vbObjectError, , "Data Type not set for this Item")
        End If

        Dim oTypeParser As ParserBaseClass
        oTypeParser = CType(moFromElement.Document().Finder().Item(FindObjectType.fotParser, vsType), ParserBaseClass)
        If oTypeParser Is Nothing Then
            Err.Raise(vbObjectError, , "The data type of this item is not a loaded type")
        End If
        Dim oParser As ParserBaseClass
        Dim oParserType As Type
        ' Any failure while creating the instance is swallowed here and reported below as an
        ' unknown type.
        Try
            oParserType = oTypeParser.GetType()
            oParser = Nothing
            oParser = CType(System.Activator.CreateInstance(oParserType), ParserBaseClass)
        Catch
        End Try
        If oParser Is Nothing Then
            Err.Raise(vbObjectError, , "Data type of this item is unknown or not loaded")
        End If
        Return oParser
    End Function
    'Intended for internal use only
    Friend Function foParser(ByVal vsFormat As String) As ParserBaseClass
        ' vsFormat is always a real format
        ' get persistant stored parser is exists
        Dim privParser As ParserBaseClass = CType(CachedParser(vsFormat), ParserBaseClass)

        Dim bParserAlreadyInitialised As Boolean
        ' Computing the value caches and initialises the parser for vsFormat.
        Dim oVal As Object = ValueObject(vsFormat)

        ' This is true only when no parser was cached before the ValueObject call; by now
        ' pGetParser finds the parser that call cached and reports it as initialised, so
        ' InitFromValues is skipped.
        If privParser Is Nothing Then
            pGetParser(psRealDataFormat(vsFormat), privParser, bParserAlreadyInitialised)
            If Not bParserAlreadyInitialised Then
                ' set default for the format type
                privParser.InitFromValues(CType(oVal, ParserValueObject))
            End If
        End If

        Return privParser
    End Function

    ''' <summary>
    ''' Returns the parser for a format, creating and caching it if needed. rbAlreadyInitialised is
    ''' True when the parser was already cached or comes from a source node, and False for a new
    ''' instance the caller must initialise.
    ''' </summary>
    Private Sub pGetParser(ByVal vsFormat As String, ByRef roParser As ParserBaseClass, ByRef rbAlreadyInitialised As Boolean)


        rbAlreadyInitialised = False ' default
        roParser = CType(Me.CachedParser(vsFormat), ParserBaseClass)
        If roParser Is Nothing Then
            If mbSourcedByInputNode Then
                ' Use the parser of the input node source
                ' Only initialised, not real, input nodes have a parser (test by fNeedsOtherValue on the property)
                If Not moInputSourceNode Is Nothing Then
                    ' The source node's foParser computes its value first, so the parser it
                    ' returns is already initialised.
                    roParser = moInputSourceNode.foParser(vsFormat)
                    rbAlreadyInitialised = True
                Else
                    Err.Raise(vbObjectError, , NULL_NODE_ERROR)
                End If
            Else
                roParser = poCreateParser(vsFormat)
            End If
            ' Cached before any initialisation, which is why callers remove it again when their
            ' initialisation fails.
            Me.CachedParser(vsFormat) = roParser

        Else
            rbAlreadyInitialised = True
        End If

    End Sub

    ''' <summary>
    ''' A plain node: the source and owner element and var definition are the same.
    ''' </summary>
    Friend Sub New(ByVal voXML As System.Xml.XmlNode, ByVal voSourceVarDef As VarDefinition, ByVal voSourceElement As Element)
        MyBase.New()
        moSourceElement = voSourceElement
        moXML = voXML
        pInit()
        ' moFromVarDef is assigned through its WithEvents field, which links this node to the
        ' definition's DataTypeChangedInt event.
        moSourceVarDef = voSourceVarDef
        moFromVarDef = moSourceVarDef
        moFromElement = moSourceElement
    End Sub

    ''' <summary>
    ''' A sourced node belongs to the owner element and var definition but takes its data from
    ''' voSourceNode.
    ''' </summary>
    Friend Sub New(ByVal voSourceNode As Node, ByVal voSourceElement As Element, ByVal voSourceVarDef As VarDefinition, ByVal voOwnerElement As Element, ByVal voOwnerVarDef As VarDefinition)
        MyBase.New()
        mbSourcedByInputNode = True
        moInputSourceNode = voSourceNode

        moFromElement = voOwnerElement
        moFromVarDef = voOwnerVarDef

        moSourceElement = voSourceElement
        moSourceVarDef = voSourceVarDef
        pInit()

    End Sub

    ''' <summary>
    ''' Replaces both caches with empty collections; used at construction and whenever the data type
    ''' changes.
    ''' </summary>
    Private Sub pInit()
        mcolObject = New clsCollection
        mcolParser = New clsCollection
    End Sub

    Private Sub moFromVarDefInt_DataTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moFromVarDef.DataTypeChangedInt
        ' Clearing msDataType as well as the caches makes the next DataType or ValueObject call
        ' work everything out again.
        msDataType = Nothing
        pInit()
    End Sub

End Class

<System.ComponentModel.Description("A Node object that allows its value to be set with a text value.")> _
Public Class TextSettableNode
    Inherits Node
    Friend Sub New(ByVal voXML As System.Xml.XmlNode, ByVal voSourceVarDef As VarDefinition, ByVal voSourceElement As Element)
        MyBase.New(voXML, voSourceVarDef, voSourceElement)
    End Sub
    ''' <summary>
    ''' Works only for property nodes: the current value is computed first so a parser exists, that
    ''' parser must implement ISetParserValue to take the text, and then the cast caches are cleared
    ''' so other formats follow the new value.
    ''' </summary>
    <System.ComponentModel.Description("Sets the data in the Node with a text value.")> WriteOnly Property TextValue() As String
        Set(ByVal Value As String)
            ' it is actually rather awkward to just set a string and expect it to  be parsed OK.
            ' We have to use a present parser or create a new one where we set the string

            ' check node is a property
            If Me.NodeOfVarDef.DefType <> enumVarDefType.vdtProperty Then
                Err.Raise(vbObjectError, , "Unable to set a value for non-Property nodes")
            End If

            Dim sFormat As String = DataType()
            ' Computing the value makes sure a parser is cached for sFormat before it is fetched
            ' below.
            Dim vl As ParserValueObject = ValueObject(sFormat)

            ' now often dataformat corresponds to parser type
            Dim privParser As ParserBaseClass
            ' find the parser itself
            privParser = CachedParser(sFormat)

            If Not TypeOf privParser Is ISetParserValue Then
                Throw New System.ApplicationException("Unable to set a value - not supported by Parser")
            End If
            CType(privParser, ISetParserValue).SetParserValue(Value)
            ' Drops every cast format and keeps only native-format entries.
            fClearCastCache()

            ' The native entry is taken from the parser's ObjectValue after the text has been set.
            NodeObject(sFormat) = privParser.ObjectValue

        End Set
    End Property
End Class
Public Class ElementNodeException
    Inherits System.ApplicationException

    Private moVarDefinition As VarDefinition
    Private moElement As Element
    Public Sub New(ByVal voElement As Element, ByVal voVarDef As VarDefinition, ByVal inner As Exception)
        ' Example: for an output named X on element Y whose inner message is M, the message
        ' becomes "Error obtaining value for Output 'X' for Element 'Y' - M"; anything not input
        ' or output is called a Property.
        MyBase.New(("Error obtaining value for " _
                    & IIf(voVarDef.DefType = enumVarDefType.vdtInput, "Input", IIf(voVarDef.DefType = enumVarDefType.vdtOutput, "Output", "Property")) _
                    & " '" + voVarDef.Name + "' for Element '" + voElement.Name + "' - " _
                    + inner.Message), inner)
        moVarDefinition = voVarDef
        moElement = voElement
    End Sub
    Public ReadOnly Property VarDef() As VarDefinition
        Get
            VarDef = moVarDefinition
        End Get
    End Property
    Public ReadOnly Property Element() As Element
        Get
            Element = moElement
        End Get
    End Property
End Class


<System.ComponentModel.Description("An object that represents continuity of data between different input/output nodes.")> _
    Public Class NodeVariable
    Private moXML As System.Xml.XmlNode

    <System.ComponentModel.Description("Sets/gets the name of the Node variable")> _
    Public Property Name() As String
        Get
            ' Any error, such as no XML yet or no Name attribute, is swallowed, so the getter
            ' returns "".
            Try
                Name = ""
                Name = moXML.Attributes.GetNamedItem("Name").Value
            Catch
            End Try
        End Get
        Set(ByVal Value As String)
            SetAttribute(moxml, "Name", Value)
        End Set
    End Property

    ''' <summary>
    ''' The XML is given after construction, so Name reads as "" until this is called.
    ''' </summary>
    Friend Sub fInit(ByVal voXML As System.Xml.XmlNode)
        moXML = voXML
    End Sub

    Friend Sub New()
        MyBase.New()
    End Sub


End Class


<System.ComponentModel.Description("Specifies the configuration of an Output Map")> _
Public Class OutputMap
    ''' <summary>
    ''' Holds INPUTS and OUTPUTS lists of ITEM elements, each identified by an Order attribute, and
    ''' a MAPS list whose MAP elements hold, for each output, the inputs that feed it.
    ''' </summary>
    Dim moXML As System.Xml.XmlNode
    Dim moLib As Library

    Friend Function fDocument() As Document
        Return moLib.Document()
    End Function

    <System.ComponentModel.Description("Sets/Gets the name of the Output Map")> _
    Public Property Name() As String
        Get
            On Error Resume Next
            Name = moXML.Attributes.GetNamedItem("Name").Value
        End Get
        Set(ByVal Value As String)
            SetAttribute(moXML, "Name", Value)
        End Set
    End Property

    <System.ComponentModel.Description("Returns the number of Input Scripts in the Output Map")> _
    Public ReadOnly Property Inputs() As Short
        Get
            ' Counts ITEM children, so indexes are valid only while Order values run 1..count
            ' without gaps.
            Inputs = CShort(moXML.SelectNodes("INPUTS/ITEM").Count)
        End Get
    End Property

    <System.ComponentModel.Description("Returns the number of Output Scripts in the Output Map")> _
    Public ReadOnly Property Outputs() As Short
        Get
            Outputs = CShort(moXML.SelectNodes("OUTPUTS/ITEM").Count)
        End Get
    End Property

    <System.ComponentModel.Description("Sets/gets the name of the specified Input Script")> _
    Default Public Property InputName _
                (<System.ComponentModel.Description("The (1-based) index which specifies the Input Script")> ByVal vnIndex As Integer) As String

        Get
            If (vnIndex < 1) Or (vnIndex > Inputs()) Then
                Err.Raise(vbObjectError, , "Illegal Input index")
            End If
            On Error Resume Next
            ' The item is found or created by its Order attribute; if it has no Name, On Error
            ' Resume Next leaves the result as Nothing.
            InputName = (AddUniqueNode(moXML.SelectSingleNode("INPUTS"), "ITEM", "Order", CStr(vnIndex))).Attributes.GetNamedItem("Name").Value
        End Get
        Set(ByVal Value As String)
            If (vnIndex < 1) Or (vnIndex > Inputs()) Then
                Err.Raise(vbObjectError, , "Illegal Input index")
            End If
            SetAttribute(AddUniqueNode(moXML.SelectSingleNode("INPUTS"), "ITEM", "Order", CStr(vnIndex)), _
                         "Name", Value)
        End Set
    End Property

    <System.ComponentModel.Description("Sets/gets the name of the specified Input Script")> _
    Public Property OutputName _
                (<System.ComponentModel.Description("The (1-based) index which specifies the Output Script")> ByVal vnIndex As Short) As String

        Get
            If (vnIndex < 1) Or (vnIndex > Outputs()) Then
                Err.Raise(vbObjectError, , "Illegal Output index")
            End If
            On Error Resume Next
            ' Same lookup as InputName, but in the OUTPUTS list.
            OutputName = (AddUniqueNode(moXML.SelectSingleNode("OUTPUTS"), "ITEM", "Order", CStr(vnIndex))).Attributes.GetNamedItem("Name").Value
        End Get
        Set(ByVal Value As String)
            If (vnIndex < 1) Or (vnIndex > Outputs()) Then
                Err.Raise(vbObjectError, , "Illegal Output index")
            End If
            SetAttribute(AddUniqueNode(moXML.SelectSingleNode("OUTPUTS"), "ITEM", "Order", CStr(vnIndex)), _
                         "Name", Value)
        End Set
    End Property

    <System.ComponentModel.Description("Sets/gets the sequence of Inputs that form an Output")> _
    Public Property OutputItems(<System.ComponentModel.Description("The (1-based) index specifying the Output Script")> ByVal vnOutputIndex As Short) As String
        Get
            On Error Resume Next
            ' The text is a "+"-separated list of 1-based input indexes, such as "1+3"; a missing
            ' MAP is created and its empty text returned.
            OutputItems = AddUniqueNode(AddSingleNode(moXML, "MAPS"), _
            "MAP", "Output", CStr(vnOutputIndex)).InnerText
        End Get
        Set(ByVal Value As String)
            pCheckOKToAlter()
            If Value <> "" Then

                ' Check if input exists
                Dim vin As String
                ' Each part is read with Val, so with two inputs "1+3" fails on 3, and a
                ' non-numeric part reads as 0 and also fails.
                For Each vin In Split(Value, "+")
                    If ((Val(vin) < 1) Or (Val(vin) > Inputs())) Then
                        Throw New System.ApplicationException("Input not found: Input " & CStr(Val(vin)))
                    End If
                Next
            End If

            AddUniqueNode(AddSingleNode(moXML, "MAPS"), _
            "MAP", "Output", CStr(vnOutputIndex)).InnerText = Value
            pReplaceProjectMapIfRequired()
        End Set
    End Property

    <System.ComponentModel.Description("Returns a coded string that identifies the structure of the Output map")> _
    Public ReadOnly Property Signature() As String
        Get
            Dim i As Short
            Dim sReturn As String

            ' Example: 2 inputs and 1 output fed by "1+2" gives "2/1/1+2/";
            ' pReplaceProjectMapIfRequired compares maps by this string.
            sReturn = Inputs & "/" & Outputs & "/"
            For i = 1 To Outputs()
                sReturn = sReturn + OutputItems(i) + "/"
            Next
            Return sReturn
        End Get
    End Property

    <System.ComponentModel.Description("Adds a new input to the Output Map.  The index of the new Input is returned.")> _
    Public Function AddInput() As Short
        pCheckOKToAlter()
        ' The new input takes Order count+1, one above the highest index while Orders are
        ' contiguous.
        Dim iNewIndex As Short = CShort(Inputs() + 1)
        AddUniqueNode(AddSingleNode(moXML, "INPUTS"), "ITEM", "Order", CStr(iNewIndex))
        pReplaceProjectMapIfRequired()
        AddInput = iNewIndex
    End Function


    <System.ComponentModel.Description("Deletes the last (highest Index) input.")> _
    Public Sub DeleteInput()
        pCheckOKToAlter()
        Dim oNode As System.Xml.XmlNode
        ' Removes the item whose Order equals the count, which is the highest one while Orders run
        ' 1..count.
        oNode = moXML.SelectSingleNode("INPUTS/ITEM[@Order = '" & CStr(Inputs()) & "']")
        If Not (oNode Is Nothing) Then
            oNode.ParentNode.RemoveChild(oNode)
            pReplaceProjectMapIfRequired()
        End If
    End Sub

    <System.ComponentModel.Description("Adds a new Output to the Output Map.  The index of the new Output is returned.")> _
    Public Function AddOutput() As Short
        pCheckOKToAlter()
        ' Same numbering scheme as AddInput, on the OUTPUTS list.
        Dim iNewIndex As Short = CShort(Outputs() + 1)
        AddUniqueNode(AddSingleNode(moXML, "OUTPUTS"), "ITEM", "Order", CStr(iNewIndex))
        pReplaceProjectMapIfRequired()
        AddOutput = iNewIndex
    End Function

    <System.ComponentModel.Description("Deletes the last (highest Index) Output.")> _
    Public Sub DeleteOutput()
        pCheckOKToAlter()
        Dim oNode As System.Xml.XmlNode
        ' Same removal scheme as DeleteInput, on the OUTPUTS list.
        oNode = moXML.SelectSingleNode("OUTPUTS/ITEM[@Order = '" & CStr(Outputs()) & "']")
        If Not (oNode Is Nothing) Then
            oNode.ParentNode.RemoveChild(oNode)
            pReplaceProjectMapIfRequired()
        End If
    End Sub

    ''' <summary>
    ''' Valid means at least one input and one output, a non-empty mapping for every output, and
    ''' every input used by some output. Example: with 3 inputs and outputs mapped "1+2" and "2",
    ''' input 3 is never used and an exception is thrown.
    ''' </summary>
    Friend Sub fCheckMapValid()
        Dim colTest As New Collection
        Dim v As String
        Dim i, j As Integer
        Dim sTemp As String
        Dim vSplit As String()

        If Inputs = 0 Then Throw New BadOutputMapException("No Input Scripts Specified")
        If Outputs = 0 Then Throw New BadOutputMapException("No Output Scripts Specified")

        For i = 1 To Outputs()
            sTemp = OutputItems(CShort(i))
            If sTemp = "" Then Throw New BadOutputMapException("No Input Scripts specified for the Mapping to Output Script '" + OutputName(CShort(i)) + "'")
            vSplit = Split(sTemp, "+")

            ' Check if input exists
            Dim vin As String
            For j = LBound(vSplit) To UBound(vSplit)
                vin = CStr(Val(vSplit(j)))
                Try
                    ' Keyed by the input number, so a repeated input throws a duplicate error that
                    ' is swallowed and the input is counted once.
                    colTest.Add(vin, vin)
                Catch
                End Try
            Next
        Next
        For i = 1 To Inputs()

            Try
                ' A missing key throws, which here means no output uses input i.
                v = CStr(colTest.Item(CStr(i)))
            Catch
                Throw New BadOutputMapException("Input Script '" + InputName(i) + "' is not linked to any Output")
            End Try
        Next
    End Sub

    <System.ComponentModel.Description("Checks to see if the Output Map can be altered.")> _
    Public Sub CheckChange()
        pCheckOKToAlter()
    End Sub

    Private Sub pCheckOKToAlter()
        ' Changes are refused once the Finder's value for script templates is more than 1.
        If Me.moLib.Document().Finder()(FindObjectType.fotScriptTemplate) > 1 Then
            Throw New MapReadOnlyException("Unable to alter Mapping - Script Templates are present in the Project and/or loaded libraries.")
        End If
    End Sub

    Friend Sub New(ByVal voXML As System.Xml.XmlNode, ByVal voLib As Library)
        MyBase.New()
        moLib = voLib
        moXML = voXML
    End Sub

    Friend Function foXML() As System.Xml.XmlNode
        Return moXML
    End Function

    Private Sub pReplaceProjectMapIfRequired()
        ' A map belonging to the internal library stops here; any other map's changes are copied
        ' into the document's map when their signatures differ.
        If moLib.foLibraries().InternalLibrary() Is moLib Then Exit Sub
        Dim oMap As OutputMap = moLib.Document().OutputMap
        If oMap.Signature <> Me.Signature() Then
            oMap.fReplaceOutputMap(Me)
        End If
        oMap = Nothing
    End Sub
    Friend Sub fReplaceOutputMap(ByVal voWithOutputMap As OutputMap)
        Dim oNewNode, oOldNode As System.Xml.XmlNode
        oNewNode = voWithOutputMap.foXML()
        ' ImportNode makes a deep copy owned by this map's XML document, so the copy can be added
        ' to this tree even when the other map belongs to another document.
        oOldNode = Me.moXML.OwnerDocument.ImportNode(oNewNode, True)

        ' finally replace the Old with the new!
        Dim oParent As System.Xml.XmlNode
        oParent = Me.moXML.ParentNode
        oParent.RemoveChild(Me.moXML)

        ' The copy is appended as the parent's last child rather than in the old position, and
        ' moXML moves to it so later reads use the new content.
        oParent.AppendChild(oOldNode)
        Me.moXML = oOldNode
    End Sub

End Class
