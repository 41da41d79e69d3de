''' <summary>
''' Wraps the four basic operations on Double values so callers reach them through an instance.
''' </summary>
Class Arithmetic
    Function Add(ByVal Num1 As Double, ByVal Num2 As Double) As Double
        Dim Ans As Double
        Ans = (Num1 + Num2)
        Add = Ans
    End Function
    Function Subtract(ByVal Num1 As Double, ByVal Num2 As Double) As Double
        Dim Ans As Double
        Ans = (Num1 - Num2)
        Subtract = Ans
    End Function
    Function Multiply(ByVal Num1 As Double, ByVal Num2 As Double) As Double
        Dim Ans As Double
        Ans = (Num1 * Num2)
        Multiply = Ans
    End Function
    Function Divide(ByVal Num1 As Double, ByVal Num2 As Double) As Double
        Dim Ans As Double
        ' Division by zero follows Double rules: 1/0 gives Infinity and 0/0 gives NaN, with no
        ' exception thrown.
        Ans = (Num1 / Num2)
        Divide = Ans
    End Function

End Class
