Module Program
    Sub Main()
        Dim c As New Calculation2D

        ' Where the lines through (0,0)-(4,4) and (0,4)-(4,0) cross, and whether the segments do.
        Dim p As Double() = c.LineIntSec(0, 0, 4, 4, 0, 4, 4, 0)
        Console.WriteLine("Lines cross at ({0}, {1})", p(0), p(1))
        Console.WriteLine("Segments cross: {0}", c.JdgLineIntSec(0, 0, 4, 4, 0, 4, 4, 0))

        ' A 10 x 10 square, counterclockwise, as four edges of the shared boundary.
        Dim xs As Double() = {0, 10, 10, 0}
        Dim ys As Double() = {0, 0, 10, 10}
        Calculation2D.LineBoundary(3)
        For i As Integer = 0 To 3
            c.BoundX1(i) = xs(i)
            c.BoundY1(i) = ys(i)
            c.BoundX2(i) = xs((i + 1) Mod 4)
            c.BoundY2(i) = ys((i + 1) Mod 4)
        Next
        Console.WriteLine("Square area: {0}", c.AreaCal())
        Console.WriteLine("(5, 5) inside the square: {0}", c.JdgPntInPoly(5, 5))
    End Sub
End Module
