''' <summary>
''' Runs the EBNF part with one line of code and one index answer. It checks the three rep layers
''' the part prints: the line as split into words, their word numbers and their word classes. It
''' also checks the words that the index gives back.
''' </summary>
Public Class EBNFTests
    Shared Function RunEBNF(Code As String, Index As String, Folder As String) As String
        ' The code and the index are the two typed answers, each ended by vbLf.
        Return Run(ExePath("001_EBNF", "EBNF.exe"), Code & vbLf & Index & vbLf, Folder, IOMap:=True)
    End Function

    <Fact>
    Public Sub ALineGivesItsThreeLayersAndAnIndexGivesBackItsWords()
        Dim Folder = NewFolder()
        ' The quoted 'a b' is classed as one str, and the answer 3|4 prints it back with a leading
        ' space.
        Dim Output = RunEBNF("if x == 'a b' then print(x,'c')", "3|4", Folder)
        Assert.Contains("<rep sid=""1"">if x == 'a b' then print(x,'c')</rep>", Output)
        Assert.Contains("<rep sid=""2"">0 1 2 3|4 5 6</rep>", Output)
        Assert.Contains("<rep sid=""3"">if ident == str ident func(ident,str)</rep>", Output)
        Assert.Equal(" 'a b'", LineAfter(Lines(Output), "Enter an index"))
        ' Documents\Code\xml.xml is $HOME/Code/xml.xml under MONO_IOMAP=all.
        Assert.Contains("<rep sid=""3"">", File.ReadAllText(Path.Combine(Folder, "Code", "xml.xml")))
    End Sub

    <Fact>
    Public Sub AOneWordBracketIsOneIndex()
        Dim Output = RunEBNF("x[1]=2", "1", NewFolder())
        ' x[1]=2 is split as x [1] =2, three words numbered 0 to 2, so index 1 is the bracket
        ' alone.
        Assert.Contains("<rep sid=""1"">x [1] =2</rep>", Output)
        Assert.Contains("<rep sid=""2"">0 1 2</rep>", Output)
        Assert.Equal("[1]", LineAfter(Lines(Output), "Enter an index"))
    End Sub

    <Fact>
    Public Sub ALoopBodyWithACallIsOneSpan()
        ' For 6|10 the whole bracketed loop body comes back, calls included.
        Dim Output = RunEBNF("do until i == 5 [i = i + 1:Console.WriteLine(i)]", "6|10", NewFolder())
        Assert.Contains("<rep sid=""2"">0 1 2 3 4 5 6|10</rep>", Output)
        Assert.Contains("<rep sid=""3"">ident ident ident == num  [i = ident + num</rep>", Output)
        Assert.Equal(" [i = i + 1:Console.WriteLine(i)]", LineAfter(Lines(Output), "Enter an index"))
    End Sub

    <Fact>
    Public Sub NestedCallsTheirArithmeticArgumentsAndATrailingCommentAreClassified()
        ' The trailing // text is classed as comment, and 2|6 returns the whole nested call.
        Dim Output = RunEBNF("x = f(g(a + b),h(c - d,e)) // sum it", "2|6", NewFolder())
        Assert.Contains("<rep sid=""2"">0 1 2|6 7 8 9</rep>", Output)
        Assert.Contains("<rep sid=""3"">ident = func(func(ident + ident),func(ident - ident,ident)) comment</rep>", Output)
        Assert.Equal(" f(g(a + b),h(c - d,e))", LineAfter(Lines(Output), "Enter an index"))
    End Sub

    <Fact>
    Public Sub AMissingClosingQuoteIsReportedBeforeTheIndexIsAsked()
        ' An unclosed quote makes the program throw before it asks for an index.
        Dim Output = RunEBNF("s = 'abc", "0", NewFolder())
        Assert.Contains("System.IndexOutOfRangeException", Output)
        Assert.DoesNotContain("Enter an index", Output)
    End Sub
End Class
