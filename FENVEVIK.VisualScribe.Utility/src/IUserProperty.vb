Imports System.Windows.Forms
Imports System.ComponentModel

Imports FENVEVIK.VisualScribe.Engine

''' <summary>The Interface to be Implemented by User Controls to edit the Script Building time settings of Parsers.</summary>
''' <remarks>Script Building time settings are intended to fine tune the instance of the Parser Type as it appears within an actual script document.  
''' Each design control will be incorporated in its own indivudal output formatting Syntax specific to the script template it is part of.
''' Options include Printing reference ID, State and Application Property values in either Plain text or XML at the Parser's location within a script document.</remarks>
<Description("The Interface to be Implemented by User Controls to edit the Script Building time settings of Parsers.")> _
Public Interface IUserProperty

    ''' <summary>Fired when the user edits the data.</summary>
    <Description("Fired when the user edits the data.")> _
    Event DataChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>Initialises the control in the context of the Property of a particular Element.</summary>
    ''' <param name="voElement">The Element whose Property is to be edited.</param>
    ''' <param name="vsPropertyKey">The Key to the Property being edited.</param>
    ''' <remarks>In this Initialisation procedure, the Element and the Property 
    ''' are both provided for context to allow access to other related properties
    ''' which may also be affected by the one currently being edited, as well as to include 
    ''' other properties as optional settings.</remarks>
    <Description("Initialises the control in the context of the Property of a particular Element.")> _
    Sub Init(<Description("The Element whose Property is to be edited.")> ByVal voElement As Engine.Element, <Description("The Key to the Property being edited.")> ByVal vsPropertyKey As String)

    ''' <summary>Initialises the control in the context of a Node definition only.</summary>
    ''' <param name="voVar">The Node definition context.</param>
    <Description("Initialises the control in the context of a Node definition only.")> _
    Sub Init(<Description("The Node definition context.")> ByVal voVar As VarDefinition)

    ''' <summary>The preferred width of the control in pixels.</summary>
    <Description("The preferred width of the control in pixels.")> _
    Function PreferredWidth() As Integer

    ''' <summary>The preferred height of the control in pixels.</summary>
    <Description("The preferred height of the control in pixels.")> _
    Function PreferredHeight() As Integer

End Interface
