Imports System.Drawing

''' <summary>
''' Keys of several elements (a selection) in one event. The single-key args are the engine's
''' Engine.ElementEventArgs, which the classes below extend.
''' </summary>
Public Class ElementsEventArgs
    Inherits System.EventArgs

    Public ElementKeys() As String
    Public Sub New(ByVal vsElementKeys() As String)
        ElementKeys = vsElementKeys
    End Sub
End Class

Public Class ElementPositionEventArgs
    Inherits Engine.ElementEventArgs

    Public Point As Point
    Public Sub New(ByVal vsElement As String, ByVal voPoint As Point)
        MyBase.New(vsElement)
        Point = voPoint
    End Sub
End Class


Public Class ElementIOEventArgs
    Inherits Engine.ElementEventArgs

    Public Input As Boolean
    Public NodeKey As String
    Public Sub New(ByVal vsElement As String, ByVal vbInput As Boolean, ByVal vsNodeKey As String)
        MyBase.New(vsElement)
        Input = vbInput
        NodeKey = vsNodeKey
    End Sub
End Class
''' <summary>
''' Link between two nodes. The inherited fields describe one end and the From fields describe the
''' other end.
''' </summary>
Public Class NodeLinkEventArgs
    Inherits ElementIOEventArgs

    Public FromElementKey As String
    Public FromElementInput As Boolean
    Public FromNodeKey As String
    ''' <summary>
    ''' The first three arguments go to the base class. The last three fill the From fields, so
    ''' vsFromNodeKey becomes FromNodeKey, not NodeKey.
    ''' </summary>
    Public Sub New(ByVal vsElementKey As String, ByVal vbInput As Boolean, ByVal vsNodeKey As String, _
    ByVal vsFromElementKey As String, ByVal vbFromElementInput As Boolean, ByVal vsFromNodeKey As String)
        MyBase.New(vsElementKey, vbInput, vsNodeKey)
        FromNodeKey = vsFromNodeKey
        FromElementInput = vbFromElementInput
        FromElementKey = vsFromElementKey
    End Sub

End Class
