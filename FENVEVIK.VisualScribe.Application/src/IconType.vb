''' <summary>
''' Indexes into the library tree's image list of the icons the forms show.
''' </summary>
Friend Enum IconType
    Program_Large = 0
End Enum
