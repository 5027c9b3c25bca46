Imports System.Windows.Forms

Partial Friend Class ComboSelect
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private mbInComboTextChange As Boolean = False 'flag to indicate that the text change is from the closeup functionality, not user entry
    Private msLastKeyPress As Char

    ''' <summary>
    ''' The base OnKeyPress is not called, so KeyPress handlers never run. TextChanged is raised
    ''' on each key press instead.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        msLastKeyPress = e.KeyChar
        MyBase.OnTextChanged(e)
        mbInComboTextChange = True
        Try
            ' Control keys such as Backspace skip completion so text can be deleted.
            If Not Char.IsControl(msLastKeyPress) Then
                Dim iIndex As Integer 'Index in the combo dropdown.
                Dim sFind As String 'String to find.
                'Automatically select the matching item.
                sFind = Me.Text.Substring(0, Me.SelectionStart)
                ' An empty prefix never selects an item.
                If sFind <> "" Then
                    iIndex = MyBase.FindString(sFind)
                    If iIndex > -1 Then
                        MyBase.SelectedIndex = iIndex
                        MyBase.SelectionStart = sFind.Length
                        ' Example: typing "ab" that matches "abcd" selects from 2 with length
                        ' 3. The next key then replaces the completed tail.
                        MyBase.SelectionLength = Me.Text.Length - Me.SelectionStart + 1
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user, not thrown. The Finally block always clears the
            ' flag.
            MsgBox(ex.Message)
        Finally
            mbInComboTextChange = False
        End Try
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub
End Class
