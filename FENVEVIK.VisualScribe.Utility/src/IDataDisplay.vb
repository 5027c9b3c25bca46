Imports Microsoft.VisualBasic.ControlChars
Imports System.Windows.Forms
Imports System.Xml
Imports System
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

''' <summary>The Interface to be Implemented by User Controls that are to display Data of a particular format defined by a Parser.</summary>
''' <remarks>Each custom display control will be incorporated in its own indivudal output formatting Syntax specific to the parser it is designed for.
''' Options include Printing Data in either Plain text, XML or Database table formats.</remarks>
<Description("The Interface to be Implemented by User Controls that are to display Data of a particular format defined by a Parser.")> _
Public Interface IDataDisplay

    ''' <summary>Initialises the User control by providing it with the data to be displayed.</summary>
    ''' <param name="voNode">The Node that contains the data to be displayed.</param>
    <Description("Initialises the User control by providing it with the data to be displayed.")> _
    Sub DisplayData(<Description("The Node that contains the data to be displayed.")> ByVal voNode As Engine.Node)

End Interface
