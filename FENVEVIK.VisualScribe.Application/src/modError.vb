' Shows exception messages in warning message boxes under a title kept in module state and
' changeable through SetMessageBoxTitle. LogAndThrow passes the exception to LogError and then
' throws it again, but LogError records nothing.
Imports System.Windows.Forms
Imports System.Reflection

Friend Module modError

    Private msMsgBoxTitle As String = "Visual Scribe"

    Private mcolStack As Collection

    Friend Sub SetMessageBoxTitle(ByVal vsTitle As String)
        msMsgBoxTitle = vsTitle
    End Sub

    Friend Function MessageBoxTitle() As String
        Return msMsgBoxTitle
    End Function

    Friend Sub ShowError(ByVal vex As Exception, Optional ByVal vsTitle As String = "")

        ' With no title given, the assembly's product name is used when the attribute exists.
        ' Otherwise the stored module title is kept, because indexing an empty attribute array
        ' throws and lands in the Catch.
        If vsTitle = "" Then
            vsTitle = msMsgBoxTitle

            Dim vAttr As AssemblyProductAttribute

            Try
                vAttr = DirectCast(GetType(modError).Assembly.GetCustomAttributes(GetType(AssemblyProductAttribute), _
                        False)(0), AssemblyProductAttribute)

            Catch ex As Exception
                vAttr = Nothing
            End Try

            If Not vAttr Is Nothing Then
                vsTitle = vAttr.Product
            End If
        End If

        MessageBox.Show(vex.Message, vsTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    Friend Sub LogAndThrow(ByVal vex As Exception)

        LogError(vex)

        Throw vex

    End Sub

    Friend Sub LogError(ByVal vex As Exception)

        ' No Logging

    End Sub

End Module
