''' <summary>
''' Checks the angle helpers of Calculation2D: unit conversion, inverse cosine and sine,
''' degree-minute-second conversion, direction angles measured counterclockwise from +x in 0 to 2π,
''' turn angles between chained segments, and the same-or-opposite angle test. Doubles are compared
''' to ten decimals.
''' </summary>
Public Class AngleTests
    Private ReadOnly c As New Calculation2D

    <Fact>
    Public Sub AngleUnits_ConvertBothWays()
        Assert.Equal(Math.PI, c.DegToRad(180), 10)
        Assert.Equal(90, c.RadToDeg(Math.PI / 2), 10)
    End Sub

    <Fact>
    Public Sub InverseCosineAndSine_KeepTheSign()
        Assert.Equal(Math.PI / 3, c.GetAcos(0.5), 10)
        Assert.Equal(2 * Math.PI / 3, c.GetAcos(-0.5), 10)
        Assert.Equal(Math.PI, c.GetAcos(-1), 10)
        Assert.Equal(Math.PI / 6, c.GetAsin(0.5), 10)
        Assert.Equal(-Math.PI / 6, c.GetAsin(-0.5), 10)
        Assert.Equal(-Math.PI / 2, c.GetAsin(-1), 10)
    End Sub

    <Fact>
    Public Sub DegreesMinutesSeconds_BothWays()
        ' 12 + 30/60 + 36/3600 = 12.51, and Deg10to6 splits 12.51 back into 12, 30, 36.
        Assert.Equal(12.51, c.Deg6to10(12, 30, 36), 5)
        Assert.Equal(New Double() {10, 12, 0}, c.Deg10to6(10.2))
        Assert.Equal(New Double() {12, 30, 36}, c.Deg10to6(12.51))
        ' Seconds stay whole and truncated; negative input floors the degrees.
        Assert.Equal(New Double() {12, 30, 36}, c.Deg10to6(12.5101))
        ' -2 + 30/60 = -1.5, so minutes and seconds stay positive under floored degrees.
        Assert.Equal(New Double() {-2, 30, 0}, c.Deg10to6(-1.5))
        Assert.Equal(-1.5, c.Deg6to10(-2, 30, 0), 10)
    End Sub

    <Fact>
    Public Sub DirectionAngle_OfSegmentAndVector()
        Assert.Equal(3 * Math.PI / 4, c.SegAngfrmOrgn(0, 0, -1, 1), 10)
        Assert.Equal(3 * Math.PI / 4, c.VctAngfrmOrgnC(Vct(-1, 1)), 10)
    End Sub

    <Fact>
    Public Sub SegAngfrmOrgn_PlacesEveryQuadrantAndAxis()
        Dim cases = {
            ({1.0, 1.0}, Math.PI / 4), ({-1.0, -1.0}, 5 * Math.PI / 4), ({1.0, -1.0}, 7 * Math.PI / 4),
            ({1.0, 0.0}, 0.0), ({0.0, 1.0}, Math.PI / 2), ({-1.0, 0.0}, Math.PI), ({0.0, -1.0}, 3 * Math.PI / 2),
            ({0.0, 0.0}, 3 * Math.PI / 2)}
        ' The zero-length last case is pinned to 3π/2, not 0.
        For Each t In cases
            Assert.Equal(t.Item2, c.SegAngfrmOrgn(0, 0, t.Item1(0), t.Item1(1)), 10)
        Next
    End Sub

    <Fact>
    Public Sub SegAngle_OfLeftAndRightTurns()
        ' From heading east, turning north reads 3π/2 and turning south reads π/2.
        Assert.Equal(3 * Math.PI / 2, c.SegAngle(0, 0, 10, 0, 10, 0, 10, 10), 10)
        Assert.Equal(Math.PI / 2, c.SegAngle(0, 0, 10, 0, 10, 0, 10, -10), 10)
        ' A first direction past π wraps before the difference is taken.
        Assert.Equal(3 * Math.PI / 2, c.SegAngle(0, 0, 0, -10, 0, -10, 10, -10), 10)
    End Sub

    <Fact>
    Public Sub JdgSameAngle_CountsOppositeAndFullTurns()
        Assert.True(c.JdgSameAngle(0.1, 0.1 + Math.PI))
        Assert.True(c.JdgSameAngle(0.1, 0.1 + 2 * Math.PI))
        Assert.False(c.JdgSameAngle(0.1, 0.3))
    End Sub
End Class
