''' <summary>
''' Checks the vector helpers of Calculation2D: vectors and unit vectors between points, rotations
''' about the origin or a pivot, direction codes, dot and cross products, and normals. Array forms
''' return x, y pairs; C forms return VectorType or PointType. Zero-length input gives zero vectors
''' rather than failing.
''' </summary>
Public Class VectorTests
    Private ReadOnly c As New Calculation2D

    <Fact>
    Public Sub VectorBetweenTwoPoints()
        AssertNear({3, 4}, c.AxisToVector(0, 0, 3, 4))
        Dim v = c.AxisToVectorC(0, 0, 3, 4)
        AssertNear({3, 4}, {v.amtX, v.amtY})
    End Sub

    <Fact>
    Public Sub UnitVector_AndZeroVectorGivesZero()
        AssertNear({0.6, 0.8}, c.AxisToUnit(0, 0, 3, 4))
        AssertNear({0.6, 0.8}, c.VectorToUnit(3, 4))
        Dim u = c.AxisToUnitC(0, 0, 3, 4)
        AssertNear({0.6, 0.8}, {u.amtX, u.amtY})
        u = c.VectorToUnitC(Vct(3, 4))
        AssertNear({0.6, 0.8}, {u.amtX, u.amtY})

        AssertNear({0, 0}, c.AxisToUnit(2, 2, 2, 2))
        AssertNear({0, 0}, c.VectorToUnit(0, 0))
        u = c.AxisToUnitC(2, 2, 2, 2)
        AssertNear({0, 0}, {u.amtX, u.amtY})
        u = c.VectorToUnitC(Vct(0, 0))
        AssertNear({0, 0}, {u.amtX, u.amtY})
    End Sub

    <Fact>
    Public Sub RotateVector_CounterclockwiseAndClockwise()
        ' The W forms turn clockwise, so (1,0) goes to (0,-1).
        AssertNear({0, 1}, c.VctRotation(1, 0, Math.PI / 2))
        AssertNear({0, -1}, c.VctRotationW(1, 0, Math.PI / 2))
        Dim v = c.VctRotationC(Vct(1, 0), Math.PI / 2)
        AssertNear({0, 1}, {v.amtX, v.amtY})
        v = c.VctRotationWC(Vct(1, 0), Math.PI / 2)
        AssertNear({0, -1}, {v.amtX, v.amtY})
    End Sub

    <Fact>
    Public Sub RotatePointAboutOrigin()
        AssertNear({-1, 2}, c.PntVctRttnOrgnC(2, 1, Math.PI / 2))
        AssertNear({1, -2}, c.PntVctRttnOrgnWC(2, 1, Math.PI / 2))
        ' The trailing 0, 1 are cos and sin of π/2 and give the same (-1,2).
        AssertNear(-1, 2, c.PntVctRttnOrgnC(2, 1, 0, 1))
    End Sub

    <Fact>
    Public Sub RotatePointAboutPivot()
        ' (2,1) about pivot (1,1) by π/2 goes to (1,2), or clockwise to (1,0).
        AssertNear({1, 2}, New Calculation2D().PntVctRttnOrgnC(2, 1, 1, 1, Math.PI / 2))
        AssertNear({1, 0}, New Calculation2D().PntVctRttnOrgnWC(2, 1, 1, 1, Math.PI / 2))
        AssertNear(1, 2, New Calculation2D().PntVctRttnAnyC(2, 1, 1, 1, 0, 1))
        ' (5,3) about (3,3) by π gives (1,3); AnyPnt then holds that pivot.
        AssertNear({1, 3}, c.PntVctRttnOrgnC(5, 3, 3, 3, Math.PI))
        AssertNear(3, 3, c.AnyPnt)
    End Sub

    <Fact>
    Public Sub VecDirection_CodesQuadrantsAxesAndCoincidentPoints()
        ' Codes step by 0.5 counterclockwise: 0.5 on +x, 1 in the first quadrant, up to 4 in the
        ' fourth; coincident points give 0.
        Assert.Equal(2.0F, c.VecDirection(0, 0, -1, 1))
        Assert.Equal(0.5F, c.VecDirection(0, 0, 1, 0))
        Assert.Equal(0.0F, c.VecDirection(3, 3, 3, 3))
        Dim codes = {({1.0, 1.0}, 1.0F), ({-1.0, -1.0}, 3.0F), ({1.0, -1.0}, 4.0F),
                     ({0.0, 1.0}, 1.5F), ({-1.0, 0.0}, 2.5F), ({0.0, -1.0}, 3.5F)}
        For Each t In codes
            Assert.Equal(t.Item2, c.VecDirection(0, 0, t.Item1(0), t.Item1(1)))
        Next
    End Sub

    <Fact>
    Public Sub DotAndCrossProduct()
        Assert.Equal(0, c.DotProduct(0, 0, 1, 0, 0, 1), 10)
        Assert.Equal(1, c.CrossProduct(0, 0, 1, 0, 0, 1), 10)
    End Sub

    <Fact>
    Public Sub NormalVectors_RightAndLeft()
        AssertNear({0, -1}, c.NormalVectorR(1, 0))
        AssertNear({0, 1}, c.NormalVectorL(1, 0))
        Dim n = c.NormalVectorRC(Vct(1, 0))
        AssertNear({0, -1}, {n.amtX, n.amtY})
        n = c.NormalVectorLC(Vct(1, 0))
        AssertNear({0, 1}, {n.amtX, n.amtY})
    End Sub

    <Fact>
    Public Sub NormalVectors_OfZeroVerticalAndSlantedInput()
        ' Normals are unscaled: right of (x,y) is (y,-x), left (-y,x), and (0,0) stays (0,0).
        AssertNear({0, 0}, c.NormalVectorR(0, 0))
        AssertNear({0, 0}, c.NormalVectorL(0, 0))
        AssertNear({2, 0}, c.NormalVectorR(0, 2))
        AssertNear({-2, 0}, c.NormalVectorL(0, 2))
        AssertNear({4, -3}, c.NormalVectorR(3, 4))
        AssertNear({-4, 3}, c.NormalVectorL(3, 4))
        Dim n = c.NormalVectorRC(Vct(0, 2))
        AssertNear({2, 0}, {n.amtX, n.amtY})
        n = c.NormalVectorLC(Vct(3, 4))
        AssertNear({-4, 3}, {n.amtX, n.amtY})
    End Sub
End Class
