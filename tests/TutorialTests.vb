''' <summary>
''' Feeds the 003_part walkthrough its typed answers and checks the printed echo, name lines,
''' answers, condition messages and the four counting loops.
''' </summary>
Public Class TutorialTests
    <Fact>
    Public Sub TheWalkthroughPrintsWhatTheAnswersGiveIt()
        ' The answers are, in order: a line to echo, a name and age, a first and last name, then i
        ' = 4 and x = 2. So 4 times 5 is 20, and 3 times 2 minus 3 is 3.
        Dim Output = Run(ExePath("003_part", "App.exe"), "hello there\nSam\n30\nAda\nLovelace\n4\n2\n".Replace("\n", vbLf), NewFolder())
        Dim Printed = Lines(Output)
        For Each Expected In {"hello there was entered on this very console", "Your name is Sam and you are 30 years old",
                              "Your full name is Ada Lovelace", "The answer for x is 12", "x is 12",
                              "x is less than 10", "condition has been met", "word begins with h"}
            Assert.Contains(Expected, Printed)
        Next
        ' i times 5, then 3x - 3, each after its prompt.
        Assert.Equal("20", LineAfter(Printed, "Please enter a value for i"))
        Assert.Equal("3", LineAfter(Printed, "Please enter a value for x"))
        ' The four loops after the word test: 1 to 5, 1 to 6, 1, and -1 to -4.
        Dim Loops = String.Join(" ", Printed.SkipWhile(Function(l) l <> "word begins with h").Skip(2)).Trim()
        Assert.Equal("1 2 3 4 5 ---------------------------------------------------- 1 2 3 4 5 6 " &
                     "---------------------------------------------------- 1 ---------------------------------------------------- -1 -2 -3 -4", Loops)
    End Sub
End Class
