''' <summary>
''' Event data that carries one action string, set by the constructor, to the handlers of an event.
''' </summary>
Friend Class PropertiesEditedArgs
    Inherits System.EventArgs

    Public Action As String

    Public Sub New(ByVal vsAction As String)
        Action = vsAction
    End Sub
End Class
