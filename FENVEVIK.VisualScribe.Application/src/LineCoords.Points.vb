Friend Partial Class LineCoords

    ''' <summary>
    ''' The ends are in canvas coordinates: the work area has already taken its display origin off
    ''' them, so pGetPoints adds the origin of the moment back.
    ''' </summary>
    Public Sub New(ByVal voFeedsElement As Engine.Element, ByVal vnFeedsNode As Integer, ByVal vbFeedsInput As Boolean, _
                   ByVal vnFromX As Integer, ByVal vnFromY As Integer, ByVal vnToX As Integer, ByVal vnToY As Integer)
        FeedsElement = voFeedsElement
        FeedsNode = vnFeedsNode
        FeedsInput = vbFeedsInput
        oFrom = New Point(vnFromX, vnFromY)
        oTo = New Point(vnToX, vnToY)
    End Sub

    Private Sub pGetPoints(ByVal voOffset As Point, ByRef roFrom As Point, ByRef roTo As Point)
        roFrom = New Point(oFrom.X + voOffset.X, oFrom.Y + voOffset.Y)
        roTo = New Point(oTo.X + voOffset.X, oTo.Y + voOffset.Y)
    End Sub

End Class
