' Starts the interpreter by asking for a solution XML file, finding the code to run and feeding it
' statement by statement to Process. LoadFile reads the StartClass path, takes the Code element
' with id 1 from that class's methods and writes a fresh variable store. It then calls Run, which
' takes the text between the first braces, and Exec, which splits that text at semicolons outside
' single quotes.
Imports System.IO
Imports System.Xml

Module Module1
    Public SolAdd As String = ""
    Sub Main()
        Console.WriteLine("Welcome to the Xmlmosaic Interpreter version:" & My.Application.Info.Version.ToString)
        LoadFile()
        Console.ReadKey()
    End Sub

    Public Sub LoadFile()
        Try
            Dim xmlD As XElement
            Dim ClassCode As String
            Dim clsD As XElement
            Dim xml As XElement
            Console.WriteLine("Enter the address of the solution xml file")
            SolAdd = Console.ReadLine
            xml = XElement.Load(SolAdd)
            clsD = New XElement("Root", From el In xml.Elements("StartClass") Select el)
            Dim clsA As String
            ' CStr of an XElement gives its text content, so the StartClass text is used as the
            ' path of the class file.
            clsA = CStr(clsD)
            xmlD = XElement.Load(clsA)
            xmlD = New XElement("Root", From el In xmlD.Elements("Method").Elements("Code") Where CStr(el.Attribute("id")) = "1" Select el) 'Start of program is the code with id 1

            ClassCode = CStr(xmlD)
            Dim vars As New XElement("Variables")
            vars.Add(New XElement("Type", "XMLmosaic Variables"))
            vars.Add(New XElement("Counter", New XElement("Count", "0")))
            If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO") = False Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO")
            End If

            ' The file is overwritten each run, so the variable store starts with only its Type
            ' and a Count of 0.
            My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml", vars.ToString, False)

            Run(ClassCode)
        Catch ex As Exception
            MsgBox("Error Processing Source Code")
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub Run(ByVal Code As String)
        ' BraceParts(1) is the text after the first '{' up to the next brace. Line feeds are
        ' removed so that one statement can span several lines.
        Dim BraceParts() As String = Code.Split(CType("{}", Char()))
        Dim ProgCode() As String = BraceParts(1).Split(CType(vbLf, Char))
        Dim Instructions As String = ""
        For Each line As String In ProgCode
            Instructions &= line
        Next
        Exec(Instructions)
    End Sub


    Sub Exec(ByVal Instructions As String)
        Dim x As Integer
        Dim c, holdInst As String
        Dim MyCode As String = Instructions
        Dim IsInQuote As Boolean = False
        Dim gtCoor As Integer = MyCode.Length - 1
        x = -1
        c = ""
        holdInst = ""
        Do Until x = gtCoor
            x += 1
            c = MyCode(x)
            If c = Chr(39) Then
                If IsInQuote = False Then
                    IsInQuote = True
                ElseIf IsInQuote = True Then
                    IsInQuote = False
                End If
            End If

            If IsInQuote = False Then
                If Not c = ";" Then holdInst &= c
            ElseIf IsInQuote = True Then
                holdInst &= c
            End If
            ' A ';' inside quotes stays part of the text, while outside them it ends the
            ' statement. Text after the last ';' is never run.
            If c = ";" Then
                If IsInQuote = False Then
                    Process(holdInst) 'Execute line call process subrtn
                    holdInst = ""
                End If
            End If
        Loop

    End Sub

End Module
