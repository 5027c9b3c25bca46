'   Class: ProcessStatusArgs
'---------------------------------------------------------------------------

Class ProcessStatusArgs
    Inherits System.EventArgs
#Region "Class variables"


    ''' <summary>
    ''' Set only in the constructor; handlers can read the message but not change it.
    ''' </summary>
    Private msStatus As String

#End Region

#Region "Construction/Destruction"


    '   Input : vsMessage - the status message
    '   Effect : create a new ProcessStatusArgs class
    Public Sub New(ByVal vsMessage As String)

        ' Call the base constructor
        MyBase.New()

        ' Save the message
        msStatus = vsMessage

    End Sub
#End Region

#Region "Public interfaces"

    '   Output : The status message
    Public ReadOnly Property StatusMessage() As String
        Get
            Return msStatus
        End Get
    End Property
#End Region

End Class
