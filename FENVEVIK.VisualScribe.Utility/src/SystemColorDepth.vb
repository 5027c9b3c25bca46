''' <summary>
''' Three display color depths: true color, high color and 256 colors.
''' </summary>
Public Enum SystemColorDepth
    TrueColor
    HiColor
    Color256
End Enum
