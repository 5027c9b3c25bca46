''' <summary>
''' A ListBox subclass that adds no members of its own.
''' </summary>
Friend Class ListBoxNoFocus
    Inherits System.Windows.Forms.ListBox

End Class
