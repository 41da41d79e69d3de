''' <summary>
''' Compiles a VB file, such as the translator's output, into a .NET assembly written beside it
''' under the same name.
''' </summary>
Module CompileVBtoNET
    ''' <summary>
    ''' Asks for a VB file path and an output kind, then compiles the file in memory with Roslyn.
    ''' The image is written to disk only when emitting succeeds, so a failed compile leaves no
    ''' assembly behind.
    ''' </summary>
    Sub Menu()
        System.Console.WriteLine("Please enter the address of the VB file")
        Dim VBPath As String = System.Console.ReadLine
        System.Console.WriteLine("Enter exe for a console program or dll for a library")
        Dim Kind As OutputKind = OutputKind.ConsoleApplication
        ' Any answer other than exactly dll keeps a console program, so DLL or an empty line both
        ' give an .exe.
        If System.Console.ReadLine = "dll" Then Kind = OutputKind.DynamicallyLinkedLibrary
        Dim Source As String
        Try
            Source = My.Computer.FileSystem.ReadAllText(VBPath)
        Catch ex As Exception
            System.Console.WriteLine("The VB file could not be read: " & ex.Message)
            Exit Sub
        End Try
        ' The assemblies of the namespaces that the translated file imports.
        Dim References As New List(Of MetadataReference)
        For Each T As Type In {GetType(Object), GetType(Uri), GetType(Enumerable), GetType(DataSet), GetType(Xml.XmlDocument),
                               GetType(XElement), GetType(Drawing.Point), GetType(Windows.Forms.Form), GetType(Constants)}
            References.Add(MetadataReference.CreateFromFile(T.Assembly.Location))
        Next
        ' Passing the file path makes each diagnostic name the file, as in Bad.vb(4).
        Dim Tree = VisualBasicSyntaxTree.ParseText(Source, path:=VBPath)
        ' The assembly takes the file name without its extension, so example/Solution.vb gives
        ' Solution.
        Dim Compilation = VisualBasicCompilation.Create(IO.Path.GetFileNameWithoutExtension(VBPath), {Tree}, References, New VisualBasicCompilationOptions(Kind))
        ' ChangeExtension keeps the folder, so example/Solution.vb becomes example/Solution.exe.
        Dim AssemblyPath As String = IO.Path.ChangeExtension(VBPath, If(Kind = OutputKind.ConsoleApplication, ".exe", ".dll"))
        Dim Image As New IO.MemoryStream
        Dim Result = Compilation.Emit(Image)
        If Result.Success Then
            My.Computer.FileSystem.WriteAllBytes(AssemblyPath, Image.ToArray, False)
            System.Console.WriteLine("The assembly was written to " & AssemblyPath)
        Else
            ' Each error reads "file(line) : error BCnnnnn: message".
            For Each Diag In Result.Diagnostics
                If Diag.Severity = DiagnosticSeverity.Error Then System.Console.WriteLine(Diag.ToString)
            Next
        End If
    End Sub
End Module
