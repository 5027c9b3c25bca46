''' <summary>
''' Lists only OLEDBConnection variables and stores the choice under the SELECTEDDB sub item.
''' </summary>
Class ucDBSelector

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Function SubKeyName() As String
        Return "SELECTEDDB"
    End Function

    Protected Overrides Function DataTypeToShow() As String
        Return "OLEDBConnection"
    End Function

    Protected Overrides Function DisplayCaption() As String
        Return "Please select the database containing the source table:"
    End Function

End Class
