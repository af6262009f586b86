''' <summary>
''' Compares coordinate arrays to three decimals, the precision the jobs state their values in.
''' </summary>
Module Near
    Public Sub AssertNear(expected As Double(), actual As Double())
        Assert.Equal(expected.Length, actual.Length)
        For i As Integer = 0 To expected.Length - 1
            Assert.Equal(expected(i), actual(i), 3)
        Next
    End Sub

    Public Sub AssertNear(x As Double, y As Double, actual As Calculation2D.PointType)
        AssertNear({x, y}, {actual.ptX, actual.ptY})
    End Sub

    Public Function Vct(x As Double, y As Double) As Calculation2D.VectorType
        Return New Calculation2D.VectorType With {.amtX = x, .amtY = y}
    End Function
End Module
