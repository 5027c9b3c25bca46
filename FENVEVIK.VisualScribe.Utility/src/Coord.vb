Option Explicit On

<ComClass(Coord.ClassId, Coord.InterfaceId, Coord.EventsId)> _
<System.Runtime.InteropServices.ProgIdAttribute("FENVEVIK.VisualScribe.Utility.Coord")> _
Public Class Coord
    ''' <summary>
    ''' These GUIDs identify the class, its interface and its events to COM; changing any of them
    ''' breaks clients built against the registered ones.
    ''' </summary>
    Public Const ClassId As String = "E9767ADE-E496-4fa8-9D17-55EFB378EEE3"
    Public Const InterfaceId As String = "D35A93CE-F8CB-43bc-A0A7-7A68F81BD31B"
    Public Const EventsId As String = "9A02010F-F8CC-4e9f-A702-15F4C3CB2FA0"

    ' A creatable COM class must have a Public Sub New()
    ' with no parameters, otherwise, the class will not be
    ' registered in the COM registry and cannot be created
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Both coordinates start at zero until set.
    ''' </summary>
    Private sngX As Single
    Private sngY As Single
    Public Property X() As Single
        Get
            Return sngX
        End Get
        Set(ByVal Value As Single)
            sngX = Value
        End Set
    End Property
    Public Property Y() As Single
        Get
            Return sngY
        End Get
        Set(ByVal Value As Single)
            sngY = Value
        End Set
    End Property
End Class
