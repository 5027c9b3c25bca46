Imports System.ComponentModel

''' <summary>
''' Implementers must be able to set their whole value from the single string passed in.
''' </summary>
<Description("Allows a Parser's value to be set only by a single string value.")> _
Public Interface ISetParserValue
    ''' <summary>Called to set the value of a Parser using a single string value.</summary>
    <Description("Called to set the value of a Parser using a single string value.")> _
    Sub SetParserValue(<Description("The string value to be used to set the value of the Parser.")> ByVal vsInitString As String)
End Interface
