''' <summary>
''' Empty friend class; it declares no members or behaviour of its own.
''' </summary>
Friend Class DebugForm

End Class
