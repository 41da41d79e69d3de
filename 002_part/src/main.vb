''' <summary>
''' Runs a console session that, in fixed order, prompts for numbers and prints the result of each
''' arithmetic operation, then the two quadratic roots, then a circle's area. Each step reads its
''' own inputs, and the arithmetic steps forward them to one shared Arithmetic instance. The final
''' ReadKey keeps the window open until a key is pressed.
''' </summary>
Module main
    Dim Arit As New Arithmetic

    Sub Main()
        Console.WriteLine("Hello Maths")
        Add()
        Subtract()
        Multiply()
        Divide()
        alg()
        carea()
        Console.ReadKey()
    End Sub

    Sub alg()
        Dim a, b, c, ans1, ans2 As Double
        Console.WriteLine("Quadratic Solution")
        Console.WriteLine("Enter a")
        ' The string from ReadLine is converted to Double implicitly, which throws
        ' InvalidCastException on empty or non-numeric text.
        a = Console.ReadLine()
        Console.WriteLine("Enter b")
        b = Console.ReadLine()
        Console.WriteLine("Enter c")
        c = Console.ReadLine()
        ans1 = SolveTrinomialPos(a, b, c)
        ' Both roots use the same a, b and c, so a zero discriminant prints the same value twice.
        ans2 = SolveTrinomialNeg(a, b, c)
        Console.WriteLine("The solutions for x are " & ans1 & " and " & ans2)
    End Sub

    Sub Add()
        Dim num As Double, x As Double, y As Double
        Console.WriteLine("+")
        Console.WriteLine("Enter Num1")
        x = Console.ReadLine()
        Console.WriteLine("Enter Num2")
        y = Console.ReadLine()
        ' Called through the Arit field because this module's own Add sub would otherwise hide
        ' Arithmetic.Add.
        num = Arit.Add(x, y)
        Console.WriteLine("The answer is " & num)
    End Sub
    Sub Subtract()
        Dim num As Double, x As Double, y As Double
        Console.WriteLine("-")
        Console.WriteLine("Enter Num1")
        x = Console.ReadLine()
        Console.WriteLine("Enter Num2")
        y = Console.ReadLine()
        num = Arit.Subtract(x, y)
        Console.WriteLine("The answer is " & num)
    End Sub
    Sub Multiply()
        Dim num As Double, x As Double, y As Double
        Console.WriteLine("*")
        Console.WriteLine("Enter Num1")
        x = Console.ReadLine()
        Console.WriteLine("Enter Num2")
        y = Console.ReadLine()
        num = Arit.Multiply(x, y)
        Console.WriteLine("The answer is " & num)
    End Sub
    Sub Divide()
        Dim num As Double, x As Double, y As Double
        Console.WriteLine("/")
        Console.WriteLine("Enter Num1")
        x = Console.ReadLine()
        Console.WriteLine("Enter Num2")
        y = Console.ReadLine()
        num = Arit.Divide(x, y)
        Console.WriteLine("The answer is " & num)
    End Sub

    Sub carea()
        Dim r as Double, ans as double
        Console.WriteLine("Area of Circle")
        Console.WriteLine("Please enter the radius")
        r = Console.ReadLine()
        ' Squaring the radius means a negative radius still gives a positive area, e.g. -2 gives
        ' about 12.566.
        ans = circle.Area(r)
        Console.WriteLine("The answer is " & ans)
    End Sub

End Module
