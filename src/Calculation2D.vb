Public Class Calculation2D
    ''' <summary>
    ''' Mutable x/y pair; as a class it is passed by reference, so editing a PointType returned by
    ''' one method changes it for every holder of that reference.
    ''' </summary>
    Public Class PointType
        Public Property ptX As Double
        Public Property ptY As Double
    End Class

    ''' <summary>
    ''' Two-point line whose constructor creates both endpoints, so callers and methods such as
    ''' MakeLine can assign StPoint.ptX and the rest at once without a NullReferenceException.
    ''' </summary>
    Public Class LineType
        Public Sub New()
            StPoint = New PointType
            EnPoint = New PointType
        End Sub
        Public Property StPoint As PointType
        Public Property EnPoint As PointType
    End Class

    ''' <summary>
    ''' Same endpoint pair as LineType plus an inAngle value; the constructor likewise creates both
    ''' endpoints so the instance held in Polygon is ready to fill.
    ''' </summary>
    Public Class PolygonType
        Public Sub New()
            StPoint = New PointType
            EnPoint = New PointType
        End Sub
        Public Property StPoint As PointType
        Public Property EnPoint As PointType
        Public Property inAngle As Double
    End Class

    ''' <summary>
    ''' Displacement with components amtX and amtY, produced by the C-suffixed vector helpers; it
    ''' has unit length only when it came from AxisToUnitC or VectorToUnitC.
    ''' </summary>
    Public Class VectorType
        Public Property amtX As Double
        Public Property amtY As Double
    End Class

    ''' <summary>
    ''' Holds a run of points as two parallel arrays indexed 0 through PointNm, so PointNm is the
    ''' highest index, not the count.
    ''' </summary>
    Public Class PointType2
        Public PointNm As Integer

        Public ptX() As Double
        Public ptY() As Double

        Sub New(ByVal point_nm As Integer)
            PointNm = point_nm
            ' ReDim takes an upper bound, so point_nm 3 gives four slots, 0 to 3, all starting at
            ' 0.
            ReDim ptX(PointNm)
            ReDim ptY(PointNm)
        End Sub

        ''' <summary>
        ''' Default indexer over ptX that hands values out as Integer: CInt rounds half to even, so
        ''' 2.5 reads as 2 and 3.5 as 4, and a value outside the Integer range throws
        ''' OverflowException; the setter stores a whole number back into the Double array.
        ''' </summary>
        Default Public Property XVal(ByVal ix As Integer) As Integer
            Get
                Return CInt(ptX(ix))
            End Get
            Set(ByVal Value As Integer)
                ptX(ix) = Value
            End Set
        End Property

        ''' <summary>
        ''' YVal does the same for ptY but is not the default property, so it must be named, as in
        ''' pts.YVal(i).
        ''' </summary>
        Public Property YVal(ByVal ix As Integer) As Integer
            Get
                Return CInt(ptY(ix))
            End Get
            Set(ByVal Value As Integer)
                ptY(ix) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A chain of segments stored as four parallel arrays, segment k running from (X1(k), Y1(k)) to
    ''' (X2(k), Y2(k)) for k = 0 to PointNm; AreaCalC reads only X1 and Y1, and AreaCal and ChckLine
    ''' fill it from the Shared boundary arrays.
    ''' </summary>
    Public Class LineType2
        Public i As Integer
        Public PointNm As Integer
        Public X1() As Double
        Public Y1() As Double
        Public X2() As Double
        Public Y2() As Double
        Public StPoint As PointType2
        Public EnPoint As PointType2

        ''' <summary>
        ''' Sizes all four coordinate arrays and both PointType2 members to the same upper bound, so
        ''' point_nm 4 allows indices 0 to 4 in each.
        ''' </summary>
        Sub New(point_nm As Integer)
            PointNm = point_nm
            StPoint = New PointType2(PointNm)
            EnPoint = New PointType2(PointNm)
            ReDim X1(PointNm)
            ReDim Y1(PointNm)
            ReDim X2(PointNm)
            ReDim Y2(PointNm)
        End Sub

        ''' <summary>
        ''' Setting GetPointNm changes PointNm only; the arrays keep the size they got in New, so
        ''' raising it does not make room for more segments.
        ''' </summary>
        Public Property GetPointNm As Integer
            Get
                Return PointNm
            End Get
            Set(ByVal Value As Integer)
                PointNm = Value
            End Set
        End Property

        ''' <summary>
        ''' Default indexer over X1 with the same CInt rounding as PointType2.XVal, so line(2) reads
        ''' X1(2) as an Integer.
        ''' </summary>
        Default Public Property X1Val(ByVal ix As Integer) As Integer
            Get
                Return CInt(X1(ix))
            End Get
            Set(ByVal Value As Integer)
                X1(ix) = Value
            End Set
        End Property


        ''' <summary>
        ''' Y1Val, X2Val and Y2Val repeat this pattern for the other three arrays and must be called
        ''' by name.
        ''' </summary>
        Public Property Y1Val(ByVal ix As Integer) As Integer
            Get
                Return CInt(Y1(ix))
            End Get
            Set(ByVal Value As Integer)
                Y1(ix) = Value
            End Set
        End Property


        Public Property X2Val(ByVal ix As Integer) As Integer
            Get
                Return CInt(X2(ix))
            End Get
            Set(ByVal Value As Integer)
                X2(ix) = Value
            End Set
        End Property


        Public Property Y2Val(ByVal ix As Integer) As Integer
            Get
                Return CInt(Y2(ix))
            End Get
            Set(ByVal Value As Integer)
                Y2(ix) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Highest valid index of the Shared boundary arrays, that is the edge count minus one; set
    ''' only by LineBoundary and used as the loop bound by AreaCal, JdgPntInPoly, JdgPntInPoly2 and
    ''' ChckLine.
    ''' </summary>
    Public Shared BoundNm As Integer
    ''' <summary>
    ''' Boundary edge i runs from (stLineX1(i), stLineY1(i)) to (stLineX2(i), stLineY2(i)); being
    ''' Shared, these arrays are one set for the whole program, and they stay Nothing until
    ''' LineBoundary allocates them.
    ''' </summary>
    Public Shared stLineX1() As Double
    Public Shared stLineY1() As Double
    Public Shared stLineX2() As Double
    Public Shared stLineY2() As Double

    ''' <summary>
    ''' Working objects created in New so their coordinates can be assigned directly.
    ''' </summary>
    Public Property Point As PointType
    ''' <summary>
    ''' AnyPnt receives the pivot of each pivot rotation, namely the five-argument PntVctRttnOrgnC
    ''' and PntVctRttnOrgnWC and PntVctRttnAnyC, so it reflects only the latest such call.
    ''' </summary>
    Public Property AnyPnt As PointType
    Public Property Line As LineType
    ''' <summary>
    ''' Vector is reused by MidLineMake to hold the direction it rotates, so its contents change
    ''' whenever that method takes the non-parallel path.
    ''' </summary>
    Public Property Vector As VectorType
    Public Property Polygon As PolygonType
    ''' <summary>
    ''' Instance-level working line: MakeLine, LineIntRoundR and LineIntRoundL write it, and
    ''' VecParaMoveRightC and VecParaMoveLeftC read it as their only source of coordinates.
    ''' </summary>
    Dim stLine As LineType

    ''' <summary>
    ''' Creates every object member so none is Nothing; the Shared boundary arrays are not touched
    ''' here and still need LineBoundary.
    ''' </summary>
    Public Sub New()
        Point = New PointType
        AnyPnt = New PointType
        Line = New LineType
        Vector = New VectorType
        Polygon = New PolygonType
        stLine = New LineType
    End Sub

    ''' <summary>
    ''' Default indexer, so calc(i) = v sets the start X of boundary edge i; every instance reads
    ''' and writes the same Shared array, an index outside 0 to BoundNm throws
    ''' IndexOutOfRangeException, and use before LineBoundary throws NullReferenceException.
    ''' </summary>
    Default Public Property BoundX1(ByVal ix As Integer) As Double
        Get
            Return stLineX1(ix)
        End Get
        Set(ByVal Value As Double)
            stLineX1(ix) = Value
        End Set
    End Property
    ''' <summary>
    ''' BoundY1, BoundX2 and BoundY2 follow the same rules for the start Y and the end coordinates
    ''' of each edge.
    ''' </summary>
    Public Property BoundY1(ByVal ix As Integer) As Double
        Get
            Return stLineY1(ix)
        End Get
        Set(ByVal Value As Double)
            stLineY1(ix) = Value
        End Set
    End Property
    Public Property BoundX2(ByVal ix As Integer) As Double
        Get
            Return stLineX2(ix)
        End Get
        Set(ByVal Value As Double)
            stLineX2(ix) = Value
        End Set
    End Property
    Public Property BoundY2(ByVal ix As Integer) As Double
        Get
            Return stLineY2(ix)
        End Get
        Set(ByVal Value As Double)
            stLineY2(ix) = Value
        End Set
    End Property

    'バインド群初期化
    Public Shared Sub LineBoundary(int As Integer)
        ' Reallocates the four boundary arrays with upper bound int, so int = 3 gives edges 0 to
        ' 3; ReDim without Preserve clears any edges set before, so this must come first and every
        ' edge must then be filled through the Bound properties.
        BoundNm = int
        ReDim stLineX1(int)
        ReDim stLineY1(int)
        ReDim stLineX2(int)
        ReDim stLineY2(int)
    End Sub

    '始点終点汎用ライン作成
    Public Function MakeLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As LineType
        ' Copies the endpoints into stLine so that a following VecParaMoveRightC or
        ' VecParaMoveLeftC works on this line.
        stLine.StPoint.ptX = X1
        stLine.StPoint.ptY = Y1
        stLine.EnPoint.ptX = X2
        stLine.EnPoint.ptY = Y2

        ' The returned LineType is a separate object, so changing it afterwards leaves stLine as
        ' set above.
        Dim objLine As New LineType
        objLine.StPoint.ptX = X1
        objLine.StPoint.ptY = Y1
        objLine.EnPoint.ptX = X2
        objLine.EnPoint.ptY = Y2
        Return objLine
    End Function

    '度数法をラジアン法へ
    Public Function DegToRad(deg As Double) As Double
        ' Math.Atan(1) is π/4, so pi here matches Math.PI to double precision; 90 degrees returns
        ' about 1.5708.
        Dim pi As Double
        pi = Math.Atan(1) * 4          '円周率をあらかじめ求めておく
        Return deg * pi / 180.0        'ラジアンに変換して返す
    End Function

    'ラジアン法を度数法に
    Public Function RadToDeg(rad As Double) As Double
        ' Inverse of DegToRad: π returns 180 and π/6 returns 30, up to rounding.
        Dim pi As Double
        pi = Math.Atan(1) * 4          '円周率をあらかじめ求めておく
        Return rad * 180.0 / pi
    End Function

    'Acos
    Public Function GetAcos(c As Double) As Double
        ' When |c| is above 1, 1/c² − 1 is negative and Math.Sqrt returns NaN, which passes
        ' straight through; otherwise the result lies between 0 and π, with c = −1 giving π.
        Dim acos As Double
        ' Equals Acos(c) for 0 < c ≤ 1; c = 0.5 gives Atan(√3) = π/3. The sign of c is lost in c²,
        ' so negative c takes π minus that: -0.5 gives 2π/3. c = 0 reaches π/2 through an infinite
        ' intermediate.
        acos = Math.Atan(Math.Sqrt(1 / c ^ 2 - 1))
        If c < 0 Then acos = Math.Atan(1) * 4 - acos
        Return acos
    End Function

    'Asin
    Public Function GetAsin(S As Double) As Double
        ' When |S| is above 1, 1/(1 − S²) − 1 is negative and the result is NaN; otherwise it lies
        ' between −π/2 and π/2.
        Dim asin As Double
        ' Equals Asin(|S|), negated for negative S; S = 0.5 gives π/6, and S = ±1 reaches ±π/2
        ' through an infinite intermediate.
        asin = Math.Atan(Math.Sqrt(1 / (1 - S ^ 2) - 1))
        If S < 0 Then asin = -asin
        Return asin
    End Function

    '!2次元座標軸からベクトル作成
    Public Function AxisToVector(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Double()
        ' Displacement from the first point to the second as a two-element array; (1, 2) to (4, 6)
        ' gives (3, 4). Several methods below copy it element by element with For Each.
        Dim Vector(1) As Double

        Vector(0) = X2 - X1
        Vector(1) = Y2 - Y1

        Return Vector
    End Function
    '2次座標軸からベクタ生成オブジェクト
    Public Function AxisToVectorC(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As VectorType

        ' Assigning to the function name sets the return value, so this new VectorType is what End
        ' Function returns; (1, 2) to (4, 6) again gives amtX 3 and amtY 4.
        AxisToVectorC = New VectorType

        AxisToVectorC.amtX = X2 - X1
        AxisToVectorC.amtY = Y2 - Y1

    End Function


    '2次元座標軸から単位ベクトル作成
    Public Function AxisToUnit(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Double()

        ' Unit direction from the first point to the second: (0, 0) to (3, 4) has length 5 and
        ' gives (0.6, 0.8).
        Dim Vector(1) As Double
        Dim Result(1) As Double
        Dim Hyp As Double

        Vector(0) = X2 - X1
        Vector(1) = Y2 - Y1

        Hyp = Math.Sqrt(Vector(0) ^ 2 + Vector(1) ^ 2)
        ' Coincident points give length 0; the division is skipped so the result stays (0, 0)
        ' instead of NaN.
        If Hyp > 0 Then
            Result(0) = Vector(0) / Hyp
            Result(1) = Vector(1) / Hyp
        End If

        Return Result

    End Function

    '2次座標軸からベクタの単位ベクトル生成オブジェクト
    Public Function AxisToUnitC(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As VectorType

        ' Same as AxisToUnit but returned as a VectorType; coincident points leave amtX and amtY
        ' at 0.
        Dim Vector(1) As Double
        Dim Hyp As Double
        AxisToUnitC = New VectorType

        Vector(0) = X2 - X1
        Vector(1) = Y2 - Y1

        Hyp = Math.Sqrt(Vector(0) ^ 2 + Vector(1) ^ 2)
        If Hyp > 0 Then
            AxisToUnitC.amtX = Vector(0) / Hyp
            AxisToUnitC.amtY = Vector(1) / Hyp
        End If


    End Function


    '!ベクトルから単位ベクトル作成
    Public Function VectorToUnit(
        ByVal X As Double,
        ByVal Y As Double
    ) As Double()

        ' Normalises a given vector: (3, 4) gives (0.6, 0.8) and (0, 0) gives (0, 0);
        ' AdjustLineSegEdg and its relatives depend on that zero result, which leaves their output
        ' at the start point.
        Dim Result(1) As Double
        Dim Hyp As Double

        Hyp = Math.Sqrt(X ^ 2 + Y ^ 2)
        If Hyp > 0 Then
            Result(0) = X / Hyp
            Result(1) = Y / Hyp
        End If

        Return Result

    End Function
    '単位ベクトル生成オブジェクト
    Public Function VectorToUnitC(
        ByVal Vct As VectorType
    ) As VectorType

        ' Same normalisation on a VectorType; the input is only read, so Vct keeps its length.
        Dim Hyp As Double
        VectorToUnitC = New VectorType

        Hyp = Math.Sqrt(Vct.amtX ^ 2 + Vct.amtY ^ 2)
        If Hyp > 0 Then
            VectorToUnitC.amtX = Vct.amtX / Hyp
            VectorToUnitC.amtY = Vct.amtY / Hyp
        End If


    End Function

    '!回転したベクトル作成
    Public Function VctRotation(
        ByVal X As Double,
        ByVal Y As Double,
        ByVal R As Double
    ) As Double()

        ' Rotates (X, Y) by R radians, counterclockwise when y points up: (1, 0) with R = π/2
        ' gives about (0, 1), the x part being a rounding residue near 6e-17 rather than exact 0.
        Dim Vector(1) As Double

        Vector(0) = X * Math.Cos(R) - Y * Math.Sin(R)
        Vector(1) = X * Math.Sin(R) + Y * Math.Cos(R)

        Return Vector

    End Function

    ''' <summary>
    ''' Negating R turns the same formula into a clockwise rotation, so (1, 0) with R = π/2 gives
    ''' about (0, −1); R is ByVal, so the caller's value is unchanged.
    ''' </summary>
    Public Function VctRotationW(
        ByVal X As Double,
        ByVal Y As Double,
        ByVal R As Double
    ) As Double()

        Dim Vector(1) As Double
        R = R * -1
        Vector(0) = X * Math.Cos(R) - Y * Math.Sin(R)
        Vector(1) = X * Math.Sin(R) + Y * Math.Cos(R)

        Return Vector

    End Function


    '!回転したベクトル生成オブジェクト
    Public Function VctRotationC(
        ByVal Vct As VectorType,
        ByVal R As Double
    ) As VectorType
        ' Counterclockwise rotation of a VectorType into a new object; the MakeArrow helpers use
        ' it for one barb and VctRotationWC for the other.
        VctRotationC = New VectorType

        VctRotationC.amtX = Vct.amtX * Math.Cos(R) - Vct.amtY * Math.Sin(R)
        VctRotationC.amtY = Vct.amtX * Math.Sin(R) + Vct.amtY * Math.Cos(R)

    End Function

    '!回転したベクトル生成オブジェクト
    Public Function VctRotationWC(
        ByVal Vct As VectorType,
        ByVal R As Double
    ) As VectorType
        ' Clockwise counterpart of VctRotationC, made by the same negation of R as in
        ' VctRotationW.
        VctRotationWC = New VectorType

        R = R * -1

        VctRotationWC.amtX = Vct.amtX * Math.Cos(R) - Vct.amtY * Math.Sin(R)
        VctRotationWC.amtY = Vct.amtX * Math.Sin(R) + Vct.amtY * Math.Cos(R)

    End Function


    '原点と座標から任意点まわし
    Public Function PntVctRttnOrgnC(ByVal X1 As Double,
                                    ByVal Y1 As Double,
                                    ByVal R As Double) As Double()
        ' PntVctRttnOrgnC is overloaded by argument count: three Doubles rotate a point about the
        ' origin by R, four take a ready-made (cos, sin) pair, and five rotate about an arbitrary
        ' pivot. This form gives the same numbers as VctRotation.
        Dim Points(1) As Double

        Points(0) = X1 * Math.Cos(R) - Y1 * Math.Sin(R)
        Points(1) = X1 * Math.Sin(R) + Y1 * Math.Cos(R)

        Return Points

    End Function

    ''' <summary>
    ''' Clockwise rotation of a point about the origin: (1, 0) with R = π/2 gives about (0, −1).
    ''' </summary>
    Public Function PntVctRttnOrgnWC(ByVal X1 As Double,
                                    ByVal Y1 As Double,
                                    ByVal R As Double) As Double()
        Dim Points(1) As Double

        R = R * -1

        Points(0) = X1 * Math.Cos(R) - Y1 * Math.Sin(R)
        Points(1) = X1 * Math.Sin(R) + Y1 * Math.Cos(R)

        Return Points

    End Function

    '原点と座標から任意点まわし生成オブジェクト
    Public Function PntVctRttnOrgnC(ByVal X1 As Double,
                               ByVal Y1 As Double,
                               ByVal vctX As Double,
                               ByVal vctY As Double) As PointType
        ' Treats (vctX, vctY) as the cosine and sine of the turn, so (0, 1) turns (1, 0) into (0,
        ' 1); a pair whose length is not 1 also scales the result by that length, as (2, 0) maps
        ' (1, 0) to (2, 0).
        PntVctRttnOrgnC = New PointType

        PntVctRttnOrgnC.ptX = X1 * vctX - Y1 * vctY
        PntVctRttnOrgnC.ptY = X1 * vctY + Y1 * vctX

    End Function

    '!2次元座標と任意点まわし
    Public Function PntVctRttnOrgnC(ByVal X1 As Double,
                                    ByVal Y1 As Double,
                                    ByVal AnyX As Double,
                                    ByVal AnyY As Double,
                                    ByVal R As Double) As Double()
        ' Rotates (X1, Y1) counterclockwise by R about (AnyX, AnyY) by shifting the pivot to the
        ' origin, rotating, and shifting back: pivot (1, 1), point (2, 1) and R = π/2 give about
        ' (1, 2).
        Dim PointX, PointY As Double
        Dim Result(1) As Double
        ' The pivot is written into the AnyPnt property and read back from there, so it remains
        ' there after the call.
        AnyPnt.ptX = AnyX
        AnyPnt.ptY = AnyY

        PointX = X1 - AnyPnt.ptX
        PointY = Y1 - AnyPnt.ptY

        Result(0) = PointX * Math.Cos(R) - PointY * Math.Sin(R) + AnyPnt.ptX
        Result(1) = PointX * Math.Sin(R) + PointY * Math.Cos(R) + AnyPnt.ptY

        Return Result
    End Function

    ''' <summary>
    ''' Clockwise form of the pivot rotation: pivot (1, 1), point (2, 1) and R = π/2 give about (1,
    ''' 0).
    ''' </summary>
    Public Function PntVctRttnOrgnWC(ByVal X1 As Double,
                                    ByVal Y1 As Double,
                                    ByVal AnyX As Double,
                                    ByVal AnyY As Double,
                                    ByVal R As Double) As Double()
        Dim PointX, PointY As Double
        Dim Result(1) As Double
        AnyPnt.ptX = AnyX
        AnyPnt.ptY = AnyY

        PointX = X1 - AnyPnt.ptX
        PointY = Y1 - AnyPnt.ptY

        R = R * -1
        Result(0) = PointX * Math.Cos(R) - PointY * Math.Sin(R) + AnyPnt.ptX
        Result(1) = PointX * Math.Sin(R) + PointY * Math.Cos(R) + AnyPnt.ptY

        Return Result
    End Function


    '2次元座標と任意点まわし生成オブジェクト
    Public Function PntVctRttnAnyC(ByVal X1 As Double,
                               ByVal Y1 As Double,
                               ByVal AnyX As Double,
                               ByVal AnyY As Double,
                               ByVal vctX As Double,
                               ByVal vctY As Double) As PointType
        ' Rotates about the pivot (AnyX, AnyY), which stays in the AnyPnt property after the call.
        ' Pivot (1,1), point (2,1) and (vctX, vctY) = (0,1) give (1,2).
        Dim PointX, PointY As Double
        PntVctRttnAnyC = New PointType
        AnyPnt.ptX = AnyX
        AnyPnt.ptY = AnyY

        PointX = X1 - AnyPnt.ptX
        PointY = Y1 - AnyPnt.ptY

        ' A (vctX, vctY) whose length is not 1 also scales the distance from the pivot by that
        ' length.
        PntVctRttnAnyC.ptX = PointX * vctX - PointY * vctY + AnyPnt.ptX
        PntVctRttnAnyC.ptY = PointX * vctY + PointY * vctX + AnyPnt.ptY

    End Function

    '!2点ベクトルの方向判定
    Public Function VecDirection(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Single
        ' Direction code of P1→P2: 1 to 4 for the quadrants counterclockwise from upper right,
        ' halves for the axes between them (0.5 right, 1.5 up, 2.5 left, 3.5 down), 0 for
        ' coincident points.
        Dim LengthX, LengthY As Double
        ' Every test compares with zero exactly, so a Y difference of 1e-12 counts as a quadrant
        ' rather than an axis; NaN input matches no branch and Result keeps its default 0.
        Dim Result As Single
        LengthX = X2 - X1
        LengthY = Y2 - Y1
        If LengthX > 0 And LengthY > 0 Then '第一象限
            Result = 1
        ElseIf LengthX < 0 And LengthY > 0 Then '第二象限
            Result = 2
        ElseIf LengthX < 0 And LengthY < 0 Then '第三象限
            Result = 3
        ElseIf LengthX > 0 And LengthY < 0 Then '第四象限
            Result = 4
        ElseIf LengthX = 0 And LengthY = 0 Then '原点    
            Result = 0
        ElseIf LengthX > 0 And LengthY = 0 Then '右軸
            Result = 0.5
        ElseIf LengthX < 0 And LengthY = 0 Then '左軸
            Result = 2.5
        ElseIf LengthX = 0 And LengthY > 0 Then '上軸
            Result = 1.5
        ElseIf LengthX = 0 And LengthY < 0 Then '下軸
            Result = 3.5
        End If
        ' The codes are Single values that VecParaMoveRight and VecParaMoveLeft compare with =
        ' exactly, so they must stay exactly representable numbers such as these halves.
        Return Result
    End Function

    '!度数法6進法を10進法へ
    Public Function Deg6to10(
        ByVal a As Single,
        ByVal b As Single,
        ByVal c As Single
    ) As Double
        ' Adds minutes over 60 and seconds over 3600: (12, 30, 36) gives 12 + 0.5 + 0.01 = 12.51.
        ' The parameters are Single, so fractional seconds carry only about seven significant
        ' digits.
        Dim Result As Double

        Result = a + b / 60 + c / 3600

        Return Result
    End Function

    '!度数法10進法を6進法へ
    Public Function Deg10to6(ByVal K As Double) As Double()
        ' Each part is floored, so seconds are truncated; the seconds past D are first rounded to
        ' a millionth, so 12.51 gives 12, 30, 36 and not 35. Negative input -1.5 gives -2, 30, 0,
        ' which Deg6to10 turns back into -1.5.
        Dim D, M, S As Double
        Dim Result(2) As Double
        D = Math.Floor(K)
        M = Math.Floor(Math.Round((K - D) * 3600, 6) / 60)
        S = Math.Floor(Math.Round((K - D) * 3600, 6) - M * 60)

        ' Result order is degrees, minutes, seconds, each a whole number stored as Double.
        Result(0) = D
        Result(1) = M
        Result(2) = S

        Return Result

    End Function

    '!二次方程式の解（＋）
    Public Function PlsSolution(
        ByVal a As Double,
        ByVal b As Double,
        ByVal c As Double
    ) As Double
        ' Root with the plus sign, (−b + √(b² − 4ac)) / 2a: for x² − 3x + 2 it returns 2. A
        ' negative discriminant returns 0, the same value as a real root at zero, so ArcIntSec and
        ' ArcSegIntSec test the discriminant before calling; a = 0 divides by zero and gives an
        ' infinity or NaN instead of throwing.
        Dim sk1 As Double
        If (b ^ 2 - 4 * a * c >= 0) Then
            sk1 = (-1 * b + Math.Sqrt(b ^ 2 - 4 * a * c)) / (2 * a)
        End If
        Return sk1
    End Function


    '!二次方程式の解（－）
    Public Function MnsSolution(
        ByVal a As Double,
        ByVal b As Double,
        ByVal c As Double
    ) As Double
        ' Root with the minus sign: for x² − 3x + 2 it returns 1, under the same discriminant and
        ' a = 0 rules as PlsSolution.
        Dim sk2 As Double
        If (b ^ 2 - 4 * a * c >= 0) Then
            sk2 = (-1 * b - Math.Sqrt(b ^ 2 - 4 * a * c)) / (2 * a)
        End If
        Return sk2
    End Function

    '!ベクトルの内積
    Public Function DotProduct(       '内積
        ByVal X0 As Double,           '始点左
        ByVal Y0 As Double,           '始点右
        ByVal X1 As Double,           '終点左
        ByVal Y1 As Double,           '終点右
        ByVal X2 As Double,           '終点左
        ByVal Y2 As Double            '終点右
    ) As Double
        ' Dot product of the vectors from (X0, Y0) to (X1, Y1) and to (X2, Y2): origin, (2, 0) and
        ' (3, 4) give 6, and perpendicular pairs give 0.
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim ax, ay As Double
        Dim bx, by As Double
        Dim V1(1) As Double
        Dim V2(1) As Double
        i = 0
        ' For Each over the two-element array from AxisToVector copies it into V1, x first; objV
        ' has no declared type, so each value passes through Object.
        For Each objV In AxisToVector(X0, Y0, X1, Y1)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        For Each objV In AxisToVector(X0, Y0, X2, Y2)
            V2(i) = objV
            i = i + 1
        Next
        bx = V2(0)
        by = V2(1)

        Return ax * bx + ay * by

    End Function

    '!ベクトルの外積
    Public Function CrossProduct(     '外積
        ByVal X0 As Double,           '始点左
        ByVal Y0 As Double,           '始点右
        ByVal X1 As Double,           '終点左
        ByVal Y1 As Double,           '終点右
        ByVal X2 As Double,           '終点左
        ByVal Y2 As Double            '終点右
    ) As Double
        ' Z component of the cross product of the vectors from (X0, Y0) to (X1, Y1) and to (X2,
        ' Y2); with y up it is positive when the second lies counterclockwise of the first, so
        ' origin, (1, 0) and (0, 1) give 1, and its size is twice the area of the triangle.
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim ax, ay As Double
        Dim bx, by As Double
        Dim V1(1) As Double
        Dim V2(1) As Double
        i = 0
        For Each objV In AxisToVector(X0, Y0, X1, Y1)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        For Each objV In AxisToVector(X0, Y0, X2, Y2)
            V2(i) = objV
            i = i + 1
        Next
        bx = V2(0)
        by = V2(1)

        Return ax * by - ay * bx

    End Function

    '法線ベクトル図形右(オフセット)
    Public Function NormalVectorRC(ByVal Vct As VectorType) As VectorType

        ' Returns (amtY, −amtX), the input turned 90° clockwise with y up: (1, 0) gives (0, −1)
        ' and (0, 1) gives (1, 0); the length is kept, not normalised. The zero-component branches
        ' give the same values and only keep a zero component as positive 0.
        NormalVectorRC = New VectorType

        If Vct.amtX = 0 And Vct.amtY = 0 Then
            NormalVectorRC.amtX = 0
            NormalVectorRC.amtY = 0
        ElseIf Vct.amtX = 0 Then
            NormalVectorRC.amtX = Vct.amtY
            NormalVectorRC.amtY = 0
        ElseIf Vct.amtY = 0 Then
            NormalVectorRC.amtX = 0
            NormalVectorRC.amtY = Vct.amtX * -1
        Else
            NormalVectorRC.amtX = Vct.amtY
            NormalVectorRC.amtY = Vct.amtX * -1
        End If

    End Function
    ''' <summary>
    ''' Array form of NormalVectorRC: (3, 4) gives (4, −3).
    ''' </summary>
    Public Function NormalVectorR(
        ByVal X As Double,
        ByVal Y As Double
    ) As Double()

        Dim Vector(1) As Double

        If X = 0 And Y = 0 Then
            Vector(0) = 0
            Vector(1) = 0
        ElseIf X = 0 Then
            Vector(0) = Y
            Vector(1) = 0
        ElseIf Y = 0 Then
            Vector(0) = 0
            Vector(1) = X * -1
        Else
            Vector(0) = Y
            Vector(1) = X * -1
        End If

        Return Vector

    End Function

    '法線ベクトル図形左(オフセット)
    Public Function NormalVectorLC(ByVal Vct As VectorType) As VectorType

        ' Returns (−amtY, amtX), the input turned 90° counterclockwise with y up: (1, 0) gives (0,
        ' 1), and a zero vector stays zero.
        NormalVectorLC = New VectorType


        If Vct.amtX = 0 And Vct.amtY = 0 Then
            NormalVectorLC.amtX = 0
            NormalVectorLC.amtY = 0
        ElseIf Vct.amtX = 0 Then
            NormalVectorLC.amtX = Vct.amtY * -1
            NormalVectorLC.amtY = 0
        ElseIf Vct.amtY = 0 Then
            NormalVectorLC.amtX = 0
            NormalVectorLC.amtY = Vct.amtX * 1
        Else
            NormalVectorLC.amtX = Vct.amtY * -1
            NormalVectorLC.amtY = Vct.amtX * 1
        End If

    End Function
    ''' <summary>
    ''' Array form of NormalVectorLC: (3, 4) gives (−4, 3).
    ''' </summary>
    Public Function NormalVectorL(
        ByVal X As Double,
        ByVal Y As Double
    ) As Double()

        Dim Vector(1) As Double

        If X = 0 And Y = 0 Then
            Vector(0) = 0
            Vector(1) = 0
        ElseIf X = 0 Then
            Vector(0) = Y * -1
            Vector(1) = 0
        ElseIf Y = 0 Then
            Vector(0) = 0
            Vector(1) = X * 1
        Else
            Vector(0) = Y * -1
            Vector(1) = X * 1
        End If

        Return Vector

    End Function
    '!指定X2Y2座標を指定
    Public Function AdjustLineSegEdg(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal L As Double   'L長さ
    ) As Double()
        ' Point at distance L from (X1, Y1) toward (X2, Y2): (0, 0), (10, 0) and L = 3 give (3,
        ' 0); a negative L goes the other way, and coincident endpoints return (X1, Y1) because
        ' the unit vector is zero.
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim V1(1) As Double
        Dim Result(1) As Double
        Dim ax, ay As Double
        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        ' V1 is reused for the unit vector after its components were saved in ax and ay.
        For Each objV In VectorToUnit(ax, ay)
            V1(i) = objV
            i = i + 1
        Next

        Result(0) = X1 + L * V1(0)
        Result(1) = Y1 + L * V1(1)

        Return Result

    End Function

    '!X2Y2座標を指定生成オブジェクト
    Public Function AdjustLineSegEdgC(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal L As Double   'L長さ
    ) As PointType
        ' Same construction returned as a new PointType: (0, 0), (10, 0) and L = 3 give ptX 3 and
        ' ptY 0.
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim V1(1) As Double
        Dim ax, ay As Double

        AdjustLineSegEdgC = New PointType

        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        For Each objV In VectorToUnit(ax, ay)
            V1(i) = objV
            i = i + 1
        Next

        AdjustLineSegEdgC.ptX = X1 + L * V1(0)
        AdjustLineSegEdgC.ptY = Y1 + L * V1(1)

    End Function

    '!指定X2Y2座標を指定2
    Public Function AdjustLineSegEdg2(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal L As Double   'L長さ
    ) As Double()
        ' Continues past the second point by L in the same direction: (0, 0), (10, 0) and L = 3
        ' give (13, 0); a negative L steps back toward (X1, Y1).
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim V1(1) As Double
        Dim Result(1) As Double
        Dim ax, ay As Double
        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        For Each objV In VectorToUnit(ax, ay)
            V1(i) = objV
            i = i + 1
        Next

        Result(0) = X2 + L * V1(0)
        Result(1) = Y2 + L * V1(1)

        Return Result

    End Function
    '!X2Y2座標を指定2生成オブジェクト
    Public Function AdjustLineSegEdg2C(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal L As Double   'L長さ
    ) As PointType
        ' PointType form of AdjustLineSegEdg2; the same example gives (13, 0).
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim V1(1) As Double
        Dim ax, ay As Double

        AdjustLineSegEdg2C = New PointType

        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            V1(i) = objV
            i = i + 1
        Next
        ax = V1(0)
        ay = V1(1)

        i = 0
        For Each objV In VectorToUnit(ax, ay)
            V1(i) = objV
            i = i + 1
        Next

        AdjustLineSegEdg2C.ptX = X2 + L * V1(0)
        AdjustLineSegEdg2C.ptY = Y2 + L * V1(1)

    End Function

    '!2点の2线分の中心点を求める
    Public Function AdjustLineSegCnt(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal L As Double   'L長さ
    ) As Double()
        ' Two points L/2 either side of the midpoint along the segment, returned as (x+, y+, x−,
        ' y−): (0, 0), (10, 0) and L = 4 give (7, 0) and (3, 0); coincident endpoints return the
        ' midpoint twice.
        Dim i As Integer              'ループ変数
        Dim objV                      'オブジェクト型
        Dim CntX, CntY As Double
        Dim vct(1) As Double
        Dim Result(3) As Double
        Dim ax, ay As Double

        CntX = (X1 + X2) / 2
        CntY = (Y1 + Y2) / 2
        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            vct(i) = objV
            i = i + 1
        Next
        ax = vct(0)
        ay = vct(1)

        i = 0
        For Each objV In VectorToUnit(ax, ay)
            vct(i) = objV
            i = i + 1
        Next

        ' The first pair lies toward (X2, Y2), the second toward (X1, Y1).
        Result(0) = CntX + L / 2 * vct(0)  'X座標
        Result(1) = CntY + L / 2 * vct(1)  'Y座標
        Result(2) = CntX + L / 2 * vct(0) * -1 'X座標
        Result(3) = CntY + L / 2 * vct(1) * -1 'Y座標

        Return Result

    End Function

    '!垂直線の起点を点に
    Public Function NormalPntToSegLine(
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Double()
        ' Foot of the perpendicular from (pX1, pY1) onto the infinite line through the two points:
        ' the right normal is added to the point to get a second point, so the pair spans a
        ' perpendicular line, and LineIntSec intersects the two lines.
        Dim i As Integer
        Dim NewXX1, NewYY1, vctX, vctY As Double
        Dim Result(3) As Double
        Dim Result2(1) As Double
        ' Example: point (3, 4) and line (0, 0)–(10, 0) give the normal (0, −10) and the second
        ' point (3, −6), and LineIntSec takes its branch for a vertical second line, giving (3,
        ' 0).
        vctX = NormalVectorRC(AxisToVectorC(X1, Y1, X2, Y2)).amtX
        vctY = NormalVectorRC(AxisToVectorC(X1, Y1, X2, Y2)).amtY
        NewXX1 = pX1 + vctX
        NewYY1 = pY1 + vctY

        '交点取得
        i = 0
        For Each objX As Double In LineIntSec(
            X1, Y1, X2, Y2, pX1, pY1, NewXX1, NewYY1)

            Result(i) = objX
            i = i + 1
        Next

        ' LineIntSec returns four values, the intersection twice, so only the first pair is passed
        ' on.
        Result2(0) = Result(0)
        Result2(1) = Result(1)

        Return Result2

    End Function


    '!垂直線の起点を点に生成オブジェクト
    Public Function NormalPntToSegLineC(
        ByVal pX1 As Double, 'X3座標
        ByVal pY1 As Double, 'Y3座標
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double 'Y2座標
    ) As PointType
        ' PointType form of NormalPntToSegLine; LineIntSecC is evaluated separately for x and y
        ' with the same arguments, so both come from one intersection.
        Dim NewXX1, NewYY1, vctX, vctY As Double
        NormalPntToSegLineC = New PointType

        vctX = NormalVectorRC(AxisToVectorC(X1, Y1, X2, Y2)).amtX
        vctY = NormalVectorRC(AxisToVectorC(X1, Y1, X2, Y2)).amtY

        NewXX1 = pX1 + vctX
        NewYY1 = pY1 + vctY

        '交点取得
        NormalPntToSegLineC.ptX = LineIntSecC(
            X1, Y1, X2, Y2, pX1, pY1, NewXX1, NewYY1).ptX

        NormalPntToSegLineC.ptY = LineIntSecC(
            X1, Y1, X2, Y2, pX1, pY1, NewXX1, NewYY1).ptY


    End Function

    'ベクトル距離
    Public Function LineSegDst(
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Double
        ' Distance from (pX1, pY1) to the infinite line through the endpoints, as |cross| /
        ' length: point (3, 4) and (0, 0)–(10, 0) give cross 40 and distance 4. A point beyond the
        ' ends such as (20, 4) also gives 4, which is why JdgLineSegPoint adds endpoint-distance
        ' checks.
        Dim SegLen, len, cross As Double


        SegLen = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)

        'もし点p1とp2が一致している場合の処理を追記
        If SegLen <= 0.0001 Then
            ' A segment shorter than 0.0001 is treated as the single point (X1, Y1), so the
            ' division below never sees a near-zero length.
            len = Math.Sqrt((pX1 - X1) ^ 2 + (pY1 - Y1) ^ 2)
            Return len
        End If


        ' The point is passed as the shared origin of both vectors, so the cross product is twice
        ' the area of the triangle point–P1–P2.
        cross = CrossProduct(pX1, pY1, X1, Y1, X2, Y2)


        len = Math.Abs(cross) / SegLen

        Return len

    End Function


    '面積を閉区間の点座標群で求める関数（数値で偏った場合に対応」
    Public Function AreaCalC(
        ByVal stLine As LineType2,  'bound構造体
        ByVal PointNm As Integer    'PointNm
) As Double
        ' Signed polygon area by the shoelace sum of x(i) · (y(i+1) − y(i−1)) / 2 over the start
        ' points X1 and Y1 of indices 0 to PointNm; end points are ignored. Counterclockwise order
        ' with y up gives a positive value: square (0,0),(1,0),(1,1),(0,1) with PointNm 3 sums 0 +
        ' 1 + 1 + 0 and returns 1.
        Dim x1, y1, y2 As Double
        Dim area As Double
        Dim P As Integer

        area = 0
        P = PointNm


        For i As Integer = 0 To P
            ' Index 0 takes its predecessor from the last index and the last index takes its
            ' successor from 0, which closes the ring; PointNm must not exceed the arrays' upper
            ' bound, and with PointNm 0 this branch still reads index 1.
            If i = 0 Then   '最初
                x1 = stLine.X1(i)
                y1 = stLine.Y1(P)
                y2 = stLine.Y1(i + 1)
            ElseIf i < P Then
                x1 = stLine.X1(i)
                y1 = stLine.Y1(i - 1)
                y2 = stLine.Y1(i + 1)
            Else            '最後
                x1 = stLine.X1(P)
                y1 = stLine.Y1(P - 1)
                y2 = stLine.Y1(0)
            End If
            ' Each term adds x(i) times the rise from the previous vertex to the next one.
            area = area + (x1 * (y2 - y1))
        Next

        Return area / 2
    End Function

    '面積を閉区間の点座標群で求める関数（数値で偏った場合に対応」
    Public Function AreaCal() As Double
        ' Same shoelace sum over the Shared boundary arrays, so LineBoundary must have been called
        ' and BoundNm must be at least 1, or the reads of index 1 and P − 1 go out of range.
        Dim x1, y1, y2 As Double
        Dim area As Double
        Dim P, S As Integer
        ' This local stLine hides the instance field of the same name inside AreaCal, so the field
        ' is neither read nor changed here.
        Dim stLine As New LineType2(BoundNm)
        For S = 0 To BoundNm
            stLine.X1(S) = stLineX1(S)
            stLine.Y1(S) = stLineY1(S)
            stLine.X2(S) = stLineX2(S)
            stLine.Y2(S) = stLineY2(S)
        Next S

        area = 0
        P = BoundNm


        For S = 0 To P
            If S = 0 Then   '最初
                x1 = stLine.X1(S)
                y1 = stLine.Y1(P)
                y2 = stLine.Y1(S + 1)
            ElseIf S < P Then
                x1 = stLine.X1(S)
                y1 = stLine.Y1(S - 1)
                y2 = stLine.Y1(S + 1)
            Else            '最後
                x1 = stLine.X1(P)
                y1 = stLine.Y1(P - 1)
                y2 = stLine.Y1(0)
            End If
            area = area + (x1 * (y2 - y1))
        Next

        Return area / 2
    End Function

    '原点から座標へのアングル
    Public Function SegAngfrmOrgn(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Double
        ' Direction of the vector from (X1, Y1) to (X2, Y2) as an angle in [0, 2π) with y up:
        ' right 0, up π/2, left π, down 3π/2. Coincident points fall into the vertical branch and
        ' return 3π/2.
        Dim pi, x, y As Double

        pi = Math.Atan(1) * 4
        x = X2 - X1
        y = Y2 - Y1

        ' 除算回避のため分割
        Dim Result As Double
        Result = 0.0
        ' Vertical vectors are settled here so y / x below never divides by zero.
        If Math.Abs(x) = 0.0 Then
            If y > 0.0 Then Result = pi * 0.5 Else Result = pi * 1.5
        ElseIf Math.Abs(y) = 0.0 Then
            If x > 0.0 Then Result = 0.0 Else Result = pi
        Else
            ' The absolute arctangent is the reference angle in 0 to π/2 and the branches place it
            ' in its quadrant: (−1, 1) gives π − π/4 = 3π/4, (1, −1) gives 2π − π/4 = 7π/4, and
            ' (−1, −1) gives π/4 + π = 5π/4.
            Result = Math.Abs(Math.Atan(y / x))
            If x < 0.0 And y >= 0.0 Then
                Result = pi - Result
            ElseIf x >= 0.0 And y < 0.0 Then
                Result = 2.0 * pi - Result
            ElseIf x < 0.0 And y < 0.0 Then
                Result = Result + pi
            End If

        End If

        Return Result

    End Function


    '原点からベクトルへのアングル生成オブジェクト
    Public Function VctAngfrmOrgnC(
        ByVal Vct As VectorType
    ) As Double
        ' Same angle computation applied to a VectorType; a zero vector returns 3π/2, as in
        ' SegAngfrmOrgn.
        Dim pi, x, y As Double

        pi = Math.Atan(1) * 4
        x = Vct.amtX
        y = Vct.amtY

        ' 除算回避のため分割
        Dim Result As Double
        Result = 0.0
        If Math.Abs(x) = 0.0 Then
            If y > 0.0 Then Result = pi * 0.5 Else Result = pi * 1.5
        ElseIf Math.Abs(y) = 0.0 Then
            If x > 0.0 Then Result = 0.0 Else Result = pi
        Else
            Result = Math.Abs(Math.Atan(y / x))
            If x < 0.0 And y >= 0.0 Then
                Result = pi - Result
            ElseIf x >= 0.0 And y < 0.0 Then
                Result = 2.0 * pi - Result
            ElseIf x < 0.0 And y < 0.0 Then
                Result = Result + pi
            End If

        End If

        Return Result

    End Function



    '値の低い順に並べる
    Public Function RowChngLine(
    ByVal Val As Double()
) As Double()
        ' Returns a new array in ascending order by repeatedly selecting the smallest unused
        ' index; the input array is not modified, and an empty array gives an empty result. (3, 1,
        ' 2) picks index 1, then 2, then 0, giving (1, 2, 3).
        Dim i, j, minj As Integer
        Dim min, minv As Double
        Dim Dimen As Integer
        'フィルタ
        Dim Result As Double()
        ' Indices already copied to Result; List.Contains is a linear search, so the whole sort
        ' costs on the order of n³ comparisons.
        Dim lstChk As New List(Of Integer)

        Dimen = Val.Count - 1
        ReDim Result(Dimen)

        '小さい順にデータを入れていく
        For i = 0 To Dimen
            ' Each pass starts from Double.MaxValue, and the strict < keeps the lowest index among
            ' equal values, so duplicates are emitted once per occurrence.
            min = Double.MaxValue
            'チェックリストにないデータを調べる
            For j = 0 To Dimen
                'チェックリストにあったら、なにもしない
                If lstChk.Contains(j) Then
                Else
                    '最小値を求める
                    If Val(j) < min Then
                        min = Val(j)
                        minv = Val(j)
                        minj = j
                    Else
                    End If
                End If
            Next
            ' Marks the chosen index so later passes skip it.
            lstChk.Add(minj)
            Result(i) = minv
        Next

        lstChk.Clear()

        Return Result
    End Function

    '!直線交点ありなら真
    Public Function JdgLineIntSec(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Parametric segment test: with the crossing at P1 + ka·(P2 − P1) = P3 + kb·(P4 − P3), ka
        ' and kb follow from Cramer's rule with the cross product of the two directions as
        ' denominator. (0,0)–(2,2) against (0,2)–(2,0) gives denominator −8, ka = kb = 0.5, and
        ' True.
        Dim Result As Boolean = False
        Dim ka, kb As Double


        ' A segment shorter than 0.0001 on both axes counts as a point and returns False.
        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
            Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
            Result = False
        ElseIf Math.Abs((X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3)) < 0.0001 Then '平行不等なし
            ' A cross product under 0.0001 counts as parallel, which includes collinear
            ' overlapping segments; the threshold is absolute, so two perpendicular segments of
            ' length 0.005 also land here.
            Result = False
        Else
            '同一直線でないなら次の計算を実施
            ka = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
            kb = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

            ' The open bands 0.000001 to 0.999999 for ka and 0.0001 to 0.999999 for kb reject
            ' crossings at or very near an endpoint, so segments that only meet at a shared vertex
            ' return False.
            If 0.000001 < ka And ka < 0.999999 And 0.0001 < kb And kb < 0.999999 Then
                Result = True
            End If
        End If

        Return Result
    End Function

    '!直線交点ありなら真（辺を含む）
    Public Function JdgLineIntSecS(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Same parametric test as JdgLineIntSec with exact bounds: only a denominator of exactly 0
        ' counts as parallel, and ka and kb must lie strictly between 0 and 1, so a touch at an
        ' endpoint returns False; JdgPntInPoly and JdgPntInPoly2 count crossings with it.
        Dim Result As Boolean = False
        Dim ka, kb As Double


        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
            Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
            Result = False
        ElseIf (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then '平行なし
            Result = False
        Else
            '同一直線でないなら次の計算を実施
            ka = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
            kb = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

            If 0 < ka And ka < 1 And 0 < kb And kb < 1 Then
                Result = True
            End If
        End If

        Return Result
    End Function

    '!直線交点ありなら真_2
    Public Function JdgLineIntSec2(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Decides whether two segments touch, counting shared endpoints and crossings slightly
        ' past an end. Endpoints within 0.0001 of each other return True before the
        ' degenerate-segment test, so a shared vertex counts even if one segment is a point.
        Dim Result As Boolean = False
        Dim ka1, kb1, ka2, kb2, ka3, kb3, ka4, kb4 As Double

        If (Math.Abs(X1 - X3) < 0.0001 And Math.Abs(Y1 - Y3) < 0.0001) Or (
            Math.Abs(X1 - X4) < 0.0001 And Math.Abs(Y1 - Y4) < 0.0001) Or (
            Math.Abs(X2 - X3) < 0.0001 And Math.Abs(Y2 - Y3) < 0.0001) Or (
            Math.Abs(X2 - X4) < 0.0001 And Math.Abs(Y2 - Y4) < 0.0001) Then
            Result = True
        ElseIf (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
            Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
            Result = False
        Else
            '同一直線でないなら次の計算を実施
            '側１
            If Not (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then  '平行なし
                ' Side 1 is the plain parametric solution; if its denominator is exactly 0, ka1
                ' and kb1 stay 0 and fail the strict 0 < k tests below.
                ka1 = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

                kb1 = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                    (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
            End If

            '側２
            If Not (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3) = 0 Then  '平行なし
                ' Sides 2 to 4 reverse one or both segments, which turns a parameter t into 1 − t:
                ' side 2 reverses P1P2, side 3 both, side 4 P3P4.
                ka2 = ((Y4 - Y3) * (X3 - X2) - (X4 - X3) * (Y3 - Y2)) / (
                (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                kb2 = ((Y1 - Y2) * (X3 - X2) - (X1 - X2) * (Y3 - Y2)) / (
                    (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
            End If

            '側３
            If Not (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4) = 0 Then  '平行なし
                ka3 = ((Y3 - Y4) * (X4 - X2) - (X3 - X4) * (Y4 - Y2)) / (
                (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                kb3 = ((Y1 - Y2) * (X4 - X2) - (X1 - X2) * (Y4 - Y2)) / (
                    (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
            End If

            '側４
            If Not (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4) = 0 Then  '平行なし
                ka4 = ((Y3 - Y4) * (X4 - X1) - (X3 - X4) * (Y4 - Y1)) / (
                    (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
                kb4 = ((Y2 - Y1) * (X4 - X1) - (X2 - X1) * (Y4 - Y1)) / (
                    (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
            End If

            ' Each side accepts 0 < k < 1.0001, and together the four orderings accept a crossing
            ' up to 0.0001 of a segment's length past either end of either segment; (0,0)–(1,0)
            ' against (1.00005, −1)–(1.00005, 1) returns True.
            If (0 < ka1 And ka1 < 1.0001 And 0 < kb1 And kb1 < 1.0001) Or (
           0 < ka2 And ka2 < 1.0001 And 0 < kb2 And kb2 < 1.0001) Or (
           0 < ka3 And ka3 < 1.0001 And 0 < kb3 And kb3 < 1.0001) Or (
           0 < ka4 And ka4 < 1.0001 And 0 < kb4 And kb4 < 1.0001) Then
                Result = True
            End If
        End If

        Return Result
    End Function

    '!直線交点ありなら真_2
    Public Function JdgLineIntSec2S(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Shared endpoints within 0.0001 return True; otherwise this is the strict interior test
        ' of JdgLineIntSecS with exact parallel detection.
        Dim Result As Boolean = False
        Dim ka, kb As Double

        If (Math.Abs(X1 - X3) < 0.0001 And Math.Abs(Y1 - Y3) < 0.0001) Or (
            Math.Abs(X1 - X4) < 0.0001 And Math.Abs(Y1 - Y4) < 0.0001) Or (
            Math.Abs(X2 - X3) < 0.0001 And Math.Abs(Y2 - Y3) < 0.0001) Or (
            Math.Abs(X2 - X4) < 0.0001 And Math.Abs(Y2 - Y4) < 0.0001) Then
            Result = True
        ElseIf (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
            Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
            Result = False
        Else
            '同一直線でないなら次の計算を実施
            If (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then   '平行なし
                Result = False
            Else


                ka = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                    (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
                kb = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                    (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

                If 0 < ka And ka < 1 And 0 < kb And kb < 1 Then
                    Result = True
                End If
            End If
        End If

        Return Result
    End Function


    '!直線交点ありなら真_2
    Public Function JdgLineIntSec2L(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double, ByVal X4 As Double, ByVal Y4 As Double
    ) As Boolean

        ' Same as JdgLineIntSec2, but endpoints within 0.1 on both axes count as shared and
        ' segments under 0.1 as points; the parameter band stays at 1.0001.
        Dim Result As Boolean = False
        Dim ka1, kb1, ka2, kb2, ka3, kb3, ka4, kb4 As Double

        ' Because this check runs first, endpoints 0.05 apart make the result True even when the
        ' segments point away from each other.
        If (Math.Abs(X1 - X3) < 0.1 And Math.Abs(Y1 - Y3) < 0.1) Or (
            Math.Abs(X1 - X4) < 0.1 And Math.Abs(Y1 - Y4) < 0.1) Or (
            Math.Abs(X2 - X3) < 0.1 And Math.Abs(Y2 - Y3) < 0.1) Or (
            Math.Abs(X2 - X4) < 0.1 And Math.Abs(Y2 - Y4) < 0.1) Then
            Result = True
        ElseIf (Math.Abs(X2 - X1) < 0.1 And Math.Abs(Y2 - Y1) < 0.1) Or (
            Math.Abs(X4 - X3) < 0.1 And Math.Abs(Y4 - Y3) < 0.1) Then
            Result = False
        Else
            '同一直線でないなら次の計算を実施
            '側１
            If Not (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then  '平行なし
                ka1 = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

                kb1 = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                    (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
            End If

            '側２
            If Not (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3) = 0 Then  '平行なし
                ka2 = ((Y4 - Y3) * (X3 - X2) - (X4 - X3) * (Y3 - Y2)) / (
                (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                kb2 = ((Y1 - Y2) * (X3 - X2) - (X1 - X2) * (Y3 - Y2)) / (
                    (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
            End If


            '側３
            If Not (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4) = 0 Then  '平行なし
                ka3 = ((Y3 - Y4) * (X4 - X2) - (X3 - X4) * (Y4 - Y2)) / (
                (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                kb3 = ((Y1 - Y2) * (X4 - X2) - (X1 - X2) * (Y4 - Y2)) / (
                    (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
            End If

            '側４
            If Not (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4) = 0 Then  '平行なし
                ka4 = ((Y3 - Y4) * (X4 - X1) - (X3 - X4) * (Y4 - Y1)) / (
                (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))

                kb4 = ((Y2 - Y1) * (X4 - X1) - (X2 - X1) * (Y4 - Y1)) / (
                (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
            End If

            If (0 < ka1 And ka1 < 1.0001 And 0 < kb1 And kb1 < 1.0001) Or (
           0 < ka2 And ka2 < 1.0001 And 0 < kb2 And kb2 < 1.0001) Or (
           0 < ka3 And ka3 < 1.0001 And 0 < kb3 And kb3 < 1.0001) Or (
           0 < ka4 And ka4 < 1.0001 And 0 < kb4 And kb4 < 1.0001) Then
                Result = True
            End If
        End If


        Return Result
    End Function


    '!直線交点ありなら真（流用）
    Public Function JdgLineIntSec3(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Looser touch test built in stages: a distance filter, shared endpoints, collinear
        ' pieces, and finally the four-orientation test of JdgLineIntSec2, all with 0.0001
        ' tolerances.
        Dim Result As Boolean = False
        Dim ka1, kb1, ka2, kb2, ka3, kb3, ka4, kb4 As Double

        Dim a1, b1, a2, b2 As Double
        Dim d1, d2, d3, d4, d5, d6, dd As Double


        ' d1 and d2 are the segment lengths and d3 to d6 the four endpoint-to-endpoint distances.
        d1 = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        d2 = Math.Sqrt((X4 - X3) ^ 2 + (Y4 - Y3) ^ 2)
        dd = d1 + d2
        d3 = Math.Sqrt((X3 - X1) ^ 2 + (Y3 - Y1) ^ 2)
        d4 = Math.Sqrt((X4 - X1) ^ 2 + (Y4 - Y1) ^ 2)
        d5 = Math.Sqrt((X3 - X2) ^ 2 + (Y3 - Y2) ^ 2)
        d6 = Math.Sqrt((X4 - X2) ^ 2 + (Y4 - Y2) ^ 2)
        ' If two segments touch, every pair of their endpoints is at most d1 + d2 apart, so a
        ' larger distance returns False; for collinear segments the farthest pair is d1 + d2 + gap
        ' apart, so only touching or overlapping collinear pieces pass. (0,0)–(1,0) and
        ' (5,0)–(6,0) have dd 2 and d4 6.
        If d3 > dd Or d4 > dd Or d5 > dd Or d6 > dd Then
            Result = False
        Else

            ' Endpoints within 0.0001 return True before the degenerate test.
            If (Math.Abs(X1 - X3) < 0.0001 And Math.Abs(Y1 - Y3) < 0.0001) Or (
                Math.Abs(X1 - X4) < 0.0001 And Math.Abs(Y1 - Y4) < 0.0001) Or (
                Math.Abs(X2 - X3) < 0.0001 And Math.Abs(Y2 - Y3) < 0.0001) Or (
                Math.Abs(X2 - X4) < 0.0001 And Math.Abs(Y2 - Y4) < 0.0001) Then
                Result = True
            ElseIf (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
                Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
                Result = False
            Else
                ' Two near-vertical segments on the same x, or two near-horizontal ones on the
                ' same y, return True; the distance filter has already rejected such pieces with a
                ' gap between them.
                If Math.Abs(X2 - X1) < 0.0001 And Math.Abs(X4 - X3) < 0.0001 And Math.Abs(X3 - X1) < 0.0001 Then
                    Result = True
                ElseIf Math.Abs(Y2 - Y1) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001 And Math.Abs(Y3 - Y1) < 0.0001 Then
                    Result = True
                Else

                    '2線が平行状態
                    If Math.Abs((X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3)) < 0.0001 Then
                        ' Near-parallel lines are compared by their y-intercepts b = y − a·x;
                        ' equal intercepts mean one line, and the method returns at once.
                        a1 = (Y2 - Y1) / (X2 - X1)
                        a2 = (Y4 - Y3) / (X4 - X3)
                        b1 = Y1 - a1 * X1
                        b2 = Y3 - a2 * X3
                        If Math.Abs(b1 - b2) < 0.0001 Then
                            Result = True
                            Return Result
                        End If
                    End If

                    '同一直線でないなら次の計算を実施

                    '側１
                    If Not (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then  '平行なし
                        ' From here the logic matches JdgLineIntSec2.
                        ka1 = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                            (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

                        kb1 = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                            (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
                    End If
                    '側２
                    If Not (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3) = 0 Then  '平行なし
                        ka2 = ((Y4 - Y3) * (X3 - X2) - (X4 - X3) * (Y3 - Y2)) / (
                        (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                        kb2 = ((Y1 - Y2) * (X3 - X2) - (X1 - X2) * (Y3 - Y2)) / (
                            (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                    End If
                    '側3
                    If Not (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4) = 0 Then  '平行なし
                        ka3 = ((Y3 - Y4) * (X4 - X2) - (X3 - X4) * (Y4 - Y2)) / (
                        (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                        kb3 = ((Y1 - Y2) * (X4 - X2) - (X1 - X2) * (Y4 - Y2)) / (
                            (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                    End If
                    '側4
                    If Not (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4) = 0 Then  '平行なし
                        ka4 = ((Y3 - Y4) * (X4 - X1) - (X3 - X4) * (Y4 - Y1)) / (
                        (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
                        kb4 = ((Y2 - Y1) * (X4 - X1) - (X2 - X1) * (Y4 - Y1)) / (
                            (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
                    End If

                    ' Same union of four bands as in JdgLineIntSec2, accepting crossings up to
                    ' 0.0001 of a length past either end.
                    If (0 < ka1 And ka1 < 1.0001 And 0 < kb1 And kb1 < 1.0001) Or (
                      0 < ka2 And ka2 < 1.0001 And 0 < kb2 And kb2 < 1.0001) Or (
                      0 < ka3 And ka3 < 1.0001 And 0 < kb3 And kb3 < 1.0001) Or (
                      0 < ka4 And ka4 < 1.0001 And 0 < kb4 And kb4 < 1.0001) Then '最後の条件
                        Result = True
                    Else
                    End If
                End If
            End If
        End If

        Return Result
    End Function

    '!直線交点ありなら真（流用）
    Public Function JdgLineIntSec3L(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Same stages as JdgLineIntSec3 with 0.01 in place of 0.0001 for coincidence, degeneracy,
        ' axis alignment and intercepts, and a parameter band up to 1.01, so crossings up to 1% of
        ' a segment's length past an end count.
        Dim Result As Boolean = False
        Dim ka1, kb1, ka2, kb2, ka3, kb3, ka4, kb4 As Double

        Dim a1, b1, a2, b2 As Double
        Dim d1, d2, d3, d4, d5, d6, dd As Double


        d1 = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        d2 = Math.Sqrt((X4 - X3) ^ 2 + (Y4 - Y3) ^ 2)
        dd = d1 + d2
        d3 = Math.Sqrt((X3 - X1) ^ 2 + (Y3 - Y1) ^ 2)
        d4 = Math.Sqrt((X4 - X1) ^ 2 + (Y4 - Y1) ^ 2)
        d5 = Math.Sqrt((X3 - X2) ^ 2 + (Y3 - Y2) ^ 2)
        d6 = Math.Sqrt((X4 - X2) ^ 2 + (Y4 - Y2) ^ 2)
        If d3 > dd Or d4 > dd Or d5 > dd Or d6 > dd Then
            Result = False
        Else

            If (Math.Abs(X1 - X3) < 0.01 And Math.Abs(Y1 - Y3) < 0.01) Or (
                Math.Abs(X1 - X4) < 0.01 And Math.Abs(Y1 - Y4) < 0.01) Or (
                Math.Abs(X2 - X3) < 0.01 And Math.Abs(Y2 - Y3) < 0.01) Or (
                Math.Abs(X2 - X4) < 0.01 And Math.Abs(Y2 - Y4) < 0.01) Then
                Result = True
            ElseIf (Math.Abs(X2 - X1) < 0.01 And Math.Abs(Y2 - Y1) < 0.01) Or (
                Math.Abs(X4 - X3) < 0.01 And Math.Abs(Y4 - Y3) < 0.01) Then
                Result = False
            Else
                If Math.Abs(X2 - X1) < 0.01 And Math.Abs(X4 - X3) < 0.01 And Math.Abs(X3 - X1) < 0.01 Then
                    Result = True
                ElseIf Math.Abs(Y2 - Y1) < 0.01 And Math.Abs(Y4 - Y3) < 0.01 And Math.Abs(Y3 - Y1) < 0.01 Then
                    Result = True
                Else

                    '2線が平行状態
                    If Math.Abs((X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3)) < 0.01 Then
                        a1 = (Y2 - Y1) / (X2 - X1)
                        a2 = (Y4 - Y3) / (X4 - X3)
                        b1 = Y1 - a1 * X1
                        b2 = Y3 - a2 * X3
                        If Math.Abs(b1 - b2) < 0.01 Then
                            Result = True
                            Return Result
                        End If
                    End If

                    '同一直線でないなら次の計算を実施

                    '側１
                    If Not (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3) = 0 Then  '平行なし
                        ka1 = ((Y4 - Y3) * (X3 - X1) - (X4 - X3) * (Y3 - Y1)) / (
                            (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))

                        kb1 = ((Y2 - Y1) * (X3 - X1) - (X2 - X1) * (Y3 - Y1)) / (
                            (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3))
                    End If
                    '側２
                    If Not (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3) = 0 Then  '平行なし
                        ka2 = ((Y4 - Y3) * (X3 - X2) - (X4 - X3) * (Y3 - Y2)) / (
                        (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                        kb2 = ((Y1 - Y2) * (X3 - X2) - (X1 - X2) * (Y3 - Y2)) / (
                            (X1 - X2) * (Y4 - Y3) - (Y1 - Y2) * (X4 - X3))
                    End If
                    '側3
                    If Not (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4) = 0 Then  '平行なし
                        ka3 = ((Y3 - Y4) * (X4 - X2) - (X3 - X4) * (Y4 - Y2)) / (
                        (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                        kb3 = ((Y1 - Y2) * (X4 - X2) - (X1 - X2) * (Y4 - Y2)) / (
                            (X1 - X2) * (Y3 - Y4) - (Y1 - Y2) * (X3 - X4))
                    End If
                    '側4
                    If Not (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4) = 0 Then  '平行なし
                        ka4 = ((Y3 - Y4) * (X4 - X1) - (X3 - X4) * (Y4 - Y1)) / (
                        (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
                        kb4 = ((Y2 - Y1) * (X4 - X1) - (X2 - X1) * (Y4 - Y1)) / (
                            (X2 - X1) * (Y3 - Y4) - (Y2 - Y1) * (X3 - X4))
                    End If

                    If (0 < ka1 And ka1 < 1.01 And 0 < kb1 And kb1 < 1.01) Or (
                      0 < ka2 And ka2 < 1.01 And 0 < kb2 And kb2 < 1.01) Or (
                      0 < ka3 And ka3 < 1.01 And 0 < kb3 And kb3 < 1.01) Or (
                      0 < ka4 And ka4 < 1.01 And 0 < kb4 And kb4 < 1.01) Then '最後の条件
                        Result = True
                    Else
                    End If
                End If
            End If
        End If

        Return Result
    End Function

    '!2線が重なるならTrue（流用）
    Public Function JdgLineHolizon(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' True when both segments lie on one infinite line: both near-vertical with X3 within
        ' 0.0001 of X1, or a cross product under 0.0001 with matching y-intercepts. Positions
        ' along that line are not compared, so (0,0)–(1,1) and (5,5)–(6,6) return True; a segment
        ' shorter than 0.0001 on both axes returns False.
        Dim Result As Boolean = False
        Dim a1, b1, a2, b2 As Double

        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Or (
            Math.Abs(X4 - X3) < 0.0001 And Math.Abs(Y4 - Y3) < 0.0001) Then
            Result = False
        Else
            ' Only the x of P3 is compared with P1, since both segments are already near-vertical.
            If Math.Abs(X2 - X1) < 0.0001 And Math.Abs(X4 - X3) < 0.0001 And Math.Abs(X3 - X1) < 0.0001 Then
                Result = True
            ElseIf Math.Abs((X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3)) < 0.0001 Then '2線が平行状態
                ' For the example pair the slopes are a1 = a2 = 1 and the intercepts b1 = b2 = 0.
                a1 = (Y2 - Y1) / (X2 - X1)
                a2 = (Y4 - Y3) / (X4 - X3)
                b1 = Y1 - a1 * X1
                b2 = Y3 - a2 * X3
                If Math.Abs(b1 - b2) < 0.0001 Then
                    Result = True
                End If
            End If
        End If

        Return Result
    End Function

    '!線分上に点があるならTrue
    Public Function JdgLineSegPoint(
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Boolean

        ' Point-on-segment test with an absolute tolerance of 1 unit: the distance to the line
        ' through the segment must be under 1 and the distance to each end under the length plus
        ' 1. For (0,0)–(10,0), (5, 0.5) and (10.5, 0) return True, while (12, 0) is 12 from (0, 0)
        ' and returns False.
        Dim Result As Boolean = False
        Dim LL, ab1, ab2 As Double
        'もし点p1とp2が一致している場合の処理を追記
        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Then
            ' A segment under 0.0001 on both axes has no direction, so the method leaves here;
            ' Exit Function returns the current Result, False.
            Result = False
            Exit Function
        End If

        Result = False

        '有限線分上に点Pがあると点pは線分上にある
        'https://tests.pelican.jp/quiz.php?p=pmath_0107
        LL = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)
        ' ab1 and ab2 are the distances from the point to P1 and P2; together with the line
        ' distance they confine the point to a band around the segment.
        ab1 = Math.Sqrt((X1 - pX1) ^ 2 + (Y1 - pY1) ^ 2)
        ab2 = Math.Sqrt((X2 - pX1) ^ 2 + (Y2 - pY1) ^ 2)

        ' The tolerances are in coordinate units, not relative to the segment length, so on short
        ' segments they dominate.
        If LineSegDst(
            pX1, pY1, X1, Y1, X2, Y2) < 1 And ab1 < LL + 1 And ab2 < LL + 1 Then
            Result = True
        End If

        Return Result
    End Function

    '!端点を除く線分上に点があるならTrue
    Public Function JdgLineSegPointN(
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Boolean

        ' Same band test as JdgLineSegPoint, but the distance to each end must be under the length
        ' minus 1, rejecting points within about 1 unit of an end: for (0,0)–(10,0), (5, 0) is
        ' True and (0.5, 0) is False because 9.5 is not under 9. Segments of length 2 or less
        ' always return False, since one end distance is at least half the length.
        Dim Result As Boolean = False
        Dim LL, ab1, ab2 As Double
        'もし点p1とp2が一致している場合の処理を追記
        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Then
            Result = False
            Exit Function
        End If

        Result = False

        '有限線分上に点Pがあると点pは線分上にある
        'https://tests.pelican.jp/quiz.php?p=pmath_0107
        LL = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)
        ab1 = Math.Sqrt((X1 - pX1) ^ 2 + (Y1 - pY1) ^ 2)
        ab2 = Math.Sqrt((X2 - pX1) ^ 2 + (Y2 - pY1) ^ 2)

        If LineSegDst(
            pX1, pY1, X1, Y1, X2, Y2) < 1 And ab1 < LL - 1 And ab2 < LL - 1 Then
            Result = True
        End If

        Return Result
    End Function

    '!線分上に対象点があるならTrue_2
    Public Function JdgLineSegPointL(
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double
    ) As Boolean

        ' Wider band for loose matching: distance to the line under 10 and each end distance at
        ' most the length plus 10.
        Dim Result As Boolean = False
        Dim LL, ab1, ab2 As Double
        'もし点p1とp2が一致している場合の処理を追記
        If (Math.Abs(X2 - X1) < 0.0001 And Math.Abs(Y2 - Y1) < 0.0001) Then
            Result = False
            Exit Function
        End If

        Result = False

        '有限線分上に点Pがあると点pは線分上にある
        'https://tests.pelican.jp/quiz.php?p=pmath_0107
        LL = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)
        ab1 = Math.Sqrt((X1 - pX1) ^ 2 + (Y1 - pY1) ^ 2)
        ab2 = Math.Sqrt((X2 - pX1) ^ 2 + (Y2 - pY1) ^ 2)

        If LineSegDst(
            pX1, pY1, X1, Y1, X2, Y2) < 10 And ab1 <= LL + 10 And ab2 <= LL + 10 Then
            Result = True
        End If

        Return Result
    End Function

    '!2線が重なるならTrue
    Public Function JdgLineIncruding(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Overlap test built from JdgLineHolizon and JdgLineSegPoint: the segments must share a
        ' line and at least one endpoint of either must lie within 1 unit of the other segment.
        ' Touching end to end counts, so (0,0)–(5,0) with (5,0)–(10,0) returns True.
        Dim Result As Boolean = False

        ' And and Or here evaluate every call, so all four JdgLineSegPoint checks run even after
        ' one succeeds.
        If JdgLineHolizon(
            X1, Y1, X2, Y2, X3, Y3, X4, Y4) And (
            JdgLineSegPoint(
                X3, Y3, X1, Y1, X2, Y2) Or JdgLineSegPoint(
                X4, Y4, X1, Y1, X2, Y2) Or JdgLineSegPoint(
                X1, Y1, X3, Y3, X4, Y4) Or JdgLineSegPoint(
                X2, Y2, X3, Y3, X4, Y4)) Then
            Result = True
        End If

        Return Result
    End Function
    '!2線が重なるならTrue_2   
    Public Function JdgLineIncrudingN(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean

        ' Stricter overlap: identical segments in either orientation return True; otherwise they
        ' must share a line and an endpoint of one must lie inside the other more than about 1
        ' unit from its ends. (0,0)–(5,0) with (5,0)–(10,0) returns False, since (5, 0) is 5 from
        ' (0, 0) and 5 is not under 4.
        Dim Result As Boolean = False


        ' The first two branches compare endpoints pairwise within 0.0001, so a reversed copy of a
        ' segment also matches.
        If Math.Abs(X3 - X1) < 0.0001 And Math.Abs(Y3 - Y1) < 0.0001 And (
            Math.Abs(X4 - X2) < 0.0001 And Math.Abs(Y4 - Y2) < 0.0001) Then
            Result = True
        ElseIf Math.Abs(X4 - X1) < 0.0001 And Math.Abs(Y4 - Y1) < 0.0001 And (
            Math.Abs(X3 - X2) < 0.0001 And Math.Abs(Y3 - Y2) < 0.0001) Then
            Result = True
        ElseIf JdgLineHolizon(
            X1, Y1, X2, Y2, X3, Y3, X4, Y4) And (
            JdgLineSegPointN(
                X3, Y3, X1, Y1, X2, Y2) Or JdgLineSegPointN(
                X4, Y4, X1, Y1, X2, Y2) Or JdgLineSegPointN(
                X1, Y1, X3, Y3, X4, Y4) Or JdgLineSegPointN(
                X2, Y2, X3, Y3, X4, Y4)) Then
            Result = True
        End If

        Return Result
    End Function

    '線の延長上に線があるならTrue
    Public Function JdgLineExtendEnd(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal pX1 As Double,
        ByVal pY1 As Double,
        ByVal pX2 As Double,
        ByVal pY2 As Double
    ) As Boolean

        ' True when the ray from (pX1, pY1) through (pX2, pY2) meets the segment (X1, Y1)–(X2,
        ' Y2), with a1 the parameter on the segment and b1 on the ray. Segment (0,−1)–(0,1) and a
        ' ray from (−5,0) through (−4,0) give denominator −2, a1 = 0.5, b1 = 5, and True at (0,
        ' 0).
        Dim Result As Boolean = False
        Dim a1, b1 As Double
        '2線が平行状態
        '2点一致状態
        If Math.Abs(X2 - X1) < 0.000001 And Math.Abs(Y2 - Y1) < 0.000001 Or (
            Math.Abs(pX2 - pX1) < 0.000001 And Math.Abs(pY2 - pY1) < 0.000001) Then
            a1 = 0
            b1 = 0
        End If
        ' Parallel or degenerate inputs make this denominator exactly 0, and a1 = b1 = 0 then
        ' fails the strict checks below, returning False.
        If (X2 - X1) * (pY2 - pY1) - (Y2 - Y1) * (pX2 - pX1) = 0 Then '平行なし
            a1 = 0
            b1 = 0
        Else

            '同一直線でないなら次の計算を実施
            a1 = ((pY2 - pY1) * (pX1 - X1) - (pX2 - pX1) * (pY1 - Y1)) / (
                (X2 - X1) * (pY2 - pY1) - (Y2 - Y1) * (pX2 - pX1))
            b1 = ((Y2 - Y1) * (pX1 - X1) - (X2 - X1) * (pY1 - Y1)) / (
                (X2 - X1) * (pY2 - pY1) - (Y2 - Y1) * (pX2 - pX1))
        End If

        ' a1 may exceed 1 by up to 0.0001, b1 has no upper limit, and b1 = 1 means the crossing is
        ' exactly at (pX2, pY2).
        If 0 < a1 And a1 < 1.0001 And b1 > 0 Then
            Result = True
        End If

        Return Result
    End Function

    '交点算出
    Public Function LineIntSec(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Double()
        ' Intersection of the infinite lines through P1P2 and P3P4, returned as (x, y, x, y),
        ' using slope–intercept forms, with vertical lines taken as x = constant.
        Dim a1, b1, c1, d1 As Double
        Dim Result(3) As Double

        ' 1点一致
        If Math.Abs(X2 - X3) < 0.000001 And
           Math.Abs(Y2 - Y3) < 0.000001 Then
            ' When P2 equals P3 within 1e-6 the shared vertex is returned directly, which is how
            ' consecutive polygon edges usually meet.
            Result(0) = X2
            Result(1) = Y2
            Result(2) = X3
            Result(3) = Y3
        Else
            ' 平行な線
            If Math.Abs(X4 - X3) < 0.00001 And
                  Math.Abs(X2 - X1) < 0.00001 Then
            ElseIf Math.Abs(Y4 - Y3) < 0.00001 And
                Math.Abs(Y2 - Y1) < 0.00001 Then
            Else
                '2点が重ならない
                If X2 - X1 = 0 And X4 - X3 <> 0 Then
                    ' P1P2 is exactly vertical: x is X1 and y is read off the second line at that
                    ' x.
                    c1 = (Y4 - Y3) / (X4 - X3)
                    ' The intercept is averaged over both endpoints, ((Y3 − c1·X3) + (Y4 − c1·X4))
                    ' / 2, so a small inconsistency between the two points is split evenly.
                    d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                    X2 = X1
                    X3 = X1
                    Y2 = c1 * X1 + d1
                    Y3 = c1 * X1 + d1
                ElseIf X4 - X3 = 0 And X2 - X1 <> 0 Then
                    ' Mirror case: P3P4 is exactly vertical, so x is X4 and y comes from the first
                    ' line.
                    a1 = (Y2 - Y1) / (X2 - X1)
                    b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                    X2 = X4
                    X3 = X4
                    Y2 = a1 * X3 + b1
                    Y3 = a1 * X3 + b1
                Else

                    If Math.Abs(Y4 - Y3) < 0.00001 And
                        Math.Abs(Y2 - Y1) < 0.00001 Then
                    Else

                        ' General case: a1, b1 and c1, d1 are the slope and averaged intercept of
                        ' each line.
                        a1 = (Y2 - Y1) / (X2 - X1)
                        b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                        c1 = (Y4 - Y3) / (X4 - X3)
                        d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                        '傾き0で交差している

                        If Math.Abs(a1 - c1) > 0 Then
                            ' Solving a1·x + b1 = c1·x + d1 gives x = (d1 − b1) / (a1 − c1), and y
                            ' = (a1·d1 − c1·b1) / (a1 − c1) is a1·x + b1 rewritten; (0,0)–(2,2)
                            ' with (0,2)–(2,0) has a1 = 1, b1 = 0, c1 = −1, d1 = 2 and gives (1,
                            ' 1).
                            X2 = (d1 - b1) / (a1 - c1)
                            X3 = (d1 - b1) / (a1 - c1)
                            Y2 = (a1 * d1 - c1 * b1) / (a1 - c1)
                            Y3 = (a1 * d1 - c1 * b1) / (a1 - c1)
                        End If
                    End If
                End If
            End If

            ' If no branch computed an intersection, as for two near-vertical or two
            ' near-horizontal lines or exactly equal slopes, X2, Y2, X3 and Y3 still hold the
            ' inputs, so the result is P2 followed by P3.
            Result(0) = X2
            Result(1) = Y2
            Result(2) = X3
            Result(3) = Y3

        End If

        Return Result

    End Function

    '交点算出生成オブジェクト
    Public Function LineIntSecC(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal X3 As Double, 'X3座標
        ByVal Y3 As Double, 'Y3座標
        ByVal X4 As Double, 'X4座標
        ByVal Y4 As Double 'Y4座標
    ) As PointType
        ' PointType form of LineIntSec returning the single point; the same branches apply, so
        ' parallel inputs return P2.
        Dim a1, b1, c1, d1 As Double

        LineIntSecC = New PointType


        ' 1点一致
        If Math.Abs(X2 - X3) < 0.000001 And
           Math.Abs(Y2 - Y3) < 0.000001 Then
            ' Shared-vertex shortcut, as in LineIntSec.
            LineIntSecC.ptX = X2
            LineIntSecC.ptY = Y2
        Else
            ' 平行な線
            If Math.Abs(X4 - X3) < 0.00001 And
                  Math.Abs(X2 - X1) < 0.00001 Then
            ElseIf Math.Abs(Y4 - Y3) < 0.00001 And
                Math.Abs(Y2 - Y1) < 0.00001 Then
            Else
                '2点が重ならない
                If X2 - X1 = 0 And X4 - X3 <> 0 Then
                    c1 = (Y4 - Y3) / (X4 - X3)
                    d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                    X2 = X1
                    X3 = X1
                    Y2 = c1 * X1 + d1
                    Y3 = c1 * X1 + d1
                ElseIf X4 - X3 = 0 And X2 - X1 <> 0 Then
                    a1 = (Y2 - Y1) / (X2 - X1)
                    b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                    X2 = X4
                    X3 = X4
                    Y2 = a1 * X3 + b1
                    Y3 = a1 * X3 + b1
                Else

                    If Math.Abs(Y4 - Y3) < 0.00001 And
                        Math.Abs(Y2 - Y1) < 0.00001 Then
                    Else

                        a1 = (Y2 - Y1) / (X2 - X1)
                        b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                        c1 = (Y4 - Y3) / (X4 - X3)
                        d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                        '傾き0で交差している

                        If Math.Abs(a1 - c1) > 0 Then
                            X2 = (d1 - b1) / (a1 - c1)
                            X3 = (d1 - b1) / (a1 - c1)
                            Y2 = (a1 * d1 - c1 * b1) / (a1 - c1)
                            Y3 = (a1 * d1 - c1 * b1) / (a1 - c1)
                        End If
                    End If
                End If
            End If

            LineIntSecC.ptX = X2
            LineIntSecC.ptY = Y2

        End If

    End Function

    '交点算出CC生成オブジェクト
    Public Function LineIntSecCC(
        ByVal Line1 As LineType, 'Line1オブジェクト
        ByVal Line2 As LineType 'Line2オブジェクト
    ) As PointType
        ' LineType form of LineIntSecC; the endpoint numbers are copied into locals, so
        ' reassigning X2 and the others below leaves Line1 and Line2 unchanged.
        Dim X1, Y1, X2, Y2, X3, Y3, X4, Y4 As Double
        Dim a1, b1, c1, d1 As Double

        LineIntSecCC = New PointType

        X1 = Line1.StPoint.ptX
        Y1 = Line1.StPoint.ptY
        X2 = Line1.EnPoint.ptX
        Y2 = Line1.EnPoint.ptY
        X3 = Line2.StPoint.ptX
        Y3 = Line2.StPoint.ptY
        X4 = Line2.EnPoint.ptX
        Y4 = Line2.EnPoint.ptY

        ' 1点一致
        If Math.Abs(X2 - X3) < 0.000001 And
           Math.Abs(Y2 - Y3) < 0.000001 Then
            LineIntSecCC.ptX = X2
            LineIntSecCC.ptY = Y2
        Else
            ' 平行な線
            If Math.Abs(X4 - X3) < 0.00001 And
                  Math.Abs(X2 - X1) < 0.00001 Then
            ElseIf Math.Abs(Y4 - Y3) < 0.00001 And
                Math.Abs(Y2 - Y1) < 0.00001 Then
            Else
                '2点が重ならない
                If X2 - X1 = 0 And X4 - X3 <> 0 Then
                    c1 = (Y4 - Y3) / (X4 - X3)
                    d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                    X2 = X1
                    X3 = X1
                    Y2 = c1 * X1 + d1
                    Y3 = c1 * X1 + d1
                ElseIf X4 - X3 = 0 And X2 - X1 <> 0 Then
                    a1 = (Y2 - Y1) / (X2 - X1)
                    b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                    X2 = X4
                    X3 = X4
                    Y2 = a1 * X3 + b1
                    Y3 = a1 * X3 + b1
                Else

                    If Math.Abs(Y4 - Y3) < 0.00001 And
                        Math.Abs(Y2 - Y1) < 0.00001 Then
                    Else

                        a1 = (Y2 - Y1) / (X2 - X1)
                        b1 = (Y1 + Y2 - a1 * (X1 + X2)) / 2
                        c1 = (Y4 - Y3) / (X4 - X3)
                        d1 = (Y3 + Y4 - c1 * (X3 + X4)) / 2
                        '傾き0で交差している

                        If Math.Abs(a1 - c1) > 0 Then
                            X2 = (d1 - b1) / (a1 - c1)
                            X3 = (d1 - b1) / (a1 - c1)
                            Y2 = (a1 * d1 - c1 * b1) / (a1 - c1)
                            Y3 = (a1 * d1 - c1 * b1) / (a1 - c1)
                        End If
                    End If
                End If
            End If

            LineIntSecCC.ptX = X2
            LineIntSecCC.ptY = Y2

        End If

    End Function

    '線の中心角度
    Public Function SegAngle(
            ByVal X1 As Double, 'X1座標
            ByVal Y1 As Double, 'Y1座標
            ByVal X2 As Double, 'X2座標
            ByVal Y2 As Double, 'Y2座標
            ByVal X3 As Double, 'X3座標
            ByVal Y3 As Double, 'Y3座標
            ByVal X4 As Double, 'X4座標
            ByVal Y4 As Double 'Y4座標
        ) As Double

        ' Angle from the first line, reversed, to the second, measured counterclockwise with y up
        ' and returned in (0, 2π]. (0,0)→(1,0) followed by (1,0)→(1,1) gives r1 = π after reversal
        ' and r2 = π/2, so −π/2 + 2π = 3π/2; a straight continuation (1,0)→(2,0) gives π.
        Dim Result As Double
        Dim pi, r1, r2 As Double

        pi = Math.Atan(1) * 4

        r1 = SegAngfrmOrgn(
            X1, Y1, X2, Y2)
        r2 = SegAngfrmOrgn(
            X3, Y3, X4, Y4)

        ' Adding π reverses the first direction; the wrap keeps r1 in (0, 2π], an original π
        ' becoming 2π rather than 0.
        If r1 + pi > pi * 2 Then
            r1 = r1 + pi - (pi * 2)
        Else
            r1 = r1 + pi
        End If

        ' With both angles in range the difference lies between −2π and 2π, and adding 2π to a
        ' non-positive one moves it into (0, 2π]; a second line pointing exactly opposite to the
        ' first gives 2π.
        If r2 - r1 > 0 Then
            Result = r2 - r1
        ElseIf r2 - r1 > pi * -2 Then
            Result = r2 - r1 + (pi * 2)
        Else
            Result = r2 - r1 + (pi * 4)
        End If

        Return Result

    End Function

    '矢印作成
    Public Function MakeArrow30B(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Arrowhead at (X2, Y2): the unit vector from the tip back toward (X1, Y1) is turned 30°
        ' each way and scaled by L, and Result holds tip, first barb, second barb. (0,0)→(10,0)
        ' with L = 1 gives barbs at about (9.134, −0.5) and (9.134, 0.5).
        Dim Result(5) As Double
        Dim DegR As Single
        DegR = 30
        ' Tip first, so the array can be drawn as tip-to-barb pairs.
        Result(0) = X2
        Result(1) = Y2
        ' Each coordinate rebuilds the unit vector through AxisToVectorC and VectorToUnitC;
        ' coincident endpoints give a zero vector, and both barbs collapse onto the tip.
        Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)
        Result(4) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(5) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function

    '矢印作成
    Public Function MakeArrow23B(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Same arrowhead with barbs 23° either side of the shaft.
        Dim Result(5) As Double
        Dim DegR As Single
        DegR = 23
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)
        Result(4) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(5) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function

    '矢印作成
    Public Function MakeArrow15B(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Same arrowhead with barbs 15° either side of the shaft.
        Dim Result(5) As Double
        Dim DegR As Single
        DegR = 15
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)
        Result(4) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(5) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function


    '矢印作成
    Public Function MakeArrow15P(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' One-barbed head: the counterclockwise barb when X1 ≥ X2, the clockwise one otherwise.
        ' For a horizontal shaft either way the barb lands on the +y side: (10,0)→(0,0) and
        ' (0,0)→(10,0) with L = 1 both put it about 0.259 above the axis.
        Dim Result(3) As Double
        Dim DegR As Single
        DegR = 15
        Result(0) = X2
        Result(1) = Y2
        ' X1 = X2, a vertical shaft, takes the counterclockwise branch.
        If X1 >= X2 Then
            Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
            Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)
        Else
            Result(2) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
            Result(3) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)
        End If

        Return Result
    End Function


    '矢印作成
    Public Function MakeArrow30PW(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Single barb from the clockwise 30° turn, returned as tip then barb.
        Dim Result(3) As Double
        Dim DegR As Single
        DegR = 30
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function

    '矢印作成
    Public Function MakeArrow30PA(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Single barb from the counterclockwise 30° turn.
        Dim Result(3) As Double
        Dim DegR As Single
        DegR = 30
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function


    '矢印作成
    Public Function MakeArrow15PW(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Single barb from the clockwise 15° turn.
        Dim Result(3) As Double
        Dim DegR As Single
        DegR = 15
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationWC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function

    '矢印作成
    Public Function MakeArrow15PA(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Single barb from the counterclockwise 15° turn.
        Dim Result(3) As Double
        Dim DegR As Single
        DegR = 15
        Result(0) = X2
        Result(1) = Y2
        Result(2) = (X2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtX * L)
        Result(3) = (Y2 + VctRotationC(VectorToUnitC(AxisToVectorC(X2, Y2, X1, Y1)), DegToRad(DegR)).amtY * L)

        Return Result
    End Function

    '稲妻作成
    Public Function MakeInazuma(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal D As Single
    ) As Double()
        ' Zigzag across the midpoint: four points, eight values, spanning D·√3/2 along the line
        ' and centred on the midpoint, with the middle two pushed D/2 to the left and right.
        ' (0,0)–(10,0) with D = 2 gives (4.134, 0), (4.567, 1), (5.433, −1), (5.866, 0).
        Dim vctX1, vctY1, vctX2, vctY2 As Double
        Dim Result(7) As Double
        Dim CntX, CntY As Double
        Dim X3, Y3, X4, Y4 As Double

        ' The midpoint is the centre of the zigzag.
        CntX = (X1 + X2) / 2
        CntY = (Y1 + Y2) / 2
        ' vctX1, vctY1 is the unit direction and vctX2, vctY2 its left normal; coincident
        ' endpoints make both zero and collapse every point onto the midpoint.
        vctX1 = AxisToUnitC(X1, Y1, X2, Y2).amtX
        vctY1 = AxisToUnitC(X1, Y1, X2, Y2).amtY
        vctX2 = NormalVectorLC(AxisToUnitC(X1, Y1, X2, Y2)).amtX
        vctY2 = NormalVectorLC(AxisToUnitC(X1, Y1, X2, Y2)).amtY

        ' First point is D·√3/4 before the midpoint, 0.866 for D = 2.
        Result(0) = CntX - vctX1 * D * Math.Sqrt(3) / 2 / 2
        Result(1) = CntY - vctY1 * D * Math.Sqrt(3) / 2 / 2
        X3 = CntX - vctX1 * D * Math.Sqrt(3) / 2 / 2 / 2
        Y3 = CntY - vctY1 * D * Math.Sqrt(3) / 2 / 2 / 2
        ' Second point is D·√3/8 before the midpoint and D/2 to the left.
        Result(2) = X3 + vctX2 * D / 2
        Result(3) = Y3 + vctY2 * D / 2
        X4 = CntX + vctX1 * D * Math.Sqrt(3) / 2 / 2 / 2
        Y4 = CntY + vctY1 * D * Math.Sqrt(3) / 2 / 2 / 2
        ' Third point uses the right normal, D·√3/8 past the midpoint and D/2 to the right, so the
        ' two middle points sit on opposite sides.
        Result(4) = X4 + NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtX * D / 2
        Result(5) = Y4 + NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtY * D / 2
        Result(6) = CntX + vctX1 * D * Math.Sqrt(3) / 2 / 2
        Result(7) = CntY + vctY1 * D * Math.Sqrt(3) / 2 / 2

        Return Result
    End Function

    '延長線分
    Public Function LineSegExtend(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Point L beyond (X2, Y2) along the direction from (X1, Y1): (0,0)–(3,4) with L = 5 gives
        ' (6, 8); coincident endpoints return (X2, Y2).
        Dim i As Integer              'ループ変数
        Dim objV As Double
        Dim V2(1) As Double
        Dim Result(1) As Double
        i = 0
        For Each objV In AxisToVector(X1, Y1, X2, Y2)
            V2(i) = objV
            i = i + 1
        Next
        i = 0
        For Each objV In VectorToUnit(V2(0), V2(1))
            V2(i) = objV
            i = i + 1
        Next

        ' V2 now holds the unit vector that replaced the raw displacement.
        Result(0) = X2 + V2(0) * L
        Result(1) = Y2 + V2(1) * L

        Return Result


    End Function

    '!右平行移動(範囲指定用)
    Public Function VecParaMoveRight(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
    ) As Double()
        ' Shifts the segment sideways by L to its right with y up, keeping its direction, and
        ' returns (x1, y1, x2, y2): (0,0)–(3,4) with L = 5 becomes (4,−3)–(7,1). A zero-length
        ' segment matches no direction branch and is returned unchanged.
        Dim Direction As Single
        Dim a1, r1, XXa, YYa As Double
        Dim Result(3) As Double

        ' Horizontal segments avoid dividing by zero: the whole shift goes to y.
        If (Y2 - Y1 = 0) Then
            XXa = 0
            YYa = L
        Else
            ' a1 is the slope of the perpendicular and r1 its angle, so |L·cos r1| and |L·sin r1|
            ' are the shift's x and y sizes; for (0,0)–(3,4), a1 = −0.75, cos r1 = 0.8 and sin r1
            ' = −0.6, so XXa = 4 and YYa = 3.
            a1 = -(X2 - X1) / (Y2 - Y1)
            r1 = Math.Atan(a1)   'アークタンジェント計算
            XXa = Math.Abs(L * Math.Cos(r1))
            YYa = Math.Abs(L * Math.Sin(r1))
        End If

        ' The branches below give the absolute sizes the signs of the right-hand side of the
        ' travel direction, so heading up-right moves +x and −y.
        Direction = VecDirection(X1, Y1, X2, Y2)

        If Direction = 0.5 Then   '右
            X1 = X1
            Y1 = Y1 - YYa
            X2 = X2
            Y2 = Y2 - YYa
        ElseIf Direction = 1 Then   '右上
            X1 = X1 + XXa
            Y1 = Y1 - YYa
            X2 = X2 + XXa
            Y2 = Y2 - YYa
        ElseIf Direction = 1.5 Then   '上
            X1 = X1 + XXa
            Y1 = Y1
            X2 = X2 + XXa
            Y2 = Y2
        ElseIf Direction = 2 Then   '左上
            X1 = X1 + XXa
            Y1 = Y1 + YYa
            X2 = X2 + XXa
            Y2 = Y2 + YYa
        ElseIf Direction = 2.5 Then   '左
            X1 = X1
            Y1 = Y1 + YYa
            X2 = X2
            Y2 = Y2 + YYa
        ElseIf Direction = 3 Then   '左下
            X1 = X1 - XXa
            Y1 = Y1 + YYa
            X2 = X2 - XXa
            Y2 = Y2 + YYa
        ElseIf Direction = 3.5 Then   '下
            X1 = X1 - XXa
            Y1 = Y1
            X2 = X2 - XXa
            Y2 = Y2
        ElseIf Direction = 4 Then   '右下
            X1 = X1 - XXa
            Y1 = Y1 - YYa
            X2 = X2 - XXa
            Y2 = Y2 - YYa
        End If

        Result(0) = X1
        Result(1) = Y1
        Result(2) = X2
        Result(3) = Y2

        Return Result

    End Function

    '!右平行移動(範囲指定用)生成オブジェクト
    Public Function VecParaMoveRightC(
        ByVal L As Double
    ) As LineType
        ' Same right-hand offset as VecParaMoveRight, but the segment comes from the stLine field,
        ' so MakeLine or another writer of stLine must run first; the result is a new LineType and
        ' stLine keeps its values.
        VecParaMoveRightC = New LineType

        Dim Direction As Single
        Dim x1, y1, x2, y2, a, r, XXa, YYa As Double

        ' The numbers are copied into locals, so changing x1 and the others below does not alter
        ' stLine.
        x1 = stLine.StPoint.ptX
        y1 = stLine.StPoint.ptY
        x2 = stLine.EnPoint.ptX
        y2 = stLine.EnPoint.ptY

        If (y2 - y1 = 0) Then
            XXa = 0
            YYa = L
        Else
            a = -(x2 - x1) / (y2 - y1)
            r = Math.Atan(a)   'アークタンジェント計算
            XXa = Math.Abs(L * Math.Cos(r))
            YYa = Math.Abs(L * Math.Sin(r))
        End If

        Direction = VecDirection(x1, y1, x2, y2)

        If Direction = 0.5 Then   '右
            x1 = x1
            y1 = y1 - YYa
            x2 = x2
            y2 = y2 - YYa
        ElseIf Direction = 1 Then   '右上
            x1 = x1 + XXa
            y1 = y1 - YYa
            x2 = x2 + XXa
            y2 = y2 - YYa
        ElseIf Direction = 1.5 Then   '上
            x1 = x1 + XXa
            y1 = y1
            x2 = x2 + XXa
            y2 = y2
        ElseIf Direction = 2 Then   '左上
            x1 = x1 + XXa
            y1 = y1 + YYa
            x2 = x2 + XXa
            y2 = y2 + YYa
        ElseIf Direction = 2.5 Then   '左
            x1 = x1
            y1 = y1 + YYa
            x2 = x2
            y2 = y2 + YYa
        ElseIf Direction = 3 Then   '左下
            x1 = x1 - XXa
            y1 = y1 + YYa
            x2 = x2 - XXa
            y2 = y2 + YYa
        ElseIf Direction = 3.5 Then   '下
            x1 = x1 - XXa
            y1 = y1
            x2 = x2 - XXa
            y2 = y2
        ElseIf Direction = 4 Then   '右下
            x1 = x1 - XXa
            y1 = y1 - YYa
            x2 = x2 - XXa
            y2 = y2 - YYa
        End If

        VecParaMoveRightC.StPoint.ptX = x1
        VecParaMoveRightC.StPoint.ptY = y1
        VecParaMoveRightC.EnPoint.ptX = x2
        VecParaMoveRightC.EnPoint.ptY = y2

    End Function

    '!左平行移動(範囲指定用)
    Public Function VecParaMoveLeft(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal L As Double
) As Double()
        ' Left-hand offset: the same sizes and direction branches as VecParaMoveRight with every
        ' shift multiplied by −1, so (0,0)–(3,4) with L = 5 becomes (−4,3)–(−1,7).
        Dim Direction As Single
        Dim a1, r1, XXa, YYa As Double
        Dim Result(3) As Double

        If (Y2 - Y1 = 0) Then
            XXa = 0
            YYa = L
        Else
            a1 = -(X2 - X1) / (Y2 - Y1)
            r1 = Math.Atan(a1)   'アークタンジェント計算
            XXa = Math.Abs(L * Math.Cos(r1))
            YYa = Math.Abs(L * Math.Sin(r1))
        End If

        Direction = VecDirection(X1, Y1, X2, Y2)

        If Direction = 0.5 Then   '右
            X1 = X1
            Y1 = Y1 - YYa * -1
            X2 = X2
            Y2 = Y2 - YYa * -1
        ElseIf Direction = 1 Then   '右上
            X1 = X1 + XXa * -1
            Y1 = Y1 - YYa * -1
            X2 = X2 + XXa * -1
            Y2 = Y2 - YYa * -1
        ElseIf Direction = 1.5 Then   '上
            X1 = X1 + XXa * -1
            Y1 = Y1
            X2 = X2 + XXa * -1
            Y2 = Y2
        ElseIf Direction = 2 Then   '左上
            X1 = X1 + XXa * -1
            Y1 = Y1 + YYa * -1
            X2 = X2 + XXa * -1
            Y2 = Y2 + YYa * -1
        ElseIf Direction = 2.5 Then   '左
            X1 = X1
            Y1 = Y1 + YYa * -1
            X2 = X2
            Y2 = Y2 + YYa * -1
        ElseIf Direction = 3 Then   '左下
            X1 = X1 - XXa * -1
            Y1 = Y1 + YYa * -1
            X2 = X2 - XXa * -1
            Y2 = Y2 + YYa * -1
        ElseIf Direction = 3.5 Then   '下
            X1 = X1 - XXa * -1
            Y1 = Y1
            X2 = X2 - XXa * -1
            Y2 = Y2
        ElseIf Direction = 4 Then   '右下
            X1 = X1 - XXa * -1
            Y1 = Y1 - YYa * -1
            X2 = X2 - XXa * -1
            Y2 = Y2 - YYa * -1
        End If

        Result(0) = X1
        Result(1) = Y1
        Result(2) = X2
        Result(3) = Y2

        Return Result

    End Function

    '左平行移動(範囲指定用)生成オブジェクト
    Public Function VecParaMoveLeftC(
        ByVal L As Double
    ) As LineType
        ' Left-hand counterpart of VecParaMoveRightC, reading the segment from stLine in the same
        ' way.
        VecParaMoveLeftC = New LineType

        Dim Direction As Single
        Dim x1, y1, x2, y2, a, r, XXa, YYa As Double

        x1 = stLine.StPoint.ptX
        y1 = stLine.StPoint.ptY
        x2 = stLine.EnPoint.ptX
        y2 = stLine.EnPoint.ptY

        If (y2 - y1 = 0) Then
            XXa = 0
            YYa = L
        Else
            a = -(x2 - x1) / (y2 - y1)
            r = Math.Atan(a)   'アークタンジェント計算
            XXa = Math.Abs(L * Math.Cos(r))
            YYa = Math.Abs(L * Math.Sin(r))
        End If

        Direction = VecDirection(x1, y1, x2, y2)

        If Direction = 0.5 Then   '右
            x1 = x1
            y1 = y1 - YYa * -1
            x2 = x2
            y2 = y2 - YYa * -1
        ElseIf Direction = 1 Then   '右上
            x1 = x1 + XXa * -1
            y1 = y1 - YYa * -1
            x2 = x2 + XXa * -1
            y2 = y2 - YYa * -1
        ElseIf Direction = 1.5 Then   '上
            x1 = x1 + XXa * -1
            y1 = y1
            x2 = x2 + XXa * -1
            y2 = y2
        ElseIf Direction = 2 Then   '左上
            x1 = x1 + XXa * -1
            y1 = y1 + YYa * -1
            x2 = x2 + XXa * -1
            y2 = y2 + YYa * -1
        ElseIf Direction = 2.5 Then   '左
            x1 = x1
            y1 = y1 + YYa * -1
            x2 = x2
            y2 = y2 + YYa * -1
        ElseIf Direction = 3 Then   '左下
            x1 = x1 - XXa * -1
            y1 = y1 + YYa * -1
            x2 = x2 - XXa * -1
            y2 = y2 + YYa * -1
        ElseIf Direction = 3.5 Then   '下
            x1 = x1 - XXa * -1
            y1 = y1
            x2 = x2 - XXa * -1
            y2 = y2
        ElseIf Direction = 4 Then   '右下
            x1 = x1 - XXa * -1
            y1 = y1 - YYa * -1
            x2 = x2 - XXa * -1
            y2 = y2 - YYa * -1
        End If

        VecParaMoveLeftC.StPoint.ptX = x1
        VecParaMoveLeftC.StPoint.ptY = y1
        VecParaMoveLeftC.EnPoint.ptX = x2
        VecParaMoveLeftC.EnPoint.ptY = y2


    End Function

    '2線交差点からのR値座標
    Public Function LineIntRoundR(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByVal R As Double
    ) As Double()

        ' Places a circle of radius R tangent to both lines: each line is offset to its right by
        ' R, the offsets are intersected for the centre, and perpendiculars from the centre to the
        ' original lines give the tangent points. Result is centre, tangent point on the first
        ' line, tangent point on the second.
        Dim stLine1 As New LineType
        Dim stLine2 As New LineType
        Dim Result(5) As Double

        ' stLine is overwritten for each offset, so after the call it holds the second line and
        ' any line set earlier by MakeLine is lost.
        stLine.StPoint.ptX = X1
        stLine.StPoint.ptY = Y1
        stLine.EnPoint.ptX = X2
        stLine.EnPoint.ptY = Y2

        ' The second line may only be written into stLine after this offset has been taken.
        stLine1 = VecParaMoveRightC(R)

        stLine.StPoint.ptX = X3
        stLine.StPoint.ptY = Y3
        stLine.EnPoint.ptX = X4
        stLine.EnPoint.ptY = Y4

        stLine2 = VecParaMoveRightC(R)

        Dim X, Y As Double
        ' LineIntSecCC runs twice with identical inputs for x and y; for parallel inputs the
        ' offset lines are parallel too, and LineIntSecCC then returns the end point of the first
        ' offset line.
        X = LineIntSecCC(stLine1, stLine2).ptX
        Y = LineIntSecCC(stLine1, stLine2).ptY

        Result(0) = X
        Result(1) = Y
        ' The tangent points are feet of perpendiculars on the infinite lines, so they may fall
        ' outside the given segments.
        Result(2) = NormalPntToSegLineC(X, Y, X1, Y1, X2, Y2).ptX
        Result(3) = NormalPntToSegLineC(X, Y, X1, Y1, X2, Y2).ptY
        Result(4) = NormalPntToSegLineC(X, Y, X3, Y3, X4, Y4).ptX
        Result(5) = NormalPntToSegLineC(X, Y, X3, Y3, X4, Y4).ptY

        Return Result

    End Function

    '2線交差点からのR値座標(反対)
    Public Function LineIntRoundL(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByVal R As Double
    ) As Double()

        ' Left-side version. Example: (0,10)→(0,0) and (0,0)→(10,0) with R = 2 are offset to x = 2
        ' and y = 2, meet at centre (2, 2), and give tangent points (0, 2) and (2, 0).
        Dim stLine1 As New LineType
        Dim stLine2 As New LineType
        Dim Result(5) As Double

        stLine.StPoint.ptX = X1
        stLine.StPoint.ptY = Y1
        stLine.EnPoint.ptX = X2
        stLine.EnPoint.ptY = Y2

        stLine1 = VecParaMoveLeftC(R)

        stLine.StPoint.ptX = X3
        stLine.StPoint.ptY = Y3
        stLine.EnPoint.ptX = X4
        stLine.EnPoint.ptY = Y4

        stLine2 = VecParaMoveLeftC(R)

        Dim X, Y As Double
        X = LineIntSecCC(stLine1, stLine2).ptX
        Y = LineIntSecCC(stLine1, stLine2).ptY

        Result(0) = X
        Result(1) = Y
        Result(2) = NormalPntToSegLineC(X, Y, X1, Y1, X2, Y2).ptX
        Result(3) = NormalPntToSegLineC(X, Y, X1, Y1, X2, Y2).ptY
        Result(4) = NormalPntToSegLineC(X, Y, X3, Y3, X4, Y4).ptX
        Result(5) = NormalPntToSegLineC(X, Y, X3, Y3, X4, Y4).ptY

        Return Result

    End Function

    ''' <summary>
    ''' Intersects a circle of radius rd1 about the origin with a circle of radius rd2 about (X0,
    ''' Y0) and keeps the candidate nearer to (X1, Y1), using P2 and P4 only to break ties; both
    ''' result pairs hold that one point.
    ''' </summary>
    Public Function ArcIntSec(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal X3 As Double, 'X3座標
        ByVal Y3 As Double, 'Y3座標
        ByVal X4 As Double, 'X4座標
        ByVal Y4 As Double, 'Y4座標
        ByVal rd1 As Double, 'rd1半径
        ByVal rd2 As Double, 'rd2半径
        ByVal X0 As Double, 'X0座標
        ByVal Y0 As Double 'Y0座標
    ) As Double()
        Dim x11, y11, x22, y22 As Double
        Dim D As Integer
        Dim Result(3) As Double
        Dim A, B, C, Cst As Double
        Dim x11Len, x22Len As Double

        ' With Y0 = 0 both centres are on the x axis, so both intersections share x = (rd1² − rd2²
        ' + X0²) / (2·X0) and differ in the sign of y; if the circles do not meet, rd1² − x² is
        ' negative and y becomes NaN.
        If Y0 = 0 Then 'Y値と点座標Y0が一致していたらそこが答えとなる

            x11 = (rd1 ^ 2 - rd2 ^ 2 + X0 ^ 2) / (2 * X0)
            x22 = (rd1 ^ 2 - rd2 ^ 2 + X0 ^ 2) / (2 * X0)
            y11 = Math.Sqrt(rd1 ^ 2 - x11 ^ 2)
            y22 = -Math.Sqrt(rd1 ^ 2 - x11 ^ 2)

        Else

            ' Subtracting the circle equations gives the chord y = C − (X0 / Y0)·x with C = (rd1²
            ' − rd2² + X0² + Y0²) / (2·Y0); putting it into x² + y² = rd1² gives A·x² + B·x + Cst
            ' = 0 with these coefficients.
            C = rd1 ^ 2 / (2 * Y0) - rd2 ^ 2 / (2 * Y0) + X0 ^ 2 / (2 * Y0) + (Y0 / 2)
            A = 1 + (X0 ^ 2) / (Y0 ^ 2)
            B = -2 * C * X0 / Y0
            Cst = C ^ 2 - rd1 ^ 2
            ' A negative discriminant means the circles do not meet, and four zeros are returned.
            If B ^ 2 - 4 * A * Cst < 0 Then
                Result(0) = 0
                Result(1) = 0
                Result(2) = 0
                Result(3) = 0
                Return Result
            End If
            ' Example: rd1 = rd2 = 5 and centre (0, 8) give C = 4, A = 1, B = 0, Cst = −9, so x11
            ' = 3 and x22 = −3.
            x11 = PlsSolution(A, B, Cst)
            x22 = MnsSolution(A, B, Cst)
            ' y is taken from the first circle as a positive root and negated when the point fails
            ' the second circle's equation within 0.01; in the example both y values are 4, giving
            ' (3, 4) and (−3, 4).
            y11 = Math.Sqrt(rd1 ^ 2 - x11 ^ 2)
            If Math.Abs((x11 - X0) ^ 2 + (y11 - Y0) ^ 2 - rd2 ^ 2) < 0.01 Then
                y11 *= 1
            Else
                y11 *= -1
            End If
            y22 = Math.Sqrt(rd1 ^ 2 - x22 ^ 2)
            If Math.Abs((x22 - X0) ^ 2 + (y22 - Y0) ^ 2 - rd2 ^ 2) < 0.01 Then
                y22 *= 1
            Else
                y22 *= -1
            End If
        End If

        '複数解がある状態の解を決める
        x11Len = Math.Sqrt((x11 - X1) ^ 2 + (y11 - Y1) ^ 2)
        ' The candidate nearer to (X1, Y1) is kept: D becomes 2 when the first candidate is
        ' farther.
        x22Len = Math.Sqrt((x22 - X1) ^ 2 + (y22 - Y1) ^ 2)
        D = 1 '大きいほうの値が変数Dとなります
        If Math.Abs(x11Len - x22Len) < 0.01 Then '3点が一致する場合、Intersect_[3]は判定できないため、
            ' When both are equally far within 0.01, exact equalities decide: with X1 = X4 and P2
            ' below P1 the smaller x is kept, with P2 above P1 the larger x; with Y1 = Y4 and P2
            ' right of P1 the larger y, left of P1 the smaller y; otherwise the first candidate
            ' stays.
            If X1 = X4 And Y2 < Y1 Then
                If x11 > x22 Then
                    D = 2
                End If
            ElseIf X1 = X4 And Y1 < Y2 Then
                If x11 < x22 Then
                    D = 2
                End If
            ElseIf Y1 = Y4 And X2 > X1 Then
                If y11 < y22 Then
                    D = 2
                End If
            ElseIf Y1 = Y4 And X1 > X2 Then
                If y11 > y22 Then
                    D = 2
                End If
            End If
        ElseIf x11Len > x22Len Then
            D = 2
        End If

        ' Both pairs of Result hold the chosen point, so callers can read either.
        If D = 1 Then
            Result(0) = x11
            Result(1) = y11
            Result(2) = x11
            Result(3) = y11
        ElseIf D = 2 Then
            Result(0) = x22
            Result(1) = y22
            Result(2) = x22
            Result(3) = y22
        End If

        Return Result

    End Function

    Public Function ArcIntSec2(
        ByVal X1 As Double, 'X1座標
        ByVal Y1 As Double, 'Y1座標
        ByVal X2 As Double, 'X2座標
        ByVal Y2 As Double, 'Y2座標
        ByVal X3 As Double, 'X3座標
        ByVal Y3 As Double, 'Y3座標
        ByVal X4 As Double, 'X4座標
        ByVal Y4 As Double, 'Y4座標
        ByVal rd1 As Double, 'rd1半径
        ByVal rd2 As Double, 'rd2半径
        ByVal X0 As Double, 'X0座標
        ByVal Y0 As Double 'Y0座標
    ) As Double()
        ' Same circle intersection and choice as ArcIntSec, but Result holds the chosen point
        ' first and the other candidate second, so callers get both.
        Dim x11, y11, x22, y22 As Double
        Dim D As Integer
        Dim Result(3) As Double
        Dim A, B, C, Cst As Double
        Dim x11Len, x22Len As Double

        If Y0 = 0 Then 'Y値と点座標Y0が一致していたらそこが答えとなる

            x11 = (rd1 ^ 2 - rd2 ^ 2 + X0 ^ 2) / (2 * X0)
            x22 = (rd1 ^ 2 - rd2 ^ 2 + X0 ^ 2) / (2 * X0)
            y11 = Math.Sqrt(rd1 ^ 2 - x11 ^ 2)
            y22 = -Math.Sqrt(rd1 ^ 2 - x11 ^ 2)

        Else

            C = rd1 ^ 2 / (2 * Y0) - rd2 ^ 2 / (2 * Y0) + X0 ^ 2 / (2 * Y0) + (Y0 / 2)
            A = 1 + (X0 ^ 2) / (Y0 ^ 2)
            B = -2 * C * X0 / Y0
            Cst = C ^ 2 - rd1 ^ 2
            If B ^ 2 - 4 * A * Cst < 0 Then
                Result(0) = 0
                Result(1) = 0
                Result(2) = 0
                Result(3) = 0
                Return Result
            End If
            x11 = PlsSolution(A, B, Cst)
            x22 = MnsSolution(A, B, Cst)
            y11 = Math.Sqrt(rd1 ^ 2 - x11 ^ 2)
            If Math.Abs((x11 - X0) ^ 2 + (y11 - Y0) ^ 2 - rd2 ^ 2) < 0.01 Then
                y11 *= 1
            Else
                y11 *= -1
            End If
            y22 = Math.Sqrt(rd1 ^ 2 - x22 ^ 2)
            If Math.Abs((x22 - X0) ^ 2 + (y22 - Y0) ^ 2 - rd2 ^ 2) < 0.01 Then
                y22 *= 1
            Else
                y22 *= -1
            End If
        End If

        '複数解がある状態の解を決める
        x11Len = Math.Sqrt((x11 - X1) ^ 2 + (y11 - Y1) ^ 2)
        x22Len = Math.Sqrt((x22 - X1) ^ 2 + (y22 - Y1) ^ 2)
        D = 1 '大きいほうの値が変数Dとなります
        If Math.Abs(x11Len - x22Len) < 0.01 Then '3点が一致する場合、Intersect_[3]は判定できないため、
            If X1 = X4 And Y2 < Y1 Then
                If x11 > x22 Then
                    D = 2
                End If
            ElseIf X1 = X4 And Y1 < Y2 Then
                If x11 < x22 Then
                    D = 2
                End If
            ElseIf Y1 = Y4 And X2 > X1 Then
                If y11 < y22 Then
                    D = 2
                End If
            ElseIf Y1 = Y4 And X1 > X2 Then
                If y11 > y22 Then
                    D = 2
                End If
            End If
        ElseIf x11Len > x22Len Then
            D = 2
        End If

        ' D = 1 keeps x11 first; D = 2 puts x22 first and x11 second.
        If D = 1 Then
            Result(0) = x11
            Result(1) = y11
            Result(2) = x22
            Result(3) = y22
        ElseIf D = 2 Then
            Result(0) = x22
            Result(1) = y22
            Result(2) = x11
            Result(3) = y11
        End If

        Return Result

    End Function

    Public Function ArcSegIntSec(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByVal rd1 As Double
    ) As Double()
        ' Intersects a circle of radius rd1 about the origin with the line through (X3, Y3)–(X4,
        ' Y4) and returns one point twice; P1P2 decides which crossing is kept, by whether the
        ' segment from the origin to a candidate crosses P1P2. The misses detected below return
        ' four zeros.
        Dim x11, y11, x22, y22 As Double
        Dim D As Integer
        Dim Result(3) As Double
        Dim A, B, C, a1, b1 As Double
        Dim k As Double

        ' k is the tolerance for matching endpoints and for the circle and tangent tests below.
        k = 0.001

        '辺での交点がある場合、数学処理せずに終了する

        If (Math.Abs(X1 - X3) < k And Math.Abs(Y1 - Y3) < k) Or (
               Math.Abs(X1 - X4) < k And Math.Abs(Y1 - Y4) < k) Then
            ' If P1 or P2 coincides with an end of P3P4 within k, that point is returned without
            ' any circle computation, P1 being tried before P2.
            Result(0) = X1
            Result(1) = Y1
            Result(2) = X1
            Result(3) = Y1

        ElseIf (Math.Abs(X2 - X3) < k And Math.Abs(Y2 - Y3) < k) Or (
               Math.Abs(X2 - X4) < k And Math.Abs(Y2 - Y4) < k) Then
            Result(0) = X2
            Result(1) = Y2
            Result(2) = X2
            Result(3) = Y2

            '垂線（軸に対して平行線）の場合 
        ElseIf X4 = X3 And Math.Abs(X3) > rd1 + k Then

            ' A vertical line more than rd1 + k from the origin misses the circle.
            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf X4 = X3 And Math.Abs(X3) < rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) < rd1 And
                Math.Sqrt(X4 ^ 2 + Y4 ^ 2) < rd1) Then

            ' Both ends strictly inside the circle: the segment has no crossing, so zeros.
            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf X4 = X3 And Math.Abs(X3) <= rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And
                Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1) Then

            ' Both ends on or outside the circle: the candidates are (X3, A) and (X3, B), A and B
            ' being the positive and negative half-chord; Math.Abs keeps the square root real when
            ' |X3| exceeds rd1 by less than k.
            Result(0) = X3
            Result(2) = X3
            A = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
            B = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
            ' A half-chord under k is a tangent, which for a circle about the origin touches at y
            ' = 0.
            If Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2)) < k Then
                Result(1) = 0
                Result(3) = 0

            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, X3, A) Then
                ' The upper point is kept when the segment from the origin to it crosses P1P2 in
                ' its interior; otherwise the lower one.
                Result(1) = A
                Result(3) = A
            Else
                Result(1) = B
                Result(3) = B
            End If

        ElseIf X4 = X3 And Math.Abs(X3) <= rd1 + k Then
            ' One end inside and one outside: the crossing takes the sign of y from the outside
            ' end, P3 checked before P4. For rd1 = 5, (3,0)–(3,10) has P4 outside with positive y
            ' and gives (3, 4).
            Result(0) = X3
            Result(2) = X3
            If Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Y3 >= 0 Then
                Result(1) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
                Result(3) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
            ElseIf Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Y3 <= 0 Then
                Result(1) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
                Result(3) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And Y4 >= 0 Then
                Result(1) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
                Result(3) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And Y4 <= 0 Then
                Result(1) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
                Result(3) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
            End If

            '水平線（軸に対して平行線）の場合 
        ElseIf Y4 = Y3 And Math.Abs(Y3) > rd1 + k Then

            ' Horizontal lines repeat the vertical cases with x and y exchanged.
            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf Y4 = Y3 And Math.Abs(Y3) < rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) < rd1 And
                Math.Sqrt(X4 ^ 2 + Y4 ^ 2) < rd1) Then

            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf Y4 = Y3 And Math.Abs(Y3) <= rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And
                Math.Sqrt(X4 ^ 2 + Y4 ^ 2) > rd1) Then
            ' Candidates are (a1, Y3) and (b1, Y3), chosen the same way as in the vertical case;
            ' here a1 and b1 hold x values, not a slope and intercept.
            Result(1) = Y3

            Result(3) = Y3
            a1 = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            b1 = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
            If Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2)) < k Then
                Result(0) = 0
                Result(2) = 0
            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, a1, Y3) Then
                Result(0) = a1
                Result(2) = a1
            Else
                Result(0) = b1
                Result(2) = b1
            End If

        ElseIf Y4 = Y3 And Math.Abs(Y3) <= rd1 Then
            ' One end inside: x takes the sign of the outside end's x, P3 checked before P4.
            Result(1) = Y3
            Result(3) = Y3
            If Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And X3 >= 0 Then
                Result(0) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
                Result(2) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            ElseIf Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And X3 <= 0 Then
                Result(0) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
                Result(2) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And X4 >= 0 Then
                Result(0) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
                Result(2) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And X4 <= 0 Then
                Result(0) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
                Result(2) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
            End If

        Else

            ' General line y = a1·x + b1; substituting into x² + y² = rd1² gives C·x² + B·x + A =
            ' 0 with C the square term, B the linear and A the constant, which is why they are
            ' passed to the root helpers as (C, B, A).
            a1 = ((Y4 - Y3) / (X4 - X3))
            b1 = Y3 - ((Y4 - Y3) / (X4 - X3)) * X3
            C = 1 + (a1 ^ 2)
            B = (2 * a1 * b1)
            A = b1 ^ 2 - rd1 ^ 2
            ' A discriminant below −k counts as a miss and leaves both candidates at zero.
            If (B ^ 2) - 4 * C * A + k < 0 Then
                x11 = 0
                y11 = 0
                x22 = 0
                y22 = 0
            ElseIf (B ^ 2) - 4 * C * A < 0 Then
                ' Within k of tangent the root helpers see no real root, so the double root
                ' -B / 2C, the touching point, is taken.
                x11 = -B / (2 * C)
                x22 = x11
                y11 = a1 * x11 + b1
                y22 = y11
            Else
                ' Example: rd1 = 5 and line (0,5)–(5,0) give a1 = −1, b1 = 5, C = 2, B = −10 and A
                ' = 0, roots x = 5 and 0, so candidates (5, 0) and (0, 5).
                x11 = PlsSolution(C, B, A)
                x22 = MnsSolution(C, B, A)
                y11 = a1 * x11 + b1
                y22 = a1 * x22 + b1
            End If

            ' The first root is rejected, and the second taken without its own check, when x11
            ' lies strictly outside the x range of P3P4 or when the segment from the origin to it
            ' does not cross P1P2.
            D = 1
            If X3 < x11 And X4 < x11 Then
                D = 2
            ElseIf X3 > x11 And X4 > x11 Then
                D = 2

            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, x11, y11) = False Then
                D = 2
            End If
            If D = 1 Then
                Result(0) = x11
                Result(1) = y11
                Result(2) = x11
                Result(3) = y11
            End If
            If D = 2 Then
                Result(0) = x22
                Result(1) = y22
                Result(2) = x22
                Result(3) = y22
            End If

        End If

        Return Result

    End Function

    Public Function ArcSegIntSec2(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByVal rd1 As Double
    ) As Double()
        Dim x11, y11, x22, y22 As Double
        Dim D As Integer
        Dim Result(3) As Double
        Dim A, B, C, a1, b1 As Double
        Dim k As Double
        ' Same method as ArcSegIntSec with k raised to 0.1 for every endpoint, circle and tangent
        ' test.
        k = 0.1
        '辺での交点がある場合、数学処理せずに終了する

        If (Math.Abs(X1 - X3) < k And Math.Abs(Y1 - Y3) < k) Or (
               Math.Abs(X1 - X4) < k And Math.Abs(Y1 - Y4) < k) Then
            Result(0) = X1
            Result(1) = Y1
            Result(2) = X1
            Result(3) = Y1

        ElseIf (Math.Abs(X2 - X3) < k And Math.Abs(Y2 - Y3) < k) Or (
               Math.Abs(X2 - X4) < k And Math.Abs(Y2 - Y4) < k) Then
            Result(0) = X2
            Result(1) = Y2
            Result(2) = X2
            Result(3) = Y2

            '垂線（軸に対して平行線）の場合 
        ElseIf X4 = X3 And Math.Abs(X3) > rd1 + k Then

            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf X4 = X3 And Math.Abs(X3) < rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) < rd1 And Math.Sqrt(
                    X4 ^ 2 + Y4 ^ 2) < rd1) Then

            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf X4 = X3 And Math.Abs(X3) <= rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Math.Sqrt(
                    X4 ^ 2 + Y4 ^ 2) >= rd1) Then

            Result(0) = X3
            Result(2) = X3
            A = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
            B = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1

            If Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2)) < k Then
                Result(1) = 0
                Result(3) = 0
            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, X3, A) Then
                Result(1) = A
                Result(3) = A
            Else
                Result(1) = B
                Result(3) = B
            End If

        ElseIf X4 = X3 And Math.Abs(X3) <= rd1 + k Then
            Result(0) = X3
            Result(2) = X3

            If Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Y3 >= 0 Then
                Result(1) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
                Result(3) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))

            ElseIf Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Y3 <= 0 Then
                Result(1) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
                Result(3) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1

            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And Y4 >= 0 Then
                Result(1) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))
                Result(3) = Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))

            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And Y4 <= 0 Then
                Result(1) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
                Result(3) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - X3 ^ 2))) * -1
            End If

            '水平線（軸に対して平行線）の場合 
        ElseIf Y4 = Y3 And Math.Abs(Y3) > rd1 + k Then

            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf Y4 = Y3 And Math.Abs(Y3) < rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) < rd1 And Math.Sqrt(
                    X4 ^ 2 + Y4 ^ 2) < rd1) Then

            Result(0) = 0
            Result(1) = 0
            Result(2) = 0
            Result(3) = 0

        ElseIf Y4 = Y3 And Math.Abs(Y3) <= rd1 + k And (
                Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And Math.Sqrt(
                    X4 ^ 2 + Y4 ^ 2) > rd1) Then

            Result(1) = Y3
            Result(3) = Y3
            a1 = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            b1 = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1

            If Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2)) < k Then
                Result(0) = 0
                Result(2) = 0
            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, a1, Y3) Then
                Result(0) = a1
                Result(2) = a1
            Else
                Result(0) = b1
                Result(2) = b1
            End If

        ElseIf Y4 = Y3 And Math.Abs(Y3) <= rd1 Then
            Result(1) = Y3
            Result(3) = Y3

            If Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And X3 >= 0 Then
                Result(0) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
                Result(2) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            ElseIf Math.Sqrt(X3 ^ 2 + Y3 ^ 2) >= rd1 And X3 <= 0 Then
                Result(0) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
                Result(2) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And X4 >= 0 Then
                Result(0) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
                Result(2) = Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))
            ElseIf Math.Sqrt(X4 ^ 2 + Y4 ^ 2) >= rd1 And X4 <= 0 Then
                Result(0) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
                Result(2) = (Math.Sqrt(Math.Abs(rd1 ^ 2 - Y3 ^ 2))) * -1
            End If

        Else

            a1 = ((Y4 - Y3) / (X4 - X3))
            b1 = Y3 - ((Y4 - Y3) / (X4 - X3)) * X3
            C = 1 + (a1 ^ 2)
            B = (2 * a1 * b1)
            A = b1 ^ 2 - rd1 ^ 2
            If (B ^ 2) - 4 * C * A + k < 0 Then
                x11 = 0
                y11 = 0
                x22 = 0
                y22 = 0
            ElseIf (B ^ 2) - 4 * C * A < 0 Then
                x11 = -B / (2 * C)
                x22 = x11
                y11 = a1 * x11 + b1
                y22 = y11
            Else
                x11 = PlsSolution(C, B, A)
                x22 = MnsSolution(C, B, A)
                y11 = a1 * x11 + b1
                y22 = a1 * x22 + b1
            End If

            D = 1
            If X3 < x11 And X4 < x11 Then
                D = 2
            ElseIf X3 > x11 And X4 > x11 Then
                D = 2

            ElseIf JdgLineIntSec(X1, Y1, X2, Y2, 0, 0, x11, y11) = False Then
                D = 2
            End If
            If D = 1 Then
                Result(0) = x11
                Result(1) = y11
                Result(2) = x11
                Result(3) = y11
            End If
            If D = 2 Then
                Result(0) = x22
                Result(1) = y22
                Result(2) = x22
                Result(3) = y22
            End If

        End If

        Return Result

    End Function

    '判定
    Public Function JdgPntInPoly(
        ByVal X1 As Double,
        ByVal Y1 As Double
    ) As Boolean
        ' Point-in-polygon over the Shared boundary: it first rebuilds closed vertices from the
        ' stored edges, then returns True if the point lies within the 1-unit band of any edge,
        ' and otherwise counts crossings of a long segment from the point, an odd count meaning
        ' inside.
        Dim Result As Boolean
        Dim x11, x12, y12, lx1, ly1, lx2, ly2, X3, Y3, X4, Y4 As Double
        Dim i, J, cnt, cntchk, P As Integer
        Dim Result2(3) As Double

        Result = False
        P = BoundNm
        Dim Points1(P) As Double
        Dim Points2(P) As Double
        Dim Points3(P) As Double
        Dim Points4(P) As Double

        ' Each edge i is joined with edge i + 1: the joining vertex becomes the end of new edge i
        ' (Points3, Points4) and the start of new edge i + 1 (Points1, Points2), so gaps or
        ' overshoots between stored edges are closed.
        For i = 0 To P - 1
            lx1 = stLineX1(i)
            ly1 = stLineY1(i)
            lx2 = stLineX2(i)
            ly2 = stLineY2(i)
            X3 = stLineX1(i + 1)
            Y3 = stLineY1(i + 1)
            X4 = stLineX2(i + 1)
            Y4 = stLineY2(i + 1)
            ' Exact equality means the edges already meet and the stored point is kept.
            If lx2 = X3 And ly2 = Y3 Then
                Points3(i) = lx2
                Points4(i) = ly2
                Points1(i + 1) = X3
                Points2(i + 1) = Y3
            Else
                J = 0
                ' Otherwise the vertex is the intersection of the two edges' lines; for parallel
                ' edges LineIntSec returns the end of edge i.
                For Each objX As Double In LineIntSec(
                lx1, ly1, lx2, ly2, X3, Y3, X4, Y4)
                    Result2(J) = objX
                    J = J + 1

                Next
                Points3(i) = Result2(0)
                Points4(i) = Result2(1)
                Points1(i + 1) = Result2(0)
                Points2(i + 1) = Result2(1)
            End If

        Next i

        '最後の辺の結び作成
        i = P
        ' Closing join of the last edge with edge 0, giving the end of the last new edge and the
        ' start of new edge 0.
        lx1 = stLineX1(P)
        ly1 = stLineY1(P)
        lx2 = stLineX2(P)
        ly2 = stLineY2(P)
        X3 = stLineX1(0)
        Y3 = stLineY1(0)
        X4 = stLineX2(0)
        Y4 = stLineY2(0)
        If lx2 = X3 And ly2 = Y3 Then

            Points3(P) = lx2
            Points4(P) = ly2
            Points1(0) = X3
            Points2(0) = Y3
        Else
            J = 0
            For Each objX As Double In LineIntSec(
                lx1, ly1, lx2, ly2, X3, Y3, X4, Y4)
                Result2(J) = objX
                J = J + 1

            Next
            Points3(P) = Result2(0)
            Points4(P) = Result2(1)
            Points1(0) = Result2(0)
            Points2(0) = Result2(1)
        End If

        'y方向に等間隔に線分を左右させる
        x11 = 1000000
        ' The test segment runs from the point to (X1 + 1000000, Y1 + 3787), so edges lying wholly
        ' beyond it are not counted.
        x12 = X1 + x11
        y12 = Y1 + 3787
        cntchk = 0


        cnt = 0
        For i = 0 To P
            lx1 = Points1(i)
            ly1 = Points2(i)
            lx2 = Points3(i)
            ly2 = Points4(i)
            '線上にあるなら真
            If JdgLineSegPoint(
                                     X1, Y1, lx1, ly1, lx2, ly2) = True Then
                ' A point within JdgLineSegPoint's band of any rebuilt edge counts as inside, and
                ' the crossing count is skipped.
                Result = True
                cntchk = 1
            End If
        Next i

        If cntchk = 0 Then
            For i = 0 To P

                lx1 = Points1(i)
                ly1 = Points2(i)
                lx2 = Points3(i)
                ly2 = Points4(i)
                ' JdgLineIntSecS counts only strict interior crossings, so a test segment passing
                ' exactly through a vertex counts for neither edge there.
                If JdgLineIntSecS(X1, Y1, x12, y12, lx1, ly1, lx2, ly2) = True Then
                    cnt += 1
                Else
                End If
            Next i

            ' From a point inside a square the segment leaves through one side, count 1, True;
            ' from a point to its left it enters and leaves, count 2, False.
            If cnt Mod 2 = 0 Then   '偶数なら偽、奇数なら真
            Else
                Result = True
            End If
        End If

        Return Result

    End Function

    '判定2
    Public Function JdgPntInPoly2(
        ByVal X1 As Double,
        ByVal Y1 As Double
    ) As Boolean
        ' Lighter point-in-polygon: counts strict crossings with the stored edges as they are,
        ' without rebuilding vertices or testing the boundary band, so a point on an edge gets
        ' whatever the crossing parity gives.
        Dim Result As Boolean
        Dim x11, x12, y12, lx1, ly1, lx2, ly2 As Double
        Dim i, cnt, P As Integer

        Result = False
        P = BoundNm

        'x方向に等間隔に線分を左右させる
        x11 = 1000000
        x12 = X1 + x11
        y12 = Y1 + 3787
        cnt = 0
        ' Reads edges 0 to BoundNm, so LineBoundary must have sized the arrays.
        For i = 0 To P
            lx1 = stLineX1(i)
            ly1 = stLineY1(i)
            lx2 = stLineX2(i)
            ly2 = stLineY2(i)
            If JdgLineIntSecS(X1, Y1, x12, y12, lx1, ly1, lx2, ly2) = True Then
                cnt += 1
            Else
            End If
        Next

        If cnt Mod 2 = 0 Then   '偶数なら偽、奇数なら真
        Else
            Result = True
        End If

        Return Result

    End Function

    '同一角度判定
    Public Function JdgSameAngle(
        ByVal r1 As Double,
        ByVal r2 As Double
    ) As Boolean
        ' True when r1 and r2, in radians, differ by 0, ±π or ±2π within 0.0001, meaning lines of
        ' the same or opposite direction: π/4 and 5π/4 return True, π/4 and 3π/4 return False, and
        ' differences of 3π or more are not matched.
        Dim Result As Boolean
        Dim pi As Double

        pi = Math.Atan(1) * 4
        '同じ値ならTrue     
        Result = False
        If Math.Abs(r1 - r2) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 - r2 + pi) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 - r2 - pi) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 + pi - r2) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 - pi - r2) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 + pi - r2 + pi) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 + pi - r2 - pi) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 - pi - r2 + pi) < 0.0001 Then
            Result = True
        ElseIf Math.Abs(r1 - pi - r2 - pi) < 0.0001 Then
            Result = True
        End If

        Return Result
    End Function

    '平行判定
    Public Function JdgParallelL(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean
        ' Parallel test on slopes with tolerance 0.02: two exactly vertical segments are parallel,
        ' and one vertical with one not vertical are not.
        Dim Result As Boolean
        Dim a1, a2 As Double

        'X2,Y2,X4,Y4:ラインの終点座標
        'X1,Y1,X3,Y3:ラインの始点座標

        If X2 - X1 = 0 Then
            If X4 - X3 = 0 Then
                Result = True
            Else
                Result = False
            End If
        ElseIf X4 - X3 = 0 Then
            If X2 - X1 = 0 Then
                Result = True
            Else
                Result = False
            End If

        Else

            '傾き算出
            a1 = (Y2 - Y1) / (X2 - X1)
            ' Slopes are compared by absolute difference, so the allowed angle shrinks as lines
            ' steepen: slopes 0 and 0.02, about 1.1° apart, pass, while slopes 100 and 100.03 fail
            ' though they differ by a far smaller angle.
            a2 = (Y4 - Y3) / (X4 - X3)

            '判定
            If Math.Abs(a1 - a2) <= 0.02 Then
                Result = True
            Else
                Result = False
            End If
        End If

        Return Result
    End Function

    '平行判定
    Public Function JdgParallel(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double
    ) As Boolean
        ' Same slope comparison as JdgParallelL with tolerance 0.0001.
        Dim Result As Boolean
        Dim a1, a2 As Double

        'X2,Y2,X4,Y4:ラインの終点座標
        'X1,Y1,X3,Y3:ラインの始点座標

        If X2 - X1 = 0 Then
            If X4 - X3 = 0 Then
                Result = True
            Else
                Result = False
            End If
        ElseIf X4 - X3 = 0 Then
            If X2 - X1 = 0 Then
                Result = True
            Else
                Result = False
            End If

        Else

            '傾き算出
            a1 = (Y2 - Y1) / (X2 - X1)
            a2 = (Y4 - Y3) / (X4 - X3)

            '判定
            If Math.Abs(a1 - a2) <= 0.0001 Then
                Result = True
            Else
                Result = False
            End If
        End If

        Return Result
    End Function

    '2線の中間線作成
    Public Function MidLineMake(
        ByVal X1 As Double,
        ByVal Y1 As Double,
        ByVal X2 As Double,
        ByVal Y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByVal Lng As Double
    ) As Double() 'Xx,Yx,Ex,Ey,角度
        ' Builds a line bisecting two lines and returns (start x, start y, end x, end y, angle):
        ' for crossing lines it starts at their intersection and runs Lng along the bisecting
        ' direction, Result(4) holding the turn applied. Parallel lines with the same direction or
        ' a shared start have their own cases, and other parallel pairs leave Result all zeros.
        Dim IsParallel As Boolean
        Dim Result(4) As Double
        Dim PointX1, PointY1, a1, a2 As Double
        Dim UnitVct1 As New PointType
        Dim UnitVct2 As New PointType
        Dim pi, r1, r2 As Double

        pi = Math.Atan(1) * 4
        ' Parallel detection repeats JdgParallel: an exact vertical check, then slopes within
        ' 0.0001.
        If X2 - X1 = 0 Then
            If X4 - X3 = 0 Then
                IsParallel = True
            Else
                IsParallel = False
            End If

        ElseIf X4 - X3 = 0 Then
            If X2 - X1 = 0 Then
                IsParallel = True
            Else
                IsParallel = False
            End If
        Else
            '傾き算出
            a1 = (Y2 - Y1) / (X2 - X1)
            a2 = (Y4 - Y3) / (X4 - X3)

            '判定
            If Math.Abs(a1 - a2) <= 0.0001 Then
                IsParallel = True
            Else
                IsParallel = False
            End If

        End If

        ' Unit directions of both lines; PointType serves here only as a holder for vector
        ' components.
        UnitVct1.ptX = AxisToUnitC(X1, Y1, X2, Y2).amtX
        UnitVct1.ptY = AxisToUnitC(X1, Y1, X2, Y2).amtY

        UnitVct2.ptX = AxisToUnitC(X3, Y3, X4, Y4).amtX
        UnitVct2.ptY = AxisToUnitC(X3, Y3, X4, Y4).amtY

        If IsParallel = True Then
            '同じベクタ
            If Math.Abs(UnitVct1.ptX - UnitVct2.ptX) < 0.0001 And Math.Abs(UnitVct1.ptY - UnitVct2.ptY) < 0.0001 Then
                ' Parallel and pointing the same way: the line starts halfway between the two
                ' start points and runs Lng along the shared direction, with Result(4) set to π.
                Result(0) = (X1 + X3) / 2
                Result(1) = (Y1 + Y3) / 2
                Result(2) = (X1 + X3) / 2 + Lng * UnitVct1.ptX
                Result(3) = (Y1 + Y3) / 2 + Lng * UnitVct1.ptY
                Result(4) = pi

                Return Result
            End If
            ' Parallel with a shared start point, so the directions are opposite: the result is a
            ' segment of length Lng centred on P1 across the first line, with Result(4) = 2π.
            If Math.Abs(X1 - X3) < 0.0001 And Math.Abs(Y1 - Y3) < 0.0001 Then
                Result(0) = X1 + Lng / 2 * NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtX * -1
                Result(1) = Y1 + Lng / 2 * NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtY * -1
                Result(2) = X1 + Lng / 2 * NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtX
                Result(3) = Y1 + Lng / 2 * NormalVectorRC(AxisToUnitC(X1, Y1, X2, Y2)).amtY
                Result(4) = pi * 2
            End If

            '平行ラインの場合
        Else


            '平行じゃない場合
            '交点算出
            PointX1 = LineIntSecC(X1, Y1, X2, Y2, X3, Y3, X4, Y4).ptX
            ' Both coordinates come from the same LineIntSecC arguments, so they describe one
            ' intersection point.
            PointY1 = LineIntSecC(X1, Y1, X2, Y2, X3, Y3, X4, Y4).ptY

            '角度差分算出
            r1 = SegAngle(X1, Y1, X2, Y2, X3, Y3, X4, Y4)


            '平行じゃない場合
            If r1 < pi Then
                ' SegAngle under π: the bisector direction is the first line's direction turned
                ' clockwise by (π − r1) / 2. (0,0)→(1,0) and (0,0)→(0,−1) give r1 = π/2, a turn of
                ' π/4 and the direction (0.707, −0.707).
                r2 = (pi - r1) / 2

                ' The Vector property is overwritten with the first line's unit direction as
                ' rotation input.
                Vector.amtX = UnitVct1.ptX
                Vector.amtY = UnitVct1.ptY

                Result(0) = PointX1
                Result(1) = PointY1
                Result(2) = PointX1 + Lng * VctRotationWC(Vector, r2).amtX
                Result(3) = PointY1 + Lng * VctRotationWC(Vector, r2).amtY
                Result(4) = r2

            ElseIf r1 > pi Then
                ' SegAngle over π: turned counterclockwise by (r1 − π) / 2; (0,0)→(10,0) and
                ' (0,0)→(0,10) give 3π/2, a turn of π/4 and the direction (0.707, 0.707).
                r2 = (r1 - pi) / 2

                Vector.amtX = UnitVct1.ptX
                Vector.amtY = UnitVct1.ptY

                Result(0) = PointX1
                Result(1) = PointY1
                Result(2) = PointX1 + Lng * VctRotationC(Vector, r2).amtX
                Result(3) = PointY1 + Lng * VctRotationC(Vector, r2).amtY
                Result(4) = r2

            End If

        End If

        Return Result

    End Function

    '指定線が交わる（重なる）面積を算出
    Public Function ChckLine(
    ) As Boolean
        ' Offsets every boundary edge 1000 units to its right, rejoins neighbouring offset edges
        ' into a new ring, and returns True when that ring's area is positive and smaller than the
        ' boundary's own. With y up, right is inward for a clockwise boundary: a 10000 by 10000
        ' clockwise square gives an 8000 by 8000 ring, areas 100 and 64 after scaling, and True,
        ' while the same square stored counterclockwise grows and returns False.
        Dim Result As Boolean

        Dim i, j, o, m, chk As Integer
        Dim x1, y1, x2, y2, x3, y3, x4, y4 As Double
        Dim myobj As Object
        Dim LineSeg1(3) As Double
        Dim LineSeg2(3) As Double
        Dim OffsetLng, OffsetArea, BaseArea As Double
        ' Offset distance in coordinate units.
        OffsetLng = 1000 '1000mm拡張（平行移動１リニアとオフセット率によってもっと短くても大丈夫）

        'バインドmaxLine算出
        Dim MyTestLine As New LineType2(BoundNm)

        For i = 0 To BoundNm
            MyTestLine.X1(i) = stLineX1(i)
            MyTestLine.Y1(i) = stLineY1(i)
            MyTestLine.X2(i) = stLineX2(i)
            MyTestLine.Y2(i) = stLineY2(i)
        Next i


        Dim P2 As Integer
        ' P2 is the number of boundary edges.
        P2 = BoundNm + 1
        ' Room for up to two ring edges per boundary edge, indices 0 to 2·P2 − 1, since a join may
        ' insert an extra connecting edge.
        Dim NewLine As New LineType2(P2 * 2 - 1)
        Dim Points(P2 - 1) As Integer

        '元となる面積
        BaseArea = Math.Abs(AreaCalC(MyTestLine, BoundNm) / 1000000)

        ' Pass i offsets edge i − 1 and joins it with edge i, wrapping to edge 0 on the last pass.
        For i = 1 To P2
            x1 = MyTestLine.X1(i - 1)
            y1 = MyTestLine.Y1(i - 1)
            x2 = MyTestLine.X2(i - 1)
            y2 = MyTestLine.Y2(i - 1)
            j = 0
            For Each myobj In VecParaMoveRight(
                               x1, y1, x2, y2, OffsetLng)
                LineSeg1(j) = myobj
                j = j + 1

            Next
            x1 = LineSeg1(0)
            y1 = LineSeg1(1)
            x2 = LineSeg1(2)
            y2 = LineSeg1(3)

            If Not i = P2 Then
                x3 = MyTestLine.X1(i - 1 + 1)
                y3 = MyTestLine.Y1(i - 1 + 1)
                x4 = MyTestLine.X2(i - 1 + 1)
                y4 = MyTestLine.Y2(i - 1 + 1)

                m = 0
                ' LineSeg1 is re-created before reuse; the first offset edge's coordinates were
                ' already copied into x1 to y2.
                ReDim LineSeg1(3)
                For Each myobj In VecParaMoveRight(
                                   x3, y3, x4, y4, OffsetLng)
                    LineSeg1(m) = myobj
                    m = m + 1

                Next
                x3 = LineSeg1(0)
                y3 = LineSeg1(1)
                x4 = LineSeg1(2)
                y4 = LineSeg1(3)

                o = 0
                ' When this holds, the two offset lines are joined at their intersection;
                ' JdgLineIntSec2 reports whether the offset segments touch, allowing 0.0001 of a
                ' length past their ends.
                If JdgLineIntSec2(x1, y1, x2, y2, x3, y3, x4, y4) = True Or (
                    Points(i - 1) <> 1 And Points(i - 1 + 1) <> 1) Or (
                   Points(i - 1) = 1 And Points(i - 1 + 1) = 1) Then
                    For Each myobj In LineIntSec(
                        x1, y1, x2, y2, x3, y3, x4, y4)
                        LineSeg2(o) = myobj
                        o = o + 1

                    Next
                    ' chk counts connecting edges inserted so far and shifts every later index by
                    ' that much.
                    NewLine.X2(i - 1 + chk) = LineSeg2(0)
                    NewLine.Y2(i - 1 + chk) = LineSeg2(1)
                    NewLine.X1(i - 1 + 1 + chk) = LineSeg2(0)
                    NewLine.Y1(i - 1 + 1 + chk) = LineSeg2(1)
                Else
                    ' Otherwise the ring keeps both offset ends and adds a connecting edge between
                    ' them, shifting later indices by one more.
                    NewLine.X2(i - 1 + chk) = x2
                    NewLine.Y2(i - 1 + chk) = y2
                    NewLine.X1(i - 1 + 1 + chk) = x2
                    NewLine.Y1(i - 1 + 1 + chk) = y2

                    NewLine.X2(i - 1 + 1 + chk) = x3
                    NewLine.Y2(i - 1 + 1 + chk) = y3
                    NewLine.X1(i - 1 + 2 + chk) = x3
                    NewLine.Y1(i - 1 + 2 + chk) = y3

                    chk += 1
                End If
            ElseIf i = P2 Then
                ' The last pass joins with edge 0, whose start is stored at index 0 of the ring.
                x3 = MyTestLine.X1(0)
                y3 = MyTestLine.Y1(0)
                x4 = MyTestLine.X2(0)
                y4 = MyTestLine.Y2(0)

                m = 0
                ReDim LineSeg1(3)
                For Each myobj In VecParaMoveRight(
                               x3, y3, x4, y4, OffsetLng)
                    LineSeg1(m) = myobj
                    m = m + 1

                Next
                x3 = LineSeg1(0)
                y3 = LineSeg1(1)
                x4 = LineSeg1(2)
                y4 = LineSeg1(3)

                o = 0
                If JdgLineIntSec2(x1, y1, x2, y2, x3, y3, x4, y4) = True Or (
                   Points(i - 1) <> 1 And Points(0) <> 1) Or (
                   Points(i - 1) = 1 And Points(0) = 1) Then
                    For Each myobj In LineIntSec(
                        x1, y1, x2, y2, x3, y3, x4, y4)
                        LineSeg2(o) = myobj
                        o += 1
                    Next
                    NewLine.X2(i - 1 + chk) = LineSeg2(0)
                    NewLine.Y2(i - 1 + chk) = LineSeg2(1)
                    NewLine.X1(0) = LineSeg2(0)
                    NewLine.Y1(0) = LineSeg2(1)

                Else
                    NewLine.X2(i - 1 + chk) = x2
                    NewLine.Y2(i - 1 + chk) = y2
                    NewLine.X1(i - 1 + 1 + chk) = x2
                    NewLine.Y1(i - 1 + 1 + chk) = y2

                    NewLine.X2(i - 1 + 1 + chk) = x3
                    NewLine.Y2(i - 1 + 1 + chk) = y3
                    NewLine.X1(0) = x3
                    NewLine.Y1(0) = y3

                    chk += 1
                End If
            End If
        Next i

        ' Counts ring slots whose start is exactly (0, 0), which includes every slot never
        ' written.
        o = 0
        P2 = P2 * 2 - 1
        For i = 0 To P2
            If NewLine.X1(i) = 0 And NewLine.Y1(i) = 0 Then
                o += 1
            End If
        Next
        ' ReDim Preserve keeps the first P2 − o + 1 slots and removes from the end; with four
        ' edges and no inserts, slots 0 to 3 are filled, o is 4, and 7 − 4 = 3 keeps exactly
        ' those.
        If P2 - o > 0 Then
            ReDim Preserve NewLine.X1(P2 - o)
            ReDim Preserve NewLine.Y1(P2 - o)
            ReDim Preserve NewLine.X2(P2 - o)
            ReDim Preserve NewLine.Y2(P2 - o)
        Else
            ReDim Preserve NewLine.X1(0)
            ReDim Preserve NewLine.Y1(0)
            ReDim Preserve NewLine.X2(0)
            ReDim Preserve NewLine.Y2(0)
        End If

        ' Both areas are divided by 1,000,000, which leaves the comparison unchanged.
        OffsetArea = Math.Abs(AreaCalC(
         NewLine, P2 - o)) / 1000000
        ' A ring whose area is zero, or one that grew, returns False.
        If OffsetArea > 0 And BaseArea > OffsetArea Then
            Result = True
        Else
            Result = False
        End If


        Return Result

    End Function
End Class
