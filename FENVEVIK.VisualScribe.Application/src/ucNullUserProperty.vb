' A user property control that only shows text. Both Init overloads ignore their input, and the
' preferred size comes from how wide the text is.
Imports FENVEVIK.VisualScribe.Utility

Friend Class ucNullUserProperty
    Inherits UserControl
    Implements IUserProperty

    Public Overrides Property Text() As String

        Get
            Return lblText.Text
        End Get
        Set(ByVal Value As String)
            lblText.Text = Value
            ' lblWidth gets the same text so that its width can stand in for the unwrapped text
            ' width in PreferredWidth and PreferredHeight.
            lblWidth.Text = Value
        End Set
    End Property

    Public Event DataChanged As IUserProperty.DataChangedEventHandler Implements IUserProperty.DataChanged

    Public Sub Init(ByVal voVar As Engine.VarDefinition) Implements IUserProperty.Init
    End Sub

    
    Public Sub Init(ByVal voElement As Engine.Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
    End Sub

    Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
        ' Ceiling division gives the number of wrapped lines. For example, 250-pixel text in a
        ' 100-pixel control gives (249 \ 100) + 1 = 3 lines, times the font height.
        Return (((Me.lblWidth.Width - 1) \ Me.Width) + 1) * Me.lblText.Font.Height
    End Function

    Public Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
        Return Me.lblWidth.Width
    End Function


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
