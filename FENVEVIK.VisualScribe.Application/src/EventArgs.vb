' Defines two event argument types built on ElementEventArgs. Each one passes the element key to
' the base constructor and adds one payload: a set of sub-elements or a selected VarDefinition.
Imports FENVEVIK.VisualScribe.Engine

Friend Class SubElementEventArgs
  Inherits ElementEventArgs
  Public SubElements As Elements

  Public Sub New(ByVal vsElementKey As String, ByVal voElements As Elements)
    MyBase.New(vsElementKey)
    SubElements = voElements
  End Sub

End Class

Friend Class ElementNodeEventArgs
  Inherits ElementEventArgs

  Public SelectedVarDef As VarDefinition

  Public Sub New(ByVal vsElementKey As String, ByVal voSelNode As VarDefinition)
    MyBase.New(vsElementKey)
    SelectedVarDef = voSelNode
  End Sub

End Class
