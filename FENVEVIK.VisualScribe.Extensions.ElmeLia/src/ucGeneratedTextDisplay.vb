' Shows a node's generated-text script in the seTest editor, with built-in functions for
' intellisense. The node's value object is cast to GeneratedTextInfo, so a value of any other type
' throws InvalidCastException.
Option Strict On
Option Explicit On 
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucGeneratedTextDisplay
    Inherits System.Windows.Forms.UserControl
    Implements IDataDisplay

    <System.ComponentModel.Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<System.ComponentModel.Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements FENVEVIK.VisualScribe.Utility.IDataDisplay.DisplayData
        Dim oColl As New IxreVio.ScriptEditor.BuiltInFunctions()
        oColl = Utility.Intellisense.colBuiltIns()
        seTest.BuiltIns = oColl
        Dim gen As GeneratedTextInfo = CType(voNode.ValueObject(), GeneratedTextInfo)

        seTest.oText = gen.Script
    End Sub


End Class
