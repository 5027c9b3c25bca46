' Holds a line segment's endpoints and either draws it or tests whether a point lies on it. Draw
' and TestHit both pass the offset to pGetPoints first, so drawing and hit testing use the same
' endpoints. The bSelected field sets the pen colour, while Draw's selection argument sets its
' width.
Friend Partial Class LineCoords
    Private Const THICKNESS As Integer = 1
    Private Const SEL_THICKNESS As Integer = 2
    Public oFrom As Point
    Public oTo As Point
    Public bSelected As Boolean
    Public FeedsElement As Engine.Element
    Public FeedsInput As Boolean
    Public FeedsNode As Integer
    '______________________________________________________________________________________________________________

    Public Sub Draw(ByVal voGraphics As Graphics, ByVal voOffSet As Point, ByVal vbSelected As Boolean)
        Dim poBeginning As Point
        Dim poEnd As Point
        pGetPoints(voOffSet, poBeginning, poEnd)

        ' The colour follows the bSelected field and the width follows the vbSelected argument, so
        ' the two can differ.
        Using poPen As New Pen(CType(IIf(bSelected, Color.Blue, Color.Black), Color), CSng(IIf(vbSelected, SEL_THICKNESS, THICKNESS)))
            voGraphics.DrawLine(poPen, poBeginning.X, poBeginning.Y, poEnd.X, poEnd.Y)
        End Using
    End Sub
    '______________________________________________________________________________________________________________

    Public Function TestHit(ByVal voPoint As Point, ByVal voOffset As Point) As Boolean
        Dim bReturn As Boolean = False
        ' These locals shadow the fields, so the code below uses the offset points rather than the
        ' stored ones.
        Dim oFrom As Point
        Dim oTo As Point

        'Get the correct points
        pGetPoints(voOffset, oFrom, oTo)

        Dim iLeft As Integer = CType(IIf(oTo.X < oFrom.X, oTo.X, oFrom.X), Integer)
        Dim iRight As Integer = CType(IIf(oTo.X > oFrom.X, oTo.X, oFrom.X), Integer)
        Dim iTop As Integer = CType(IIf(oTo.Y < oFrom.Y, oTo.Y, oFrom.Y), Integer)
        Dim iBottom As Integer = CType(IIf(oTo.Y > oFrom.Y, oTo.Y, oFrom.Y), Integer)

        ' This is the segment's bounding box grown by THICKNESS on every side, which rejects far
        ' points before the exact test.
        Dim roRect As New Rectangle(iLeft - THICKNESS, iTop - THICKNESS, iRight - iLeft + 2 * THICKNESS, iBottom - iTop + 2 * THICKNESS)
        If (roRect.Contains(voPoint)) Then
            Dim liLengthHorz As Integer
            Dim liLengthVert As Integer
            Dim liCordHit As Integer
            Dim liFromCord As Integer
            Dim liToCord As Integer
            Dim liTestCord As Integer

            ' On a wider-than-tall segment, Y is interpolated at the point's X; otherwise X is
            ' interpolated at its Y.
            If (roRect.Width > roRect.Height) Then
                liLengthHorz = oFrom.X - voPoint.X
                liLengthVert = voPoint.X - oTo.X
                liFromCord = oFrom.Y
                liToCord = oTo.Y
                liCordHit = voPoint.Y
            Else
                liLengthHorz = oFrom.Y - voPoint.Y
                liLengthVert = voPoint.Y - oTo.Y
                liFromCord = oFrom.X
                liToCord = oTo.X
                liCordHit = voPoint.X
            End If

            Try
                Dim liTotalLength As Integer = liLengthHorz + liLengthVert
                ' For from (10,0), to (0,10) and point (5,5), the result is 0.5*10+0.5*0 = 5,
                ' which is a hit. On a zero-length segment the result is NaN, CInt throws, and
                ' liTestCord stays 0.
                liTestCord = CInt((liLengthHorz / liTotalLength) * liToCord + (liLengthVert / liTotalLength) * liFromCord)
            Catch
            End Try

            If (Math.Abs(liCordHit - liTestCord) < SEL_THICKNESS) Then
                bReturn = True
            End If
        End If

        Return bReturn
    End Function 'TestHit
End Class 'LineCoords
