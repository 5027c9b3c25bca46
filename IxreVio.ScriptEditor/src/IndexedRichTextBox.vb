' Declares a RichTextBox subclass and a friend class built from one; both constructors have empty
' bodies.
Imports System.Windows.Forms.RichTextBox
Imports System.ComponentModel.Design
Imports System.Windows.Forms

Public Class IndexedRichTextBox
    Inherits System.Windows.Forms.RichTextBox

    Public Sub New()
    End Sub

End Class
Friend Class RTFIndexer
    Public Sub New(ByVal voRTF As IndexedRichTextBox)

    End Sub
End Class
