''' <summary>
''' Two ways of matching types: by casting, or by calculating from another.
''' </summary>
Public Enum MatchTypeMethod
    AbleToCast
    AbleToCalculateFrom
End Enum
