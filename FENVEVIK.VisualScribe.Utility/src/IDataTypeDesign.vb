Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine

''' <summary>The Interface to be Implemented by User Controls to edit the Design time settings of Parsers.</summary>
''' <remarks>Design time settings are intended to fine tune the Parser to suit the Script template it part of.  
''' Each design control will be incorporated in its own indivudal output formatting Syntax specific to the script template it is part of.
''' Options include Printing reference ID, State and Application Property values in either Plain text or XML at the Parser's location within a script document.</remarks>
Public Interface IDataTypeDesign

    ''' <summary>Fired when the user edits any Design time settings.</summary>
    Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>Initialises the control in the context of a Parser Type.</summary>
    ''' <param name="voTemplate">The Script Template that has the parser as part of its Definition.</param>
    ''' <param name="vsKey">The Handle key of the parser.</param>
    ''' <param name="vnDataType">The data type to which the parser is to output data.</param>
    ''' <remarks>Each parser registered with the system adds a Parser Node into a Script Template, and each Node
    ''' has the Handle of the Parser Type it is running as an attribute of this Parser Node.</remarks>
    Sub Init(ByVal voTemplate As Engine.ScriptTemplate, ByVal vsKey As String, ByVal vnDataType As Engine.enumVarDefType)

End Interface
