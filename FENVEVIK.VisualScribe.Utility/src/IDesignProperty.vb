Imports System.Windows.Forms
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

''' <summary>The Interface to be Implemented by User Controls to edit the design time settings of Parsers.</summary>
''' <remarks>Design time settings are intended to fine tune the Parser to suit the Script template it is part of.  
''' Each design control will be incorporated in its own indivudal output formatting Syntax specific to the script template it is part of.
''' Options include Printing reference ID, State and Application Property values in either Plain text or XML at the parser's location within a script document.</remarks>
<Description("The Interface to be Implemented by User Controls to edit the design time settings of Parsers.")> _
Public Interface IDesignProperty

    ''' <summary>Fired when the data has been changed by the user.</summary>
    <Description("Fired when the data has been changed by the user.")> _
    Event DataChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>Initialises the User Control with appropriate data.</summary>
    ''' <param name="voVarDef">The Property Node that is to have its design time data edited.</param>
    <Description("Initialises the User Control with appropriate data.")> _
    Sub Init(<Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition)

End Interface
