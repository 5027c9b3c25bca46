''' <summary>
''' Groups two Long positions and an ItemType value as public fields.
''' </summary>
Public Class Range
    Public StartPos As Long
    Public EndPos As Long
    Public nType As ItemType
End Class
