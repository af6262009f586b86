''' <summary>
''' Checks the segment helpers of Calculation2D: points along a segment, centred sub-segments,
''' perpendicular feet and distances, sorting, arrowheads, the zigzag mark, parallel offsets, corner
''' rounding and mid lines. VecParaMoveRightC and VecParaMoveLeftC take only a length and work on
''' the line last made by MakeLine on the same instance, so MakeLine must come first.
''' </summary>
Public Class SegmentTests
    Private ReadOnly c As New Calculation2D

    <Fact>
    Public Sub PointAlongSegment_FromStartAndPastEnd()
        ' (3,4) has length 5: 10 along it from the start is (6,8), the 2 forms step from the end
        ' to (9,12), and LineSegExtend adds 5 past the end.
        AssertNear({6, 8}, c.AdjustLineSegEdg(0, 0, 3, 4, 10))
        AssertNear(6, 8, c.AdjustLineSegEdgC(0, 0, 3, 4, 10))
        AssertNear({9, 12}, c.AdjustLineSegEdg2(0, 0, 3, 4, 10))
        AssertNear(9, 12, c.AdjustLineSegEdg2C(0, 0, 3, 4, 10))
        AssertNear({6, 8}, c.LineSegExtend(0, 0, 3, 4, 5))
    End Sub

    <Fact>
    Public Sub PointAlongSegment_CoincidentEndsAndNegativeLength()
        ' A negative length steps backwards from the start.
        AssertNear({2, 2}, c.AdjustLineSegEdg(2, 2, 2, 2, 10))
        AssertNear({-3, -4}, c.AdjustLineSegEdg(0, 0, 3, 4, -5))
    End Sub

    <Fact>
    Public Sub CentredSubSegment()
        ' Length 4 about the midpoint (5,0) spans x = 3 to 7, returned as (7,0) then (3,0).
        AssertNear({7, 0, 3, 0}, c.AdjustLineSegCnt(0, 0, 10, 0, 4))
    End Sub

    <Fact>
    Public Sub FootOfPerpendicular()
        AssertNear({3, 0}, c.NormalPntToSegLine(3, 5, 0, 0, 10, 0))
        AssertNear(3, 0, c.NormalPntToSegLineC(3, 5, 0, 0, 10, 0))
    End Sub

    <Fact>
    Public Sub FootOfPerpendicular_OnSlantedLineAndPastTheEnd()
        ' Feet use the whole line: (20,5) lands at (20,0), past the segment's end.
        AssertNear({1, 1}, c.NormalPntToSegLine(0, 2, 0, 0, 2, 2))
        AssertNear(20, 0, c.NormalPntToSegLineC(20, 5, 0, 0, 10, 0))
    End Sub

    <Fact>
    Public Sub DistanceFromPointToLine()
        Assert.Equal(5, c.LineSegDst(3, 5, 0, 0, 10, 0), 10)
    End Sub

    <Fact>
    Public Sub LineSegDst_MeasuresToInfiniteLine_OrToCoincidentEnds()
        ' (20,5) is 5 from the infinite line; with coincident ends the distance is to that point,
        ' √(9 + 16) = 5.
        Assert.Equal(5, c.LineSegDst(20, 5, 0, 0, 10, 0), 10)
        Assert.Equal(5, c.LineSegDst(3, 4, 0, 0, 0, 0), 10)
    End Sub

    <Fact>
    Public Sub RowChngLine_SortsCopyAscending()
        Dim input As Double() = {3, 1, 2, 1}
        Assert.Equal(New Double() {1, 1, 2, 3}, c.RowChngLine(input))
        Assert.Equal(New Double() {3, 1, 2, 1}, input)
        Assert.Empty(c.RowChngLine(New Double() {}))
    End Sub

    <Fact>
    Public Sub Arrowheads_BarbsAtTheirAngles()
        ' A barb of 2 at 30° ends at 10 - 2cos30° ≈ 8.268, y = ±1; B gives both barbs, PA the
        ' lower, PW the upper.
        AssertNear({10, 0, 8.268, -1, 8.268, 1}, c.MakeArrow30B(0, 0, 10, 0, 2))
        AssertNear({10, 0, 8.268, -1}, c.MakeArrow30PA(0, 0, 10, 0, 2))
        AssertNear({10, 0, 8.268, 1}, c.MakeArrow30PW(0, 0, 10, 0, 2))
        Dim s23 = 2 * Math.Sin(23 * Math.PI / 180), c23 = 10 - 2 * Math.Cos(23 * Math.PI / 180)
        AssertNear({10, 0, c23, -s23, c23, s23}, c.MakeArrow23B(0, 0, 10, 0, 2))
        Dim s15 = 2 * Math.Sin(Math.PI / 12), c15 = 10 - 2 * Math.Cos(Math.PI / 12)
        AssertNear({10, 0, c15, -s15, c15, s15}, c.MakeArrow15B(0, 0, 10, 0, 2))
        AssertNear({10, 0, c15, -s15}, c.MakeArrow15PA(0, 0, 10, 0, 2))
        AssertNear({10, 0, c15, s15}, c.MakeArrow15PW(0, 0, 10, 0, 2))
        AssertNear({10, 0, c15, s15}, c.MakeArrow15P(0, 0, 10, 0, 2))
    End Sub

    <Fact>
    Public Sub MakeArrow15P_TurnsTheOtherWayWhenStartIsRightOfTip()
        ' Turned counterclockwise now, so the barb stays on the upper side of a horizontal shaft.
        Dim s15 = 2 * Math.Sin(Math.PI / 12), c15 = 2 * Math.Cos(Math.PI / 12)
        AssertNear({0, 0, c15, s15}, c.MakeArrow15P(10, 0, 0, 0, 2))
    End Sub

    <Fact>
    Public Sub ZigzagMark()
        ' The width 6.732 - 3.268 = 3.464 equals 4·cos30°, with peaks ±2 between.
        AssertNear({3.268, 0, 4.134, 2, 5.866, -2, 6.732, 0}, c.MakeInazuma(0, 0, 10, 0, 4))
    End Sub

    <Fact>
    Public Sub ParallelOffset_RightAndLeft()
        ' Unit right normal of (3,4) is (0.8,-0.6); times 5 moves both ends by (4,-3).
        AssertNear({4, -3, 7, 1}, c.VecParaMoveRight(0, 0, 3, 4, 5))
        AssertNear({-4, 3, -1, 7}, c.VecParaMoveLeft(0, 0, 3, 4, 5))
        Dim made = c.MakeLine(0, 0, 3, 4)
        Dim r = c.VecParaMoveRightC(5)
        AssertNear({4, -3, 7, 1}, {r.StPoint.ptX, r.StPoint.ptY, r.EnPoint.ptX, r.EnPoint.ptY})
        Dim l = c.VecParaMoveLeftC(5)
        AssertNear({-4, 3, -1, 7}, {l.StPoint.ptX, l.StPoint.ptY, l.EnPoint.ptX, l.EnPoint.ptY})
        ' The returned line is its own object: a later MakeLine does not move it.
        c.MakeLine(1, 1, 2, 2)
        AssertNear({0, 0, 3, 4}, {made.StPoint.ptX, made.StPoint.ptY, made.EnPoint.ptX, made.EnPoint.ptY})
    End Sub

    <Fact>
    Public Sub ParallelOffset_MovesAlongTheNormalInEveryDirection()
        ' One segment for each direction code; the shift is L along the right or left normal.
        For Each d In {(1, 0), (1, 1), (0, 1), (-1, 1), (-1, 0), (-1, -1), (0, -1), (1, -1)}
            Dim len = Math.Sqrt(d.Item1 ^ 2 + d.Item2 ^ 2)
            ' The right normal (dy, -dx) scaled to length 2; the left offset is its negative.
            Dim nx = d.Item2 / len * 2, ny = -d.Item1 / len * 2
            AssertNear({nx, ny, d.Item1 + nx, d.Item2 + ny}, c.VecParaMoveRight(0, 0, d.Item1, d.Item2, 2))
            AssertNear({-nx, -ny, d.Item1 - nx, d.Item2 - ny}, c.VecParaMoveLeft(0, 0, d.Item1, d.Item2, 2))
            c.MakeLine(0, 0, d.Item1, d.Item2)
            Dim r = c.VecParaMoveRightC(2)
            AssertNear({nx, ny, d.Item1 + nx, d.Item2 + ny}, {r.StPoint.ptX, r.StPoint.ptY, r.EnPoint.ptX, r.EnPoint.ptY})
            Dim l = c.VecParaMoveLeftC(2)
            AssertNear({-nx, -ny, d.Item1 - nx, d.Item2 - ny}, {l.StPoint.ptX, l.StPoint.ptY, l.EnPoint.ptX, l.EnPoint.ptY})
        Next
        ' Coincident ends match no direction and come back unchanged.
        AssertNear({1, 1, 1, 1}, c.VecParaMoveRight(1, 1, 1, 1, 2))
    End Sub

    <Fact>
    Public Sub CornerRounding_CentreAndFeet()
        ' Radius 2 at corner (10,0): right centres at (12,-2), feet on the extended lines; left
        ' centres at (8,2), feet on the segments.
        AssertNear({12, -2, 12, 0, 10, -2}, c.LineIntRoundR(0, 0, 10, 0, 10, 0, 10, 10, 2))
        AssertNear({8, 2, 8, 0, 10, 2}, c.LineIntRoundL(0, 0, 10, 0, 10, 0, 10, 10, 2))
    End Sub

    <Fact>
    Public Sub MidLine_OfTwoLines()
        ' The axes bisect along π/4; length 5 ends at ≈ (3.536, 3.536), and the fifth value is
        ' that angle.
        AssertNear({0, 0, 3.536, 3.536, Math.PI / 4}, c.MidLineMake(0, 0, 10, 0, 0, 0, 0, 10, 5))
    End Sub

    <Fact>
    Public Sub MidLineMake_SwappedOrderAndParallelLines()
        ' The narrower turn the other way round rotates clockwise to the same mid line.
        AssertNear({0, 0, 3.536, 3.536, Math.PI / 4}, c.MidLineMake(0, 0, 0, 10, 0, 0, 10, 0, 5))
        ' Parallel and same direction: halfway between the starts, along the lines.
        AssertNear({0, 1, 5, 1, Math.PI}, c.MidLineMake(0, 0, 10, 0, 0, 2, 10, 2, 5))
        ' Opposite directions from one start: a cross line of length Lng through it.
        AssertNear({0, 2.5, 0, -2.5, 2 * Math.PI}, c.MidLineMake(0, 0, 10, 0, 0, 0, -10, 0, 5))
    End Sub
End Class
