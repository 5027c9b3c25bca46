''' <summary>
''' Maps four zoom levels to scale factors and steps between them. The enum values are codes, not in
''' size order, with 100% as zero, so the scale comes only from the Select Case in the constructor.
''' ZoomIn and ZoomOut walk the 50, 75, 100, 150 ladder and clamp at its ends. CanZoomIn and
''' CanZoomOut detect an end by checking whether a step changes the value.
''' </summary>
<System.Runtime.InteropServices.Guid("DBFD7FB7-80EA-48be-8195-F0BB476C675E")> _
Public Enum enumElementZoom
    ezZoom50 = 1
    ezZoom75 = 2
    ezZoom100 = 0
    ezZoom150 = 3
End Enum
Public Class clsZoom
    Private mnZoom As enumElementZoom
    ''' <summary>
    ''' Stays 0 when the constructor gets a value outside the four members, because no Case matches.
    ''' </summary>
    Private msngScale As Single
    Public Sub New(ByVal vnZoom As enumElementZoom)
        mnZoom = vnZoom
        Select Case mnZoom
            Case enumElementZoom.ezZoom50
                msngScale = 0.5
            Case enumElementZoom.ezZoom75
                msngScale = 0.75
            Case enumElementZoom.ezZoom100
                msngScale = 1
            Case enumElementZoom.ezZoom150
                msngScale = 1.5
        End Select
    End Sub

    Public ReadOnly Property Scale() As Single
        Get
            Scale = msngScale
        End Get
    End Property

    Public Shared Function ZoomIn(ByVal vnZoom As enumElementZoom) As enumElementZoom
        Select Case vnZoom
            Case enumElementZoom.ezZoom50
                ZoomIn = enumElementZoom.ezZoom75
            Case enumElementZoom.ezZoom75
                ZoomIn = enumElementZoom.ezZoom100
            ' Case Else covers 100 and 150, so ezZoom150 zooms in to itself and any undefined
            ' value goes to 150.
            Case Else
                ZoomIn = enumElementZoom.ezZoom150
        End Select
    End Function

    Public Shared Function ZoomOut(ByVal vnZoom As enumElementZoom) As enumElementZoom
        Select Case vnZoom
            Case enumElementZoom.ezZoom150
                ZoomOut = enumElementZoom.ezZoom100
            Case enumElementZoom.ezZoom100
                ZoomOut = enumElementZoom.ezZoom75
            ' Case Else covers 75 and 50, so ezZoom50 zooms out to itself.
            Case Else
                ZoomOut = enumElementZoom.ezZoom50
        End Select
    End Function

    Public Shared Function CanZoomIn(ByVal vnZoom As enumElementZoom) As Boolean
        ' For example, ezZoom150 returns ezZoom150, giving False, while ezZoom75 returns
        ' ezZoom100, giving True.
        CanZoomIn = ZoomIn(vnZoom) <> vnZoom
    End Function
    Public Shared Function CanZoomOut(ByVal vnZoom As enumElementZoom) As Boolean
        CanZoomOut = ZoomOut(vnZoom) <> vnZoom
    End Function
End Class
