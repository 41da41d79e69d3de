''' <summary>
''' Computes a circle's area as pi times the radius squared.
''' </summary>
Module circle
    Public Function Area(ByVal r As Double) As Double
        Dim Ans As Double, temp as Double
        temp = r*r 
        Ans = (Math.PI * temp)
        Area = Ans
    End Function

End Module
