' Carries the message and the optional input and output location of the error that stopped
' generation. ScriptOutput builds it from its recorded error placeholder, taking the text from
' that placeholder's output message. Its values cannot change after construction.
Option Strict On
Option Explicit On
Imports System.ComponentModel

<Description("Provides information about an error that occurred while generating the Output Script.")> Public Class ScriptError
    Private msError As String
    Private moPlace As DualScriptPlaceHolder

    Friend Sub New(ByVal vsErrorString As String, Optional ByVal voPlace As DualScriptPlaceHolder = Nothing)
        msError = vsErrorString
        moPlace = voPlace
    End Sub

    <Description("Gets text describing the error.")> Public ReadOnly Property ErrorString() As String
        Get
            ErrorString = msError
        End Get
    End Property

    <Description("Gets the location within the Input and Output Scripts for debugging purposes.")> Public ReadOnly Property ScriptLocation() As DualScriptPlaceHolder
        Get
            ScriptLocation = moPlace
        End Get
    End Property

End Class
