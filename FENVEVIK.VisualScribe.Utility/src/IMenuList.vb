''' <summary>
''' A list menu entry is a property editor too: callers Init it (IUserProperty) before SelectItem.
''' </summary>
Public Interface IMenuList
    Inherits IUserProperty
    ''' <summary>
    ''' This is the Visual Basic Collection, whose indexes start at 1.
    ''' </summary>
    Function Items() As Collection

    Function SelectedItem() As String
    Sub SelectItem(ByVal vsItem As String)


End Interface
