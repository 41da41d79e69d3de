''' <summary>
''' Drives the translator part by typed menu answers. A first answer of 1 translates a solution into
''' a VB file, and a later answer chooses whether to go on and compile it. A first answer of 2 goes
''' straight to compiling a VB file into an exe or a dll. The tests check the generated VB lines,
''' compile errors and unreadable inputs. They also check that the compiled example prints and
''' writes what the interpreter does.
''' </summary>
Public Class TranslatorTests
    Shared ReadOnly Translator As String = ExePath("005_XMLmosaicTranslator", "XMLmosaicTranslator.exe")

    Shared Function Translate(Answers As String, Folder As String) As String
        ' Answers are written with | between lines. Display keeps the X display, so the
        ' translator's windows can open instead of throwing.
        Return Run(Translator, Answers.Replace("|", vbLf) & vbLf, Folder, IOMap:=True, Display:=True)
    End Function

    <Fact>
    Public Sub TheReadmeExampleCompiledRunsAsTheInterpreterRunsIt()
        Dim Folder = NewFolder()
        Directory.CreateDirectory(Path.Combine(Folder, "example"))
        ' The example files are copied into the test's own folder, so every output lands there.
        For Each Name In {"Solution.xml", "Program.xml", "Calc.xml"}
            File.Copy(Path.Combine(Root, "example", Name), Path.Combine(Folder, "example", Name))
        Next
        ' Translates the solution, then compiles example/Solution.vb as a console program.
        Dim Output = Translate("1|example/Solution.xml|1|example/Solution.vb|exe", Folder)
        Assert.Contains("The assembly was written to example/Solution.exe", Output)

        ' Alex and 5 answer the two prompts of both the compiled and the interpreted run.
        Dim Compiled = Run(Path.Combine(Folder, "example", "Solution.exe"), "Alex" & vbLf & "5" & vbLf, Folder, IOMap:=True)
        Dim CompiledNote = File.ReadAllBytes(Path.Combine(Folder, "example", "output", "note.txt"))
        ' The compiled run's note.txt is kept and its folder deleted, so the file compared below
        ' can only come from the interpreter's run.
        Directory.Delete(Path.Combine(Folder, "example", "output"), True)
        Dim Interpreted = Run(ExePath("004_XMLmosaicInterpreter", "XMLmosaicInterpreter.exe"), "example/Solution.xml" & vbLf & "Alex" & vbLf & "5" & vbLf, Folder, IOMap:=True)

        Assert.Contains("Hello Alex, the area is 25", Compiled)
        ' With the interpreter's first two lines skipped, the rest must match the compiled
        ' program's whole output line for line.
        Assert.Equal(Lines(Interpreted).Skip(2), Lines(Compiled))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, "example", "output", "note.txt")), CompiledNote)
    End Sub

    <Fact>
    Public Sub EachStatementIsWrittenInVB()
        Dim Folder = NewFolder()
        ' One Main that uses each statement kind the loop below looks for, with a Calc class whose
        ' Twice calls Add inside its own class.
        WriteClass(Folder, "Program", "void Main(){
    string name;
    string s;
    double r;
    double d;
    int n;
    bool b;
    name = Console.ReadLine();
    s = 'a=b';
    s = 'Hi ' + name;
    r = Sqrt|16 + Pi|;
    n = n * 2 + 1;
    b = true;
    d = Calc.Add(2,3);
    Console.WriteLine(2.5);
    Console.WriteLine('Done.');
    if n ) 1 [Console.WriteLine(n)]elseif n == 1 [Console.WriteLine('one')]else[Console.WriteLine('none')];
    if n !( 1 [Console.WriteLine(n)]elseif n !) 2 [Console.WriteLine(n)];
    do until n == 3 [n = n + 1];
    do while n ) 0 [n = n - 1];
    do until n !( 3 [n = n + 1];
    do while n !) 0 [n = n - 1];
    FileSystem.CreateDirectory('out');
    FileSystem.WriteAllText('out\a.txt', s, False);
    s = FileSystem.ReadAllText('out\a.txt');
    Calc.Show(s);
    }")
        WriteClass(Folder, "Calc", "double Add(double a; double c){
    double e;
    e = a + c;
    return e;
    }", "double Twice(double x){
    double y;
    y = Calc.Add(x,x);
    return y;
    }", "void Show(string t){
    Console.WriteLine(t);
    }", "double Sum(double p; double q){
    return p + q;
    }")
        WriteSolution(Folder, "Program", "Calc")
        Translate("1|./Solution.xml|2", Folder)
        ' Translated lines end in vbCr, so splitting on it gives whole lines for Assert.Contains
        ' to match exactly.
        Dim VB = File.ReadAllText(Path.Combine(Folder, "Solution.vb")).Split(CChar(vbCr))
        ' ) maps to >, and a leading ! flips it, so !( gives >= and !) gives <=. Sqrt| and Pi|
        ' become System.Math calls, FileSystem calls gain FileIO., and Calc.Add called inside Calc
        ' loses its class name.
        For Each Expected In {"Sub Main()", "Dim name As String", "Dim r As Double", "Dim n As Integer", "Dim b As Boolean",
                              "name = Console.ReadLine()", "s = ""a=b""", "s = ""Hi "" & name",
                              "r = System.Math.Sqrt(16) + System.Math.PI", "n = n * 2 + 1", "b = true", "d = Calc.Add(2, 3)",
                              "Console.WriteLine(2.5)", "Console.WriteLine(""Done."")",
                              "If n > 1 Then", "Console.WriteLine(n)", "ElseIf n = 1 Then", "Else", "End If",
                              "Do Until n = 3", "n = n + 1", "Loop", "Do While n > 0", "n = n - 1",
                              "If n >= 1 Then", "ElseIf n <= 2 Then", "Do Until n >= 3", "Do While n <= 0", "Return p + q",
                              "FileIO.FileSystem.CreateDirectory(""out"")", "FileIO.FileSystem.WriteAllText(""out\a.txt"", s, False)",
                              "s = FileIO.FileSystem.ReadAllText(""out\a.txt"")", "Calc.Show(s)",
                              "Function Add(ByVal a As Double, ByVal c As Double) As Double", "Return e", "y = Add(x, x)",
                              "Sub Show(ByVal t As String)"}
            Assert.Contains(Expected, VB)
        Next
    End Sub

    <Fact>
    Public Sub AProjectThatCannotBeLoadedIsNotReportedAsTranslated()
        ' A missing solution must be neither reported as translated nor crash. PressEnter closes
        ' any message box the failure opens while the display is kept.
        Dim Output = Run(Translator, "1" & vbLf & "Missing.xml" & vbLf & "2" & vbLf, NewFolder(), IOMap:=True, Display:=True, PressEnter:=True)
        Assert.Contains("Now Translating XMLmosaic code to VB code", Output)
        Assert.DoesNotContain("Translation to VB code is Ready", Output)
        Assert.DoesNotContain("Unhandled Exception", Output)
    End Sub

    <Fact>
    Public Sub ACompileErrorIsPrintedWithItsLineAndNoAssemblyIsWritten()
        Dim Folder = NewFolder()
        File.WriteAllText(Path.Combine(Folder, "Bad.vb"), "Imports System" & vbLf & "Module M" & vbLf & "Sub Main()" & vbLf & "Console.WriteLine(y)" & vbLf & "End Sub" & vbLf & "End Module")
        ' Only error diagnostics are printed, in file(line) form. Bad.exe stays absent because
        ' nothing is written when the emit fails.
        Dim Output = Translate("2|Bad.vb|exe", Folder)
        Assert.Contains("Bad.vb(4) : error BC30451: 'y' is not declared.", Output)
        Assert.False(File.Exists(Path.Combine(Folder, "Bad.exe")))
    End Sub

    <Fact>
    Public Sub ALibraryIsWrittenAsADll()
        Dim Folder = NewFolder()
        File.WriteAllText(Path.Combine(Folder, "Lib.vb"), "Module M" & vbLf & "Function Two() As Integer" & vbLf & "Return 2" & vbLf & "End Function" & vbLf & "End Module")
        ' Answering dll builds a library named after the source file, with a .dll extension.
        Assert.Contains("The assembly was written to Lib.dll", Translate("2|Lib.vb|dll", Folder))
        Assert.True(File.Exists(Path.Combine(Folder, "Lib.dll")))
    End Sub

    <Fact>
    Public Sub AVBFileThatCannotBeReadIsReported()
        ' A missing file is caught while reading, before any compile, and reported as a message.
        Dim Output = Translate("2|Missing.vb|exe", NewFolder())
        Assert.Contains("The VB file could not be read", Output)
        Assert.DoesNotContain("Unhandled Exception", Output)
    End Sub
End Class
