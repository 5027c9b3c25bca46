''' <summary>
''' The heading strip of a pane in the main window: a ShadePanel whose colours, caption and font the
''' designer sets.
''' </summary>
Public Class HeaderShadePanel
    Inherits ShadePanel
End Class
