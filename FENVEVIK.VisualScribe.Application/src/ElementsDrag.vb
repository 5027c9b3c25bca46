' Bundles the state of a drag: the selection being moved, a point offset, the dragged element and
' the source form. The constructor fills all four, and each is a public field.
Imports FENVEVIK.VisualScribe.Engine

Friend Class ElementsDrag
  Public ElemSelection As ElemSelection
  Public Offset As Point
  Public DraggedElement As Element
  Public DraggedFromForm As frmElements

  Public Sub New(ByVal voSelection As ElemSelection, ByVal voOffset As Point, ByVal voDraggedElem As Element, ByVal voDraggedFromForm As frmElements)
    Me.ElemSelection = voSelection
    Me.Offset = voOffset
    Me.DraggedElement = voDraggedElem
    Me.DraggedFromForm = voDraggedFromForm
  End Sub

End Class
