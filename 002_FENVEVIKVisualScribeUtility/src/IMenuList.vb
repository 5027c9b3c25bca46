Public Interface IMenuList
    ''' <summary>
    ''' This is the Visual Basic Collection, whose indexes start at 1.
    ''' </summary>
    Function Items() As Collection

    Function SelectedItem() As String
    Sub SelectItem(ByVal vsItem As String)


End Interface
