''' <summary>
''' Runs small XMLmosaic programs through the interpreter part. Each test writes a Program class
''' whose Main holds the statements, plus a Solution.xml naming it. It then types the answers and
''' compares the printed lines. In these programs ( stands for &lt;, ) for &gt;, and a leading !
''' negates a test. Branch and loop bodies are statement lists in brackets, separated by colons.
''' </summary>
Public Class InterpreterTests
    ''' <summary>
    ''' Runs a solution whose Program class holds Main and returns what its statements print.
    ''' </summary>
    Shared Function RunMain(Folder As String, Main As String, Optional Input As String = "") As String()
        WriteClass(Folder, "Program", "void Main(){" & vbLf & Main & vbLf & "}")
        ' A test that already wrote its own Solution.xml, with more classes included, keeps it.
        If Not File.Exists(Path.Combine(Folder, "Solution.xml")) Then WriteSolution(Folder, "Program")
        ' The first typed line names the solution file; the rest answer Console.ReadLine.
        Dim Output = Run(ExePath("004_XMLmosaicInterpreter", "XMLmosaicInterpreter.exe"), "Solution.xml" & vbLf & Input, Folder, IOMap:=True)
        ' The first two output lines are skipped and blank lines are dropped, leaving only what
        ' the statements print.
        Return Lines(Output).Skip(2).Where(Function(l) l <> "").ToArray()
    End Function

    <Fact>
    Public Sub VariablesExpressionsAndConsoleOutput()
        Dim Printed = RunMain(NewFolder(), "
    string name;
    double r;
    int n;
    string msg;
    name = Console.ReadLine();
    n = 2 + 3 * 4;
    r = Sqrt|16 + Pi|;
    msg = 'Hi ' + name + ', n is ' + n;
    Console.WriteLine(msg);
    Console.WriteLine(r);
    Console.WriteLine(n - 10 / 4);
    Console.WriteLine(2.5);
    Console.WriteLine('Side (cm)');", "Ada" & vbLf)
        ' 2 + 3 * 4 gives 14, so multiplication binds first. Sqrt|16 + Pi| is 4 + 3.14159..., and
        ' n - 10 / 4 is 14 - 2.5 = 11.5.
        Assert.Equal({"Hi Ada, n is 14", "7.14159265358979", "11.5", "2.5", "Side (cm)"}, Printed)
    End Sub

    <Theory>
    <InlineData("1", "one|2|3|end 1")>
    <InlineData("5", "more|end 1")>
    <InlineData("0", "less|1|2|3|end 1")>
    Public Sub IfElseIfElseAndBothLoops(Start As String, Expected As String)
        ' Start 1 prints one, then the until loop prints 2 and 3 and the while loop brings i back
        ' to 1. Start 5 skips the until loop. Start 0 prints less, then 1, 2 and 3.
        Dim Printed = RunMain(NewFolder(), "
    int i;
    i = Console.ReadLine();
    if i == 1 [Console.WriteLine('one')]elseif i ) 1 [Console.WriteLine('more')]else[Console.WriteLine('less')];
    do until i )= 3 [i = i + 1:Console.WriteLine(i)];
    do while i ) 1 [i = i - 1];
    Console.WriteLine('end ' + i);", Start & vbLf)
        Assert.Equal(Expected.Split("|"c), Printed)
    End Sub

    <Fact>
    Public Sub LoopsCompareStringValues()
        ' s grows from a to aaa before the until test holds. The while loop runs once, so a quoted
        ' value holding a space compares whole.
        Dim Printed = RunMain(NewFolder(), "
    string s;
    string t;
    s = 'a';
    t = 'a b';
    do until s == 'aaa' [s = s + 'a'];
    Console.WriteLine(s);
    do while s != t [s = t];
    Console.WriteLine(s);")
        Assert.Equal({"aaa", "a b"}, Printed)
    End Sub

    <Fact>
    Public Sub ComparisonOperators()
        ' Only tests that hold print. 3 !( 3 holds because 3 is not below 3, while 2 !( 3 and
        ' 'abc' !like 'a*' do not.
        Dim Printed = RunMain(NewFolder(), "
    if 2 ( 3 [Console.WriteLine('lt')];
    if 3 (= 3 [Console.WriteLine('le')];
    if 3 ) 3 [Console.WriteLine('gt')];
    if 2 != 3 [Console.WriteLine('ne')];
    if 4 !)= 5 [Console.WriteLine('not ge')];
    if 3 !( 3 [Console.WriteLine('not lt')];
    if 3 !) 3 [Console.WriteLine('not gt')];
    if 2 !( 3 [Console.WriteLine('2 not lt 3')];
    if 'abc' like 'a*' [Console.WriteLine('like')];
    if 'abc' !like 'a*' [Console.WriteLine('not like')];")
        Assert.Equal({"lt", "le", "ne", "not ge", "not lt", "not gt", "like"}, Printed)
    End Sub

    <Fact>
    Public Sub ACallIntoAnIncludedClassReturnsItsValue()
        Dim Folder = NewFolder()
        ' Calc's parameters are separated by semicolons, and its methods call each other by class
        ' name. Sum returns an expression without a local variable.
        WriteClass(Folder, "Calc", "double Add(double a; double b){
    double c;
    c = a + b;
    return c;
    }", "void Show(string t){
    Console.WriteLine('Show ' + t);
    }", "string Describe(double v){
    string w;
    double x;
    x = Calc.Add(v, v);
    Calc.Show('x');
    w = 'twice is ' + x;
    return w;
    }", "double Sum(double p; double q){
    return p + q;
    }")
        WriteSolution(Folder, "Program", "Calc")
        Dim Printed = RunMain(Folder, "
    double d;
    string s;
    d = Calc.Add(2, 3.5);
    Console.WriteLine(d);
    s = 'Sum ' + Calc.Add(1, 2);
    Console.WriteLine(s);
    Calc.Show('done');
    s = Calc.Describe(4);
    Console.WriteLine(s);
    d = Calc.Sum(2, 3);
    Console.WriteLine(d);")
        ' Calc.Add(1, 2) joined to text prints Sum 3. Describe's own call to Show prints Show x
        ' before its returned text.
        Assert.Equal({"5.5", "Sum 3", "Show done", "Show x", "twice is 8", "5"}, Printed)
    End Sub

    <Fact>
    Public Sub FileSystemCallsWriteAppendAndReadAFile()
        Dim Folder = NewFolder()
        ' WriteAllText appends when its third argument is True, so writing ab and then cd gives
        ' abcd, both when read back and on disk.
        Dim Printed = RunMain(Folder, "
    string t;
    FileSystem.CreateDirectory('out');
    FileSystem.WriteAllText('out\a.txt', 'ab', False);
    FileSystem.WriteAllText('out\a.txt', 'cd', True);
    t = FileSystem.ReadAllText('out\a.txt');
    Console.WriteLine(t);")
        Assert.Equal({"abcd"}, Printed)
        Assert.Equal("abcd", File.ReadAllText(Path.Combine(Folder, "out", "a.txt")))
    End Sub

    <Fact>
    Public Sub AStringValueKeepsItsEqualsSign()
        ' Only the first = splits the name from the value, so 'a=b' keeps its =, and 25 joined
        ' with + becomes text.
        Dim Printed = RunMain(NewFolder(), "
    string s;
    int x;
    s = 'a=b';
    Console.WriteLine(s);
    x = 25;
    s = 'v=' + x;
    Console.WriteLine(s);")
        Assert.Equal({"a=b", "v=25"}, Printed)
    End Sub
End Class
