''' <summary>
''' Returns the two roots of a x squared plus b x plus c by the quadratic formula, one taking the
''' plus square root and the other the minus.
''' </summary>
Module algebra
    Public Function SolveTrinomialPos(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Dim Ans As Double, MinusB As Double, Disc As Double, prodac As Double, solvedisc As Double

        MinusB = b * -1
        Ans = b * b
        prodac = 4 * a * c
        Disc = (Ans - prodac)
        ' A negative discriminant makes Math.Sqrt return NaN, so the root is NaN; for a=1, b=-3,
        ' c=2, Disc is 1 and the roots are 2 and 1.
        solvedisc = Math.Sqrt(Disc)
        Ans = MinusB + solvedisc
        SolveTrinomialPos = Ans / (2 * a)
    End Function

    Public Function SolveTrinomialNeg(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Dim Ans As Double, MinusB As Double, Disc As Double, prodac As Double, solvedisc As Double

        MinusB = b * -1
        Ans = b * b
        prodac = 4 * a * c
        Disc = (Ans - prodac)
        solvedisc = Math.Sqrt(Disc)
        Ans = MinusB - solvedisc
        SolveTrinomialNeg = Ans / (2 * a)
    End Function

End Module
