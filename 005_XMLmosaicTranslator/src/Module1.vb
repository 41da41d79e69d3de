''' <summary>
''' Drives translation from a console menu and owns the output buffer. A solution file lists class
''' files, and each class file becomes one Visual Basic Module whose numbered methods are translated
''' in id order. Every emitter appends its text to rtb through AddtoDest. ProcessClasses must run
''' before SaveCode, which writes rtb to destname, a path that ProcessClasses sets. ClassNam holds
''' the name of the module being translated and is read by Input when it writes calls.
''' </summary>
Module Module1
    Public rtb As New Windows.Forms.RichTextBox

    Public SolAdd As String = ""
    Public ClassList As String = ""
    Public ClassAddr As String = ""
    Public destname As String = ""
    Public ClassNam As String = ""

    Sub Main()
        System.Console.WriteLine("Xmlmosaic Translator version:" & My.Application.Info.Version.ToString)
        System.Console.WriteLine("Do you want to translate an XMLmosaic Source File to VB first Or you want to compile an exisiting VB File?")
        System.Console.WriteLine("1. Translate XMLmosaic to VB then option to Compile VB to .NET Assembly")
        System.Console.WriteLine("2. Compile existing VB from previous translation to .NET Assembly direcctly")
        Dim Choice As String = System.Console.ReadLine
        If Choice = "1" Then
            Dim SolPath As String
            System.Console.WriteLine("Please enter the address of the solution file")
            SolPath = System.Console.ReadLine
            System.Console.WriteLine("Now Translating XMLmosaic code to VB code")
            LoadFile(SolPath)
            SaveCode()
            System.Console.WriteLine("Translation to VB code is Ready")
            System.Console.WriteLine("Do you want to compile the VB file produced ?")
            System.Console.WriteLine("1. yes")
            System.Console.WriteLine("2. no.")
            Dim CompileChoice As String = System.Console.ReadLine
            If CompileChoice = "1" Then
                CompileVBtoNET.Menu()
            End If
            System.Console.ReadKey()
        Else
            If Choice = "2" Then
                CompileVBtoNET.Menu()
            End If
        End If
    End Sub

    Sub LoadFile(ByVal SolPath As String)
        Try
            SolAdd = SolPath
            ' This first load only checks that the solution parses; ProcessClasses loads it again,
            ' and any exception from loading or translating lands in the Catch.
            Dim Sol As XElement = XElement.Load(SolAdd)
            ProcessClasses()
        Catch ex As Exception
            MsgBox("Error Processing Source Code")
            MsgBox(ex.ToString)
            ' Nothing is saved or reported as translated after a failed load.
            Environment.Exit(1)
        End Try
    End Sub

    Sub ProcessClasses()
        Dim Sol As XElement = XElement.Load(SolAdd)
        ' destname is the project file's path with its extension changed: "C:\work\demo.xml"
        ' gives "C:\work\demo.vb".
        destname = IO.Path.ChangeExtension(SolAdd, ".vb")

        ' Empties the destination file now; the translated code is written to it later by
        ' SaveCode.
        My.Computer.FileSystem.WriteAllText(destname, "", False)

        Dim Includes As XElement = New XElement("Root", From el In Sol.Elements("Include")
                   Select el)
        ' Converting the wrapper element to String yields the text of every Include element joined
        ' together.
        Dim IncludeText As String = Includes
        Dim IncludeLines() As String = IncludeText.Split(vbLf)
        Dim total As String = ""
        For Each itm As String In IncludeLines
            total = total & itm
        Next
        ' Line feeds are dropped first, so an entry may span lines; entries end at ";" and the
        ' path is the entry's second space-separated word, e.g. "Include C:\src\Shapes.xml"
        ' appends ",C:\src\Shapes.xml".
        Dim Entries() As String = total.Split(";")
        For Each itm As String In Entries
            itm = itm.Trim()
            If itm Like "Include*" Then
                Dim Words() As String = itm.Split(" ")
                Dim ClassPath As String = Words(1)
                ClassList = ClassList & "," & ClassPath
            End If
        Next

        ' ClassList starts with a comma, so the first element is empty and is skipped below.
        Dim ClassPaths() As String = ClassList.Split(",")
        For Each itm As String In ClassPaths
            If itm = "" Then
                Continue For
            End If
            Dim MethodId As Integer
            Dim PathParts() As String = itm.Split("\")
            Dim LastIndex As Integer = PathParts.Length - 1

            ClassAddr = itm
            ' The module name is the file name up to its first dot: "C:\src\Shapes.xml" gives
            ' "Shapes".
            Dim NameParts() As String = PathParts(LastIndex).Split(".")
            Dim ClassName As String = NameParts(0)
            ClassNam = ClassName

            Dim ClaFile As XElement = XElement.Load(itm)
            Dim Counter As XElement = New XElement("Root", From el In ClaFile.Elements("Counter").Elements("Count")
                       Select el)

            ' The number is parsed from the text of the Count elements and says how many methods
            ' to emit.
            Dim MethodCount As Integer = Counter

            AddtoDest("Module " & ClassName & vbCr & vbCr)
            MethodId = 0
            ' Methods are fetched by id attribute "1", "2" and so on up to MethodCount, and a
            ' count of 0 emits an empty module. Run receives the text of the method's Code
            ' elements.
            Do Until MethodId = MethodCount
                MethodId = MethodId + 1
                Dim CCodes As XElement = New XElement("Root", From el In ClaFile.Elements("Method").Where(Function(el) CStr(el.Attribute("id")) = MethodId.ToString()).Elements("Code")
                        Select el)
                Run(CCodes)
            Loop
            AddtoDest("End Module" & vbCr & vbCr & vbCr)
        Next
        Dim expr As String = "Imports System" & vbCr & "Imports System.Xml.Linq" & vbCr & _
        "Imports System.Data" & vbCr & "Imports System.Xml" & vbCr & "Imports System.Drawing" & vbCr & _
        "Imports System.Windows.Forms" & vbCr & "Imports Microsoft.VisualBasic" & vbCr & vbCr
        ' The Imports header is prepended only after all modules have been appended, so it heads
        ' the file.
        rtb.Text = expr & rtb.Text
    End Sub
    ''' <summary>
    ''' Turns one method's text into a Sub or Function. The head before "{" gives the type, name and
    ''' ";"-separated parameters, so "int Add(int a; int b){...}" yields "Function Add(ByVal a As
    ''' Integer, ByVal b As Integer) As Integer".
    ''' </summary>
    Sub Run(ByVal Code As String)
        Dim HeadAndBody() As String = Code.Split("{"c, "}"c)
        Dim HeadParts() As String = HeadAndBody(0).Split("("c, ")"c)
        Dim Decl() As String = HeadParts(0).Split(" ")
        Decl(0) = Decl(0).Trim()

        If Decl(0) = "void" Then
            AddtoDest("Sub ")
        Else
            AddtoDest("Function ")
        End If
        AddtoDest(Decl(1) & "(")
        Dim Temp As String = ""
        ' An empty or single-space parameter list leaves Temp empty, giving "()".
        If HeadParts(1) = "" Or HeadParts(1) = " " Then
        Else
            Dim nxt() As String = HeadParts(1).Split(";")
            For Each itm As String In nxt
                itm = itm.Trim()
                If Not itm = "" Then
                    Dim nx() As String = itm.Split(" ")
                    ' Each parameter is "type name"; the four XMLmosaic type names map to VB
                    ' types, and any other type word is copied as written.
                    Temp = Temp & "ByVal " & nx(1) & " As "
                    If nx(0) = "int" Then
                        nx(0) = "Integer"
                    Else
                        If nx(0) = "string" Then
                            nx(0) = "String"
                        Else
                            If nx(0) = "double" Then
                                nx(0) = "Double"
                            Else
                                If nx(0) = "bool" Then
                                    nx(0) = "Boolean"
                                End If
                            End If
                        End If
                    End If
                    Temp = Temp & nx(0) & ", "
                End If
            Next
            Temp = Temp.Trim()
            Temp = Temp.Trim(",")

        End If
        AddtoDest(Temp & ")")
        ' void ends the header; other types add " As " and the mapped return type.
        If Decl(0) = "void" Then
            AddtoDest(vbCr & vbCr)
        Else
            AddtoDest(" As ")
            If Decl(0) = "int" Then
                AddtoDest("Integer" & vbCr & vbCr)
            Else
                If Decl(0) = "string" Then
                    AddtoDest("String" & vbCr & vbCr)
                Else
                    If Decl(0) = "double" Then
                        AddtoDest("Double" & vbCr & vbCr)
                    Else
                        If Decl(0) = "bool" Then
                            AddtoDest("Boolean" & vbCr & vbCr)
                        End If
                    End If
                End If
            End If
        End If
        ' The body is the text up to the next brace, and its line feeds are removed so that only
        ' ";" separates instructions.
        Dim BodyLines() As String = HeadAndBody(1).Split(vbLf)
        Dim TotalSRC As String = ""
        For Each itm As String In BodyLines
            TotalSRC = TotalSRC & itm
        Next

        Exec(TotalSRC)

        If Decl(0) = "void" Then
            AddtoDest(vbCr & "End Sub" & vbCr & vbCr)
        Else
            AddtoDest(vbCr & "End Function" & vbCr & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Each ";"-separated piece is processed in order; the blank piece after the final ";" is
    ''' skipped by Process.
    ''' </summary>
    Sub Exec(ByVal Instructions As String)
        Dim Ins() As String = Instructions.Split(";")
        For Each instruction As String In Ins
            Process(instruction)
        Next
    End Sub

    ''' <summary>
    ''' All translated code accumulates in the text box's Text, in call order.
    ''' </summary>
    Sub AddtoDest(ByVal TexttoAdd As String)
        rtb.Text = rtb.Text & TexttoAdd
    End Sub

    Sub SaveCode()
        My.Computer.FileSystem.WriteAllText(destname, rtb.Text, False)
    End Sub
End Module
