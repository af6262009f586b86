''' <summary>
''' Checks the intersection helpers of Calculation2D: quadratic roots, the segment-crossing variants
''' that differ on shared ends, touching, collinear overlap and tolerance, point-on-segment and
''' parallel tests, and line-line, circle-circle and line-circle points. Coordinate results are x, y
''' pairs compared to three decimals through AssertNear. With no meeting, the expected result is
''' zeros, or for LineIntSec the inputs handed back.
''' </summary>
Public Class IntersectionTests
    Private ReadOnly c As New Calculation2D

    <Fact>
    Public Sub QuadraticRoots_AndNoRealRootGivesZero()
        ' x² - 3x + 2 = (x - 2)(x - 1) gives 2 and 1; x² + 1 has discriminant -4, so both return
        ' 0.
        Assert.Equal(2, c.PlsSolution(1, -3, 2), 10)
        Assert.Equal(1, c.MnsSolution(1, -3, 2), 10)
        Assert.Equal(0, c.PlsSolution(1, 0, 1))
        Assert.Equal(0, c.MnsSolution(1, 0, 1))
    End Sub

    <Fact>
    Public Sub CrossingSegments_AreFoundByEveryTest()
        ' (0,0)-(2,0) and (1,-1)-(1,1) cross at (1,0), inside both, so every variant agrees.
        Assert.True(c.JdgLineIntSec(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSecS(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSec2(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSec2S(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSec2L(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSec3(0, 0, 2, 0, 1, -1, 1, 1))
        Assert.True(c.JdgLineIntSec3L(0, 0, 2, 0, 1, -1, 1, 1))
    End Sub

    <Fact>
    Public Sub JdgLineIntSec_RejectsEndContactParallelAndZeroLength()
        Assert.False(c.JdgLineIntSec(0, 0, 2, 0, 2, 0, 3, 1))
        Assert.False(c.JdgLineIntSecS(0, 0, 2, 0, 2, 0, 3, 1))
        Assert.False(c.JdgLineIntSec(0, 0, 2, 0, 0, 1, 2, 1))
        Assert.False(c.JdgLineIntSecS(0, 0, 2, 0, 0, 1, 2, 1))
        Assert.False(c.JdgLineIntSec(1, 0, 1, 0, 0, -1, 2, 1))
    End Sub

    <Fact>
    Public Sub JdgLineIntSec2_CountsSharedEndsAndTouching_NotParallelOrZeroLength()
        ' Unlike JdgLineIntSec, this form accepts the shared end (2,0) and the T contact at (1,0).
        Assert.True(c.JdgLineIntSec2(0, 0, 2, 0, 2, 0, 3, 1))
        Assert.True(c.JdgLineIntSec2(0, 0, 2, 0, 1, 0, 1, 1))
        Assert.False(c.JdgLineIntSec2(0, 0, 2, 0, 0, 1, 2, 1))
        Assert.False(c.JdgLineIntSec2(1, 0, 1, 0, 5, -1, 5, 1))
        ' The L form takes ends 0.05 apart as shared; the plain form does not.
        Assert.True(c.JdgLineIntSec2L(0, 0, 2, 0, 2.05, 0, 3, 1))
        Assert.False(c.JdgLineIntSec2(0, 0, 2, 0, 2.05, 0, 3, 1))
    End Sub

    <Fact>
    Public Sub JdgLineIntSec2S_CountsSharedEnds_NotParallelOrDistantSegments()
        Assert.True(c.JdgLineIntSec2S(0, 0, 2, 0, 2, 0, 3, 1))
        ' The last pair's lines meet at (2.5, 0), outside both segments.
        Assert.False(c.JdgLineIntSec2S(0, 0, 1, 0, 0, 5, 1, 5))
        Assert.False(c.JdgLineIntSec2S(0, 0, 1, 0, 5, 5, 6, 7))
    End Sub

    <Fact>
    Public Sub JdgLineIntSec3_CollinearOverlapGapAndParallelLines()
        ' Collinear overlaps from 5 to 10 and from (2,2) to (4,4) count; the collinear gap from 1
        ' to 2 and the parallel diagonals do not.
        Assert.True(c.JdgLineIntSec3(0, 0, 10, 0, 5, 0, 15, 0))
        Assert.True(c.JdgLineIntSec3(0, 0, 4, 4, 2, 2, 6, 6))
        Assert.False(c.JdgLineIntSec3(0, 0, 1, 0, 2, 0, 3, 0))
        Assert.False(c.JdgLineIntSec3(0, 0, 1, 1, 0, 1, 1, 2))
        Assert.True(c.JdgLineIntSec3L(0, 0, 2, 0, 2.005, 0, 3, 1))
        Assert.False(c.JdgLineIntSec3(0, 0, 2, 0, 2.005, 0, 3, 1))
    End Sub

    <Fact>
    Public Sub CollinearOverlappingSegments()
        Assert.True(c.JdgLineHolizon(0, 0, 10, 0, 5, 0, 15, 0))
        Assert.True(c.JdgLineIncruding(0, 0, 10, 0, 5, 0, 15, 0))
        Assert.True(c.JdgLineIncrudingN(0, 0, 10, 0, 5, 0, 15, 0))
    End Sub

    <Fact>
    Public Sub Collinear_VerticalOffsetTouchingAndIdentical()
        ' Collinear vertical segments with a gap still pass; parallel horizontals one unit apart
        ' fail.
        Assert.True(c.JdgLineHolizon(0, 0, 0, 10, 0, 20, 0, 30))
        Assert.False(c.JdgLineHolizon(0, 0, 10, 0, 0, 1, 10, 1))
        ' End to end: the plain test counts it, the N test does not.
        Assert.True(c.JdgLineIncruding(0, 0, 10, 0, 10, 0, 20, 0))
        Assert.False(c.JdgLineIncrudingN(0, 0, 10, 0, 10, 0, 20, 0))
        ' The reversed segment (10,0)-(0,0) lies along the first, so the N test accepts it.
        Assert.True(c.JdgLineIncrudingN(0, 0, 10, 0, 10, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub PointOnSegment()
        ' (10.5, 0.5) lies half a unit past the end and off the line; the N test needs a point
        ' beside the middle.
        Assert.True(c.JdgLineSegPoint(10.5, 0.5, 0, 0, 10, 0))
        Assert.True(c.JdgLineSegPointL(10.5, 0.5, 0, 0, 10, 0))
        Assert.True(c.JdgLineSegPointN(5, 0.5, 0, 0, 10, 0))
    End Sub

    <Fact>
    Public Sub PointOnSegment_TolerancesEndsAndZeroLength()
        Assert.False(c.JdgLineSegPointN(10.5, 0.5, 0, 0, 10, 0))
        Assert.False(c.JdgLineSegPoint(5, 2, 0, 0, 10, 0))
        ' At 2 off the line only the L test still accepts.
        Assert.True(c.JdgLineSegPointL(5, 2, 0, 0, 10, 0))
        Assert.False(c.JdgLineSegPoint(1, 1, 1, 1, 1, 1))
        Assert.False(c.JdgLineSegPointN(1, 1, 1, 1, 1, 1))
        Assert.False(c.JdgLineSegPointL(1, 1, 1, 1, 1, 1))
    End Sub

    <Fact>
    Public Sub RayHitsSegment_OnlyAhead()
        ' The ray from (0,0) toward (1,0) meets x = 5; toward (-1,0) or (0,1) it does not.
        Assert.True(c.JdgLineExtendEnd(5, -5, 5, 5, 0, 0, 1, 0))
        Assert.False(c.JdgLineExtendEnd(5, -5, 5, 5, 0, 0, -1, 0))
        Assert.False(c.JdgLineExtendEnd(5, -5, 5, 5, 0, 0, 0, 1))
    End Sub

    <Fact>
    Public Sub IntersectionOfTwoLines()
        ' The diagonals of the 2 × 2 square meet at (1,1); LineIntSec repeats it twice in four
        ' values, while the C forms return a PointType.
        AssertNear({1, 1, 1, 1}, c.LineIntSec(0, 0, 2, 2, 0, 2, 2, 0))
        AssertNear(1, 1, c.LineIntSecC(0, 0, 2, 2, 0, 2, 2, 0))
        AssertNear(1, 1, c.LineIntSecCC(c.MakeLine(0, 0, 2, 2), c.MakeLine(0, 2, 2, 0)))
    End Sub

    <Fact>
    Public Sub LineIntSec_ChainedVerticalAndParallelLines()
        AssertNear({2, 2, 2, 2}, c.LineIntSec(0, 0, 2, 2, 2, 2, 5, 0))
        AssertNear({1, 1, 1, 1}, c.LineIntSec(1, 0, 1, 5, 0, 0, 2, 2))
        AssertNear({1, 1, 1, 1}, c.LineIntSec(0, 0, 2, 2, 1, 0, 1, 5))
        ' No intersection: P2 and P3 come back as given.
        AssertNear({0, 5, 1, 0}, c.LineIntSec(0, 0, 0, 5, 1, 0, 1, 5))
        AssertNear({1, 1, 0, 1}, c.LineIntSec(0, 0, 1, 1, 0, 1, 1, 2))
        AssertNear(1, 1, c.LineIntSecC(1, 0, 1, 5, 0, 0, 2, 2))
    End Sub

    <Fact>
    Public Sub ParallelSegments()
        Assert.True(c.JdgParallel(0, 0, 1, 1, 5, 0, 6, 1))
        Assert.True(c.JdgParallelL(0, 0, 1, 1, 5, 0, 6, 1))
    End Sub

    <Fact>
    Public Sub Parallel_VerticalLinesAndSlopeTolerance()
        ' Vertical lines compare as parallel; slopes 1 and 1.01 pass only the L tolerance.
        Assert.True(c.JdgParallel(0, 0, 0, 1, 5, 0, 5, 3))
        Assert.False(c.JdgParallel(0, 0, 0, 1, 5, 0, 6, 3))
        Assert.False(c.JdgParallelL(5, 0, 6, 3, 0, 0, 0, 1))
        Assert.False(c.JdgParallel(0, 0, 1, 1, 0, 0, 1, 1.01))
        Assert.True(c.JdgParallelL(0, 0, 1, 1, 0, 0, 1, 1.01))
    End Sub

    <Fact>
    Public Sub CircleCircleIntersection()
        ' x² + y² = 25 and x² + (y - 8)² = 25 give y = 4, x = ±3; ArcIntSec keeps the one nearer
        ' (3,4), and ArcIntSec2 returns both.
        AssertNear({3, 4, 3, 4}, c.ArcIntSec(3, 4, 0, 0, 0, 0, 0, 0, 5, 5, 0, 8))
        AssertNear({3, 4, -3, 4}, c.ArcIntSec2(3, 4, 0, 0, 0, 0, 0, 0, 5, 5, 0, 8))
        ' Second centre on the x axis, with unequal and with equal radii.
        AssertNear({3, 4, 3, -4}, c.ArcIntSec2(3, 4, 0, 0, 0, 0, 0, 0, 5, Math.Sqrt(32), 7, 0))
        ' With (x - 7)² - x² = 7, x = 3 and y = ±4; the given point (3,-4) selects the lower one.
        AssertNear({3, -4, 3, -4}, c.ArcIntSec(3, -4, 0, 0, 0, 0, 0, 0, 5, Math.Sqrt(32), 7, 0))
        AssertNear({4, 3, 4, -3}, c.ArcIntSec2(4, 3, 0, 0, 0, 0, 0, 0, 5, 5, 8, 0))
    End Sub

    <Fact>
    Public Sub ArcIntSec_NoMeetingGivesZeros_AndTieFollowsDirection()
        ' Radius-1 circles 8 apart cannot meet.
        AssertNear({0, 0, 0, 0}, c.ArcIntSec(3, 4, 0, 0, 0, 0, 0, 0, 1, 1, 0, 8))
        AssertNear({0, 0, 0, 0}, c.ArcIntSec2(3, 4, 0, 0, 0, 0, 0, 0, 1, 1, 0, 8))
        ' (0, 4) is as near to both points; P1 = P4 in x with P2 below picks the smaller x.
        AssertNear({-3, 4, -3, 4}, c.ArcIntSec(0, 4, 0, 0, 0, 0, 0, 0, 5, 5, 0, 8))
        AssertNear({3, 4, 3, 4}, c.ArcIntSec(0, 4, 0, 8, 0, 0, 0, 0, 5, 5, 0, 8))
    End Sub

    <Fact>
    Public Sub LineCircleIntersection_AndMissGivesZeros()
        ' The line x - y = 5 meets the radius-5 circle about the origin at (0,-5) and (5,0); the
        ' expected pick is (0,-5).
        AssertNear({0, -5, 0, -5}, c.ArcSegIntSec(0, 0, 10, -10, 0, -5, 5, 0, 5))
        AssertNear({0, -5, 0, -5}, c.ArcSegIntSec2(0, 0, 10, -10, 0, -5, 5, 0, 5))
        ' y = x + 10 lies 10/√2 ≈ 7.07 from the origin, beyond radius 5.
        AssertNear({0, 0, 0, 0}, c.ArcSegIntSec(0, 0, 10, -10, 0, 10, 10, 20, 5))
        AssertNear({0, 0, 0, 0}, c.ArcSegIntSec2(0, 0, 10, -10, 0, 10, 10, 20, 5))
        ' A line that misses the circle by less than the tolerance takes the touching point.
        AssertNear({5, 5, 5, 5}, c.ArcSegIntSec(4, 0, 0, 4, 0, 10, 10, 0, Math.Sqrt(49.99995)))
        ' x + y = 10 lies √50 from the origin, just outside √49.99995, and its nearest point is
        ' (5,5).
        AssertNear({5, 5, 5, 5}, c.ArcSegIntSec2(4, 0, 0, 4, 0, 10, 10, 0, Math.Sqrt(49.99995)))
    End Sub

    <Fact>
    Public Sub ArcSegIntSec_AxisParallelLinesAndSharedEnds()
        ' Vertical and horizontal lines take the hit whose ray from the origin crosses P1-P2.
        AssertNear({3, 4, 3, 4}, c.ArcSegIntSec(2, 0, 2, 10, 3, -10, 3, 10, 5))
        ' A downward P1-P2 selects (3,-4); for y = 3 the leftward P1-P2 selects (-4,3).
        AssertNear({3, -4, 3, -4}, c.ArcSegIntSec(2, 0, 2, -10, 3, -10, 3, 10, 5))
        AssertNear({-4, 3, -4, 3}, c.ArcSegIntSec(0, 2, -10, 2, -10, 3, 10, 3, 5))
        ' x = 6 lies beyond radius 5, and (1,-1)-(1,1) is wholly inside, so both give zeros.
        AssertNear({0, 0, 0, 0}, c.ArcSegIntSec(2, 0, 2, 10, 6, -10, 6, 10, 5))
        AssertNear({0, 0, 0, 0}, c.ArcSegIntSec(2, 0, 2, 10, 1, -1, 1, 1, 5))
        ' One end inside: the half comes from the end outside.
        AssertNear({3, -4, 3, -4}, c.ArcSegIntSec(2, 0, 2, 10, 3, -10, 3, 0, 5))
        ' An end shared with P1-P2 is returned without solving.
        AssertNear({7, 7, 7, 7}, c.ArcSegIntSec(7, 7, 9, 9, 7, 7, 20, 0, 5))
        ' The 2 form still treats P1 = (7.05, 7), 0.05 from (7,7), as shared and returns P1.
        AssertNear({7.05, 7, 7.05, 7}, c.ArcSegIntSec2(7.05, 7, 9, 9, 7, 7, 20, 0, 5))
    End Sub
End Class
