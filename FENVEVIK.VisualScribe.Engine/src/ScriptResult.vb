' Exposes the results of one ScriptOutput after generation. Each accessor forwards to that output,
' so text and XML are recomputed on every call rather than stored. Text comes from fsResultText
' and XML from foResultXML. Warnings and the error that stopped generation come from the output's
' recorded placeholders.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.ComponentModel

<Description("Contains the Results of the Generation of a single Output Script, including Script, errors and warnings.")> Public Class ScriptResult

    Private moScriptOutput As ScriptOutput
    Private moError As ScriptError
    Private moSub As ScriptResult

    Friend Sub New(ByVal voScriptOutput As ScriptOutput)
        moScriptOutput = voScriptOutput
    End Sub

    Friend Function foScriptOutput() As ScriptOutput
        foScriptOutput = moScriptOutput
    End Function

    <Description("Gets the text of the Output Script.")> Public Function Script() As String
        Script = moScriptOutput.fsResultText()
    End Function

    <Description("Gets the XML representation of the Output Script.")> Public Function ScriptXML() As XmlNode
        ScriptXML = moScriptOutput.foResultXML()
    End Function

    <Description("Gets the collection of DualScriptPlaceHolder objects that represent Warnings raised during Generation.")> Public Function Warnings() As Collection
        Warnings = moScriptOutput.fWarnings()
    End Function

    <Description("Returns the error that aborted the Script Generation, or nothing if successful.")> Public Function ScriptError() As ScriptError
        ScriptError = moScriptOutput.fScriptError()
    End Function
End Class
