Module algebra
    ''' <summary>
    ''' Returns (-b + sqrt(b*b - 4ac)) / 2a; for a=1, b=-3, c=2 that is (3+1)/2 = 2.
    ''' </summary>
    Public Function SolveTrinomialPos(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Dim Ans As Double, Discname As Double, sum As Double, prodac As Double, solvedisc As Double

        Discname = b * -1
        Ans = b * b
        prodac = 4 * a * c
        sum = (Ans - prodac)
        ' A negative discriminant makes Math.Sqrt return NaN, so the root is NaN rather than an
        ' exception.
        solvedisc = Math.Sqrt(sum)
        Ans = Discname + solvedisc
        Dim anss As Double = Ans / (2 * a)
        SolveTrinomialPos = anss
    End Function

    ''' <summary>
    ''' Same steps with the root subtracted; the example above gives 1.
    ''' </summary>
    Public Function SolveTrinomialNeg(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Dim Ans As Double, Discname As Double, sum As Double, prodac As Double, solvedisc As Double

        Discname = b * -1
        Ans = b * b
        prodac = 4 * a * c
        sum = (Ans - prodac)
        solvedisc = Math.Sqrt(sum)
        Ans = Discname - solvedisc
        Dim anss As Double = Ans / (2 * a)
        SolveTrinomialNeg = anss
    End Function

End Module
