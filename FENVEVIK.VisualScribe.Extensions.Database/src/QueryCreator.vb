' Gets the SQL query text stored on an element's property and hands it back through Result.
' Execute finds the property named by the variable definition and reads it as query builder info.
' It calls Restore on the value of the node that the info's text reference points to, then copies
' the info's query text. Any failure is stored and rethrown when Result is read. ExecutionFinished
' is raised after every run.
Option Compare Text
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia.Dictionary
Imports FENVEVIK.VisualScribe.Engine

#If config <> "Lite" Then
'''<summary>Simple component to call SQL query creator function and return the result.</summary>
Friend Class QueryCreator
  Private moElement As Element
  Private moVarDef As VarDefinition

  Public Event ExecutionFinished(ByVal sender As Object, ByVal e As EventArgs)

  Public Sub New(ByVal voElement As Element, ByVal voVarDef As VarDefinition)
    moElement = voElement
    moVarDef = voVarDef
  End Sub

  Public Enum OperationState
    Inactive = 0
    Executing
  End Enum
  Private mnState As OperationState = OperationState.Inactive

  Public ReadOnly Property State() As OperationState
    Get
      Return mnState
    End Get
  End Property

  Private msResult As String = ""
  Private moResultEx As Exception

  Public ReadOnly Property Result() As String
    Get
      ' Reading Result after a failed Execute rethrows that exception, so callers should read it
      ' once ExecutionFinished has been raised.
      If moResultEx Is Nothing Then Return msResult
      Throw moResultEx
    End Get
  End Property

  Public Sub Execute()
    If mnState = OperationState.Executing Then Throw New ApplicationException("Component is already executing")
    Try
      mnState = OperationState.Executing
      moResultEx = Nothing

      Dim loQueryListProperty As Node = moElement.PropertyNode(moVarDef.Name)
      ' A missing property gives an empty result. Exit Try still runs the Finally block, so the
      ' event is raised.
      If loQueryListProperty Is Nothing Then
        msResult = ""
        Exit Try
      End If

      Dim loQueryBuilderInfo As QueryBuilderInfo = DirectCast(loQueryListProperty.ValueObject(), QueryBuilderInfo)

      Dim loTextNodeRef As NodeReference = loQueryBuilderInfo.QueryTextNodeRef
      Dim loTextNode As Node = loTextNodeRef.FindNodeRef
      Call loTextNode.ValueObject.Restore()

      Dim loQueryTextInfo As ElmeLia.SimpleTextInfo = loQueryBuilderInfo.QueryText
      If Not loQueryTextInfo Is Nothing Then
        msResult = loQueryTextInfo.TextValue
      Else
        msResult = ""
      End If
    Catch ex As Exception
      moResultEx = ex
    Finally
      ' Runs on success, early exit and failure alike, so the state goes back to Inactive and
      ' listeners are always told the run ended.
      mnState = OperationState.Inactive
      RaiseEvent ExecutionFinished(Me, EventArgs.Empty)
    End Try
  End Sub
End Class
#End If
