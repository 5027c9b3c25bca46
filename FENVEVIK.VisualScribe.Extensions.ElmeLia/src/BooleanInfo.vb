Option Explicit On

''' <summary>
''' Erlaubt das "Verpacken" von Boolean-
''' Variablen als Objekt
''' </summary>
Public Class BooleanInfo

    ''' <summary>
    ''' Wrapped in an object so a receiver can change the shared value.
    ''' </summary>
    Public Value As Boolean = False

End Class
