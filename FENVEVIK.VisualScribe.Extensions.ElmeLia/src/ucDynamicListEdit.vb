''' <summary>
''' Reuses the static list editor but reports a fixed preferred height of 40.
''' </summary>
Public Class ucDynamicListEdit : Inherits ucStaticList

#Region "Overrides"

    Public Overrides Function PreferredHeight() As Integer
        Return 40
    End Function

#End Region


End Class
