Partial Class ucTablesLayout
    Partial Private Class FKDraw
        Partial Private Class FKDrawPoints

            ''' <summary>
            ''' Works the four points out once. Each end starts on the side of its table box given
            ''' by its Left flag, at the height of its column's row, and is extruded BAR_WIDTH
            ''' outwards from that side. The child end lies on mucChild at moRelCol, the parent end
            ''' on mucParent at moCol.
            ''' </summary>
            Private Sub pGetPoints()
                If Not mbCalced Then
                    moP1 = pEdgePoint(mucChild, moRelCol, mbChildLeft)
                    moP2 = New Point(moP1.X + CInt(IIf(mbChildLeft, -BAR_WIDTH, BAR_WIDTH)), moP1.Y)
                    moP4 = pEdgePoint(mucParent, moCol, mbParentLeft)
                    moP3 = New Point(moP4.X + CInt(IIf(mbParentLeft, -BAR_WIDTH, BAR_WIDTH)), moP4.Y)
                    mbCalced = True
                End If
            End Sub

            Private Function pEdgePoint(ByVal vucTable As ucDisplayTable, ByVal voCol As DataColumn, ByVal vbLeft As Boolean) As Point
                Return New Point(vucTable.Left + CInt(IIf(vbLeft, 0, vucTable.Width)), vucTable.Top + vucTable.GetVerticalPosition(voCol))
            End Function

        End Class
    End Class
End Class
