' Exception type derived from ApplicationException whose only constructor passes the given message
' straight to the base class.
Option Compare Text

<ComponentModel.Description("Thrown if an exception occurs related to an item not being selected.")> _
 Public Class NoneSelectedException
    Inherits ApplicationException

    Public Sub New(ByVal vsMessage As String)
        MyBase.New(vsMessage)
    End Sub
End Class
