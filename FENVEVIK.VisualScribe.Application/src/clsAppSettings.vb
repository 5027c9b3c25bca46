''' <summary>
''' Holds user preferences that are loaded and saved as XML: startup prompt flags, the default
''' project folder and a list of library names. Each field starts at a default, so a fresh instance
''' stands for the settings when no file could be read.
''' </summary>
<System.Serializable()> _
Public Class clsAppSettings

    Private mbShowGettingStarted As Boolean = True
    ''' <summary>
    ''' Defaults to the Sample Projects folder beside the running assembly, with a trailing
    ''' backslash.
    ''' </summary>
    Private msProjectPath As String = System.IO.Path.GetDirectoryName(GetType(clsAppSettings).Assembly.Location) & "\Sample Projects\"
    Private mbShowRegTrialScreen As Boolean = True
    Private mcolAutoLoad As Libraries = New Libraries
    Private mbShowVideoOnStartup As Boolean = True

    Public Property ShowRegTrialScreen() As Boolean
        Get
            Return mbShowRegTrialScreen
        End Get
        Set(ByVal Value As Boolean)
            mbShowRegTrialScreen = Value
        End Set
    End Property

    Public Property ShowGettingStarted() As Boolean
        Get
            Return mbShowGettingStarted
        End Get
        Set(ByVal Value As Boolean)
            mbShowGettingStarted = Value
        End Set
    End Property

    Public Property ProjectPath() As String
        Get
            Return msProjectPath
        End Get
        Set(ByVal Value As String)
            msProjectPath = Value
        End Set
    End Property

    Public Property ShowVideoPromptOnStartup() As Boolean
        Get
            Return mbShowVideoOnStartup
        End Get
        Set(ByVal Value As Boolean)
            mbShowVideoOnStartup = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers add names to the existing collection rather than replacing it.
    ''' </summary>
    Public ReadOnly Property AutoLoadLibsOnNew() As Libraries
        Get
            Return mcolAutoLoad
        End Get
    End Property

    ''' <summary>
    ''' String-typed collection over CollectionBase: Item casts each stored entry back to String,
    ''' and Add appends to the end.
    ''' </summary>
    <System.Serializable()> _
    Public Class Libraries
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal vnIndex As Integer) As String
            Get
                Return CType(List(vnIndex), String)
            End Get
        End Property

        Public Sub Add(ByVal vsLibName As String)
            List.Add(vsLibName)
        End Sub

    End Class

End Class
