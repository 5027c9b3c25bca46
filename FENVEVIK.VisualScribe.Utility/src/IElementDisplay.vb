Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Imports System.Drawing
Imports System

<System.Runtime.InteropServices.Guid("59435B7F-B6A9-495e-A47B-66FEC3DE3F94")> _
Public Interface IElementDisplay
    ''' <summary>
    ''' The two overloads let a display be built either for one element or for a whole script
    ''' template, with the number of inputs and outputs to show.
    ''' </summary>
    Sub Init(ByRef voElement As Engine.Element, ByVal vnInputs As Integer, ByVal vnOutputs As Integer)
    Sub Init(ByRef voScriptTemplate As Engine.ScriptTemplate, ByVal vnInputs As Integer, ByVal vnOutputs As Integer)
    Sub Refresh()
    ''' <summary>
    ''' Being the default property, display(i) returns the position of input i, the same as
    ''' InputPos(i).
    ''' </summary>
    Default ReadOnly Property InputPos(ByVal vnInputIndex As Short) As Drawing.Point
    ReadOnly Property OutputPos(ByVal vnOutputIndex As Short) As Drawing.Point
    ReadOnly Property PreferHeight() As Integer
    ReadOnly Property PreferWidth() As Integer
    Sub RenameElement()
    Event evDrag(ByVal sender As Object, ByVal e As ElementPositionEventArgs)
    Event evSelectElement(ByVal sender As Object, ByVal e As ElementEventArgs)
    Event evRightClick(ByVal sender As Object, ByVal e As ElementPositionEventArgs)
    Event evIOPositionChange(ByVal sender As Object, ByVal e As ElementIOEventArgs)
    Event evRequestSizeChange(ByVal sender As Object, ByVal e As ElementEventArgs)
    Property Selection() As enumElementSelection
    Property Zoom() As Short

End Interface
