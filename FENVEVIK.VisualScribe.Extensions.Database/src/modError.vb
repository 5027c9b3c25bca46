Option Explicit On 
Option Strict On

Module modError

    Private mcolStack As Collection
    ''' <summary>
    ''' Default title, changeable through SetMessageBoxTitle.
    ''' </summary>
    Private msMsgBoxTitle As String = "Visual Scribe"

    Public Sub SetMessageBoxTitle(ByVal vsTitle As String)
        msMsgBoxTitle = vsTitle
    End Sub
    Public Function MessageBoxTitle() As String
        Return msMsgBoxTitle
    End Function

    ''' <summary>
    ''' With no title given, the product name from the assembly's AssemblyProductAttribute is used,
    ''' falling back to the module title. When the assembly has none, indexing the empty attribute
    ''' array throws, and that exception is swallowed.
    ''' </summary>
    Public Sub ShowError(ByVal vex As System.Exception, Optional ByVal vsTitle As String = "")
        If vsTitle = "" Then
            vsTitle = msMsgBoxTitle
            Dim loAttribute As System.Reflection.AssemblyProductAttribute = Nothing
            Try
                'Try to get the attribute
                loAttribute = CType(GetType(modError).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)(0), System.Reflection.AssemblyProductAttribute)
            Catch ex As Exception
                'No attributes found
            End Try
            If Not loAttribute Is Nothing Then
                vsTitle = loAttribute.Product
            End If
        End If
        ' Only the message is shown, with an OK button and an exclamation icon.
        System.Windows.Forms.MessageBox.Show(vex.Message, vsTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Passes the exception to LogError, then rethrows the same object.
    ''' </summary>
    Public Sub LogAndThrow(ByVal vex As Exception)
        LogError(vex)
        Throw vex
    End Sub

    Sub LogError(ByVal vex As Exception)
    End Sub



End Module
