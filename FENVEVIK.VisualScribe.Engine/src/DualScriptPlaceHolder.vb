' Pairs a position in the input script with the matching position in the output script, together
' with the Element being processed at that point. ScriptOutput creates one whenever a nested
' script records a warning or an error. Each level links the placeholder it creates to the child's
' placeholder through fSubPlace, so following SubPlace walks down into ever more deeply nested
' scripts. The only value that can change after construction is that link.
Option Strict On
Option Explicit On
Imports System.ComponentModel

<Description("Provides a bookmark or pointer to positions within an Input Script and its corresponding position in the Output Script.")> Public Class DualScriptPlaceHolder

#Region "Class variables and declarations"

    Private moSource As ScriptPlaceHolder  '<Not Persisted>
    Private moOutput As ScriptPlaceHolder
    ''' <summary>
    ''' Nothing at the deepest level of nesting; otherwise it is the placeholder recorded by the
    ''' nested script beneath this one.
    ''' </summary>
    Private moSubPlace As DualScriptPlaceHolder   '<Not Persisted> Sub placeholder that represents a more specific position

    Private moElement As Element '<Not Persisted>
    '   Element for the source script position

#End Region  'Class variables and declarations

    ''' <summary>
    ''' The two script placeholders and the element are fixed here; only the sub place can be set
    ''' afterwards.
    ''' </summary>
    Friend Sub New(ByVal voSourceScript As ScriptPlaceHolder, ByVal voOutputScript As ScriptPlaceHolder, ByVal voInElement As Element)
        moSource = voSourceScript
        moOutput = voOutputScript
        moElement = voInElement
    End Sub

    <Description("The Element in which the placeholder is positioned.")> Public ReadOnly Property InElement() As Element
        Get
            InElement = moElement
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only the engine can chain placeholders; ScriptOutput calls it as a child's
    ''' warning or error climbs to the parent, and a second call replaces the earlier link.
    ''' </summary>
    Friend Sub fSubPlace(ByVal voPlace As DualScriptPlaceHolder)
        moSubPlace = voPlace
    End Sub

    <Description("If not nothing, provides a more specific location within the Input/Output scripts, thus providing a 'stack trace' of placeholders.")> Public ReadOnly Property SubPlace() As DualScriptPlaceHolder
        Get
            SubPlace = moSubPlace
        End Get
    End Property

    <Description("Gets the Placeholder within the Source Script.")> Public ReadOnly Property Source() As ScriptPlaceHolder
        Get
            Source = moSource
        End Get
    End Property

    <Description("Gets the Placeholder within the Output Script.")> Public ReadOnly Property Output() As ScriptPlaceHolder
        Get
            Output = moOutput
        End Get
    End Property

End Class
