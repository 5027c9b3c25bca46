''' <summary>
''' Implementers act on MenuClick and can raise StatusMessage with engine status arguments.
''' </summary>
Public Interface IMenuEntry

    Event StatusMessage(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.StatusMessageEventArgs)

    Sub MenuClick()

End Interface
