Namespace EKP
    ''' <summary>
    ''' Raised when a licence record cannot be read or decrypted, or when its checksum byte does not
    ''' match.
    ''' </summary>
    Public Class BadLicenceException
        Inherits ApplicationException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
End Namespace
