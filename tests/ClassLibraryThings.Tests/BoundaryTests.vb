''' <summary>
''' The boundary is shared by every Calculation2D in the process, so all tests that fill it stay in
''' this one class, which xunit runs one test at a time.
''' </summary>
Public Class BoundaryTests
    Private ReadOnly c As New Calculation2D

    ' Fills the shared boundary with the closed outline through the given corners.
    Private Sub Fill(xs As Double(), ys As Double())
        Dim n = xs.Length
        Calculation2D.LineBoundary(n - 1)
        For i As Integer = 0 To n - 1
            c(i) = xs(i)
            c.BoundY1(i) = ys(i)
            c.BoundX2(i) = xs((i + 1) Mod n)
            c.BoundY2(i) = ys((i + 1) Mod n)
        Next
    End Sub

    <Fact>
    Public Sub SharedBoundary_IsSeenByEveryInstance()
        Fill({0, 1, 1, 0}, {0, 0, 1, 1})
        Dim other As New Calculation2D
        Assert.Equal(3, Calculation2D.BoundNm)
        Assert.Equal({1.0, 1.0, 0.0, 1.0}, {other(2), other.BoundY1(2), other.BoundX2(2), other.BoundY2(2)})
        Assert.Equal(1, other.AreaCal(), 10)
    End Sub

    <Fact>
    Public Sub PolygonArea_SignFollowsWinding()
        Dim square As New Calculation2D.LineType2(3)
        Dim xs As Double() = {0, 1, 1, 0}, ys As Double() = {0, 0, 1, 1}
        For i As Integer = 0 To 3
            square.X1(i) = xs(i)
            square.Y1(i) = ys(i)
        Next
        Assert.Equal(1, c.AreaCalC(square, 3), 10)
        Fill({0, 0, 1, 1}, {0, 1, 1, 0})
        Assert.Equal(-1, c.AreaCal(), 10)
    End Sub

    <Fact>
    Public Sub PointInPolygon()
        Fill({0, 10000, 10000, 0}, {0, 0, 10000, 10000})
        Assert.True(c.JdgPntInPoly(5000, 5000))
        Assert.False(c.JdgPntInPoly(-5, 5000))
        Assert.True(c.JdgPntInPoly2(5000, 5000))
        Assert.False(c.JdgPntInPoly2(-5, 5000))
    End Sub

    <Fact>
    Public Sub PointInPolygon_OnEdgeAndAcrossOpenCorners()
        Fill({0, 10000, 10000, 0}, {0, 0, 10000, 10000})
        Assert.True(c.JdgPntInPoly(10000, 5000))
        Assert.False(c.JdgPntInPoly(10002, 5000))
        ' Each edge stops 100 short of the next corner: JdgPntInPoly joins the edge lines again,
        ' JdgPntInPoly2 lets the test ray slip through the gap.
        Calculation2D.LineBoundary(3)
        Dim edges = {
            {0.0, 0.0, 9900.0, 0.0}, {10000.0, 100.0, 10000.0, 10000.0},
            {9900.0, 10000.0, 0.0, 10000.0}, {0.0, 9900.0, 0.0, 0.0}}
        For i As Integer = 0 To 3
            c(i) = edges(i, 0)
            c.BoundY1(i) = edges(i, 1)
            c.BoundX2(i) = edges(i, 2)
            c.BoundY2(i) = edges(i, 3)
        Next
        Assert.True(c.JdgPntInPoly(9950, 50))
        Assert.False(c.JdgPntInPoly2(9950, 50))
    End Sub

    <Fact>
    Public Sub CoordinateArrays_HoldIndicesZeroToPointCount()
        Dim edges As New Calculation2D.LineType2(3)
        Assert.Equal(3, edges.GetPointNm)
        edges.StPoint.ptX(3) = 1.5
        edges.EnPoint.ptY(3) = 2.5
        ' The Integer indexers round halves to even.
        Assert.Equal({2, 2}, {edges.StPoint(3), edges.EnPoint.YVal(3)})
        edges(3) = 7
        edges.Y1Val(3) = 8
        edges.X2Val(3) = 9
        edges.Y2Val(3) = 10
        Assert.Equal({7.0, 8.0, 9.0, 10.0}, {edges.X1(3), edges.Y1(3), edges.X2(3), edges.Y2(3)})
    End Sub

    <Fact>
    Public Sub OffsetOutlineCheck_FollowsWinding()
        Fill({0, 10000, 10000, 0}, {0, 0, 10000, 10000})
        Assert.False(c.ChckLine())
        Fill({0, 0, 10000, 10000}, {0, 10000, 10000, 0})
        Assert.True(c.ChckLine())
    End Sub
End Class
