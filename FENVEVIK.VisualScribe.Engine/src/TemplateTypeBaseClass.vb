Imports System.ComponentModel

''' <summary>
''' Subclasses must implement DisplayName, OutputValue, UserInputs, UserOutputs and UserProperties.
''' Every other member has a default and needs overriding only when that default does not fit.
''' </summary>
<Description("The Base Class for designing and creating new Script Template Types.")> _
Public MustInherit Class TemplateTypeBaseClass

    ''' <summary>
    ''' Returns the assembly qualified the name for the specified object.  Used for
    ''' specifying the object in a string.
    ''' </summary>
    ''' <param name="voObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Assembly qualified name identifies the specified object.")> _
    Public Shared Function sGetComponentName( _
        <Description("The object for which to generate the string identifier.")> ByVal voObj As Object) As String
        ' Delegates to ParserBaseClass, so template types and parsers produce these names the same
        ' way.
        sGetComponentName = ParserBaseClass.sGetComponentName(voObj)
    End Function
    ''' <summary>
    ''' Returns the name describing the Template Type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the name describing the Template Type.")> _
    Public MustOverride Function DisplayName() As String

    ''' <summary>
    ''' Calculates and returns the value of the data appearing on the specified Output Node.
    ''' </summary>
    ''' <param name="voElement">The Element for which to calculate the Output Node value.</param>
    ''' <param name="vsOutputKey">The name of the Output Node to calculate.</param>
    ''' <param name="roOutputObject">Hold the return Output Node object value.</param>
    ''' <remarks></remarks>
    <Description("Calculates and returns the value of the data appearing on the specified Output Node.")> _
    Public MustOverride Sub OutputValue( _
        <Description("The Element for which to calculate the Output Node value.")> ByVal voElement As Element, _
        <Description("The name of the Output Node to calculate.")> ByVal vsOutputKey As String, _
        <Description("Hold the return Output Node object value.")> ByRef roOutputObject As ParserValueObject)

    ''' <summary>
    ''' Returns a string that uniquely identifies a User Control used to Display an Element based on the Template Type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns a string that uniquely identifies a User Control used to Display an Element based on the Template Type.")> _
    Public Overridable Function DisplayTypeName() As String
        ' The default is an empty string, which is what callers receive whenever a subclass does
        ' not override.
        Return ""
    End Function
    ''' <summary>
    ''' Returns a string that uniquely identifies a User Control used to obtain information about a particular Input Node at Design Time.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns a string that uniquely identifies a User Control used to obtain information about a particular Input Node at Design Time.")> _
    Public Overridable Function InputTypeEditorTypeName() As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns the Data Type of the specified Input Node of the specified Element.
    ''' </summary>
    ''' <param name="vsInputKey">The name of the Input Node.</param>
    ''' <param name="voElement">The Element.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Data Type of the specified Input Node of the specified Element.")> _
    Public Overridable Function InputTypeFromElement( _
        <Description("The name of the Input Node.")> ByVal vsInputKey As String, _
        <Description("The Element.")> ByVal voElement As Element) As String
        ' By default every input and output data type is an empty string, whatever the key,
        ' element or template.
        Return ""
    End Function
    ''' <summary>
    ''' Returns the Data Type of the specified Input Node as defined by the specified Element.
    ''' </summary>
    ''' <param name="vsInputKey">The name of the Input Node.</param>
    ''' <param name="voTemplate">The Script Template for which to obtain the Input data type.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Data Type of the specified Input Node as defined by the specified Element.")> _
    Public Overridable Function InputTypeFromTemplate( _
        <Description("The name of the Input Node.")> ByVal vsInputKey As String, _
        <Description("The Script Template for which to obtain the Input data type.")> ByVal voTemplate As ScriptTemplate) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns True if this Script Template type is a Container type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns True if this Script Template type is a Container type.")> _
    Public Overridable Function IsContainer() As Boolean
        ' By default a template type is not a container.
        Return False
    End Function
    ''' <summary>
    ''' Returns true if the user is allowed to Add or Remove Input Nodes.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns true if the user is allowed to Add or Remove Input Nodes.")> _
    Public MustOverride Function UserInputs() As Boolean

    ''' <summary>
    ''' Provides information on the link between the Input and Output Nodes.
    ''' </summary>
    ''' <param name="voElement">The Element for which to provide the link information.</param>
    ''' <param name="vsOutputKey">The name of the Output Node.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Provides information on the link between the Input and Output Nodes.")> _
    Public Overridable Function OutputNodeVariable( _
        <Description("The Element for which to provide the link information.")> ByVal voElement As Element, _
        <Description("The name of the Output Node.")> ByVal vsOutputKey As String) As NodeVariable

        ' By default no output node has a link.
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the Data Type of the specified Output Node of the specified Element.
    ''' </summary>
    ''' <param name="vsOutputName">The name of the Output Node.</param>
    ''' <param name="voElement">The Element.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Data Type of the specified Output Node of the specified Element.")> _
    Public Overridable Function OutputTypeFromElement( _
        <Description("The name of the Output Node.")> ByVal vsOutputName As String, _
        <Description("The Element.")> ByVal voElement As Element) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns the Data Type of the specified Output Node as defined by the specified Element.
    ''' </summary>
    ''' <param name="vsOutputName">The name of the Output Node.</param>
    ''' <param name="voTemplate">The Script Template for which to obtain the Output data type.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Data Type of the specified Output Node as defined by the specified Element.")> _
    Public Overridable Function OutputTypeFromTemplate( _
        <Description("The name of the Output Node.")> ByVal vsOutputName As String, _
        <Description("The Script Template for which to obtain the Output data type.")> ByVal voTemplate As ScriptTemplate) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns a string that uniquely identifies a User Control used to obtain information about a particular Output Node at Design Time.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns a string that uniquely identifies a User Control used to obtain information about a particular Output Node at Design Time.")> _
    Public Overridable Function OutputCalcEditorTypeName() As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns a collection of all SubElementsItem objects representing all available SubElements.
    ''' </summary>
    ''' <param name="voElement">The Element for which to obtain the collection of SubElements.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns a collection of all SubElementsItem objects representing all available SubElements.")> _
            Public Overridable Function SubElementsList( _
                <Description("The Element for which to obtain the collection of SubElements.")> ByVal voElement As Element) As Collection
        ' Each call returns a new empty Collection, so a caller adding to it does not affect later
        ' calls.
        Return New Collection
    End Function


    ''' <summary>
    ''' Returns true if the user is allowed to Add or Remove Output Nodes.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns true if the user is allowed to Add or Remove Output Nodes.")> _
    Public MustOverride Function UserOutputs() As Boolean

    ''' <summary>
    ''' Returns true if the user is allowed to Add or Remove Properties.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns true if the user is allowed to Add or Remove Properties.")> _
    Public MustOverride Function UserProperties() As Boolean

    ''' <summary>
    ''' Returns true if the specified Output Node for the specified Template is externally visible node.
    ''' </summary>
    ''' <param name="voTemplate">The Script Template for which to return the information.</param>
    ''' <param name="vsOutputKey">The name of the Output Node.</param>
    ''' <returns></returns>
    ''' <remarks>This information is used in the Library Explorer.</remarks>
    <Description("Returns true if the specified Output Node for the specified Template is externally visible node.")>
    Public Overridable Function OutputNodeIsVisibleExternally(
        <Description("The Script Template for which to return the information.")> ByVal voTemplate As ScriptTemplate,
        <Description("The name of the Output Node.")> ByVal vsOutputKey As String) As Boolean
        ' By default every output node is visible externally.
        Return True
    End Function

End Class
