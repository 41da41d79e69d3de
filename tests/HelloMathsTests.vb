''' <summary>
''' Feeds the 002_part app its answers, one per line, and checks every line starting with The, in
''' order. The last answer, 12.566..., is pi times 2 squared.
''' </summary>
Public Class HelloMathsTests
    <Fact>
    Public Sub ArithmeticRootsAndCircleArea()
        Dim Output = Run(ExePath("002_part", "App.exe"), "1\n2\n5\n3\n4\n6\n8\n2\n1\n-3\n2\n2\n".Replace("\n", vbLf), NewFolder())
        Dim Answers = Lines(Output).Where(Function(l) l Like "The *").ToArray()
        Assert.Equal({"The answer is 3", "The answer is 2", "The answer is 24", "The answer is 4",
                      "The solutions for x are 2 and 1", "The answer is 12.5663706143592"}, Answers)
    End Sub
End Class
