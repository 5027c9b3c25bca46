Imports System.Drawing

Public Class ElementEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Public field rather than a property. The constructor sets it, but handlers can still
    ''' overwrite it.
    ''' </summary>
    Public ElementKey As String
    Public Sub New(ByVal vsElementKey As String)
        ElementKey = vsElementKey
    End Sub
End Class

Public Class ElementPositionEventArgs
    Inherits ElementEventArgs

    Public Point As Point
    Public Sub New(ByVal vsElement As String, ByVal voPoint As Point)
        MyBase.New(vsElement)
        Point = voPoint
    End Sub
End Class


Public Class ElementIOEventArgs
    Inherits ElementEventArgs

    Public Input As Boolean
    Public NodeIndex As Integer
    Public Sub New(ByVal vsElement As String, ByVal vbInput As Boolean, ByVal vnIndex As Integer)
        MyBase.New(vsElement)
        Input = vbInput
        NodeIndex = vnIndex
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
    Public FromNodeIndex As Integer
    ''' <summary>
    ''' The first three arguments go to the base class. The last three fill the From fields, so
    ''' vnNodeIndex becomes FromNodeIndex, not NodeIndex.
    ''' </summary>
    Public Sub New(ByVal vsElementKey As String, ByVal vbInput As Boolean, ByVal vnIndex As Integer, _
    ByVal vsFromElementKey As String, ByVal vbFromElementInput As Boolean, ByVal vnNodeIndex As Integer)
        MyBase.New(vsElementKey, vbInput, vnIndex)
        FromNodeIndex = vnNodeIndex
        FromElementInput = vbFromElementInput
        FromElementKey = vsFromElementKey
    End Sub

End Class
