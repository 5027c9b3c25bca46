''' <summary>
''' Lists only DBSelection variables and stores the choice under the GENFOR sub item.
''' </summary>
Public Class ucSelectGenFor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Function SubKeyName() As String
        Return "GENFOR"
    End Function

    Protected Overrides Function DataTypeToShow() As String
        Return "DBSelection"
    End Function

    Protected Overrides Function DisplayCaption() As String
        Return "Select the Item that determines which Database to Generate for"
    End Function

End Class
