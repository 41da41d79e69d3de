''' <summary>
''' Trims one XMLmosaic instruction, classifies it by its text pattern and hands it to the routine
''' that appends matching Visual Basic to the output buffer. Tests run in a fixed order (comments
''' and blanks, bracketed statements, assignments, calls, declarations, then return), and text
''' matching none of them emits nothing.
''' </summary>
Module Executor
    Public Sub Process(ByVal Instruction As String)
        Instruction = Instruction.Trim
        If Instruction Like "//*" Then Exit Sub
        If Instruction = "" Or Instruction = " " Then Exit Sub
        ' Tested first, so a bracketed statement containing "=" or parentheses goes whole to
        ' StmtProcess.
        If Instruction.Contains("[") And Instruction.Contains("]") Then
            StmtProcess(Instruction)
            Exit Sub
        End If
        ' Needs spaces round "=" and comes before the call test, so "x = Foo(1)" is treated as an
        ' assignment.
        If Instruction Like "* = *" And Not Instruction Like "* == *" Then
            AssignVal(Instruction)
            Exit Sub
        End If

        If (Instruction Like "*(*)*") Or (Instruction Like "*()*") Then

            If Instruction.Contains("Console.ReadKey()") Then
                AddtoDest("Console.ReadKey()" & vbCr)
            ElseIf Instruction.Contains("Console.Clear()") Then
                AddtoDest("Console.Clear()" & vbCr)
            Else
                ' Splits at the first dot only: "Console.WriteLine(x)" gives "Console" and
                ' "WriteLine(x)".
                Dim ClassAndMember() As String = Instruction.Split(New Char() {"."c}, 2)
                If ClassAndMember(0) = "Console" Then
                    ConsoleP(ClassAndMember(1))
                ElseIf ClassAndMember(0) = "FileSystem" Then
                    ProcessFS(ClassAndMember(1))
                Else
                    Input(Instruction)
                End If
            End If
        Else
            If Instruction Like "string *" Or Instruction Like "int *" Or Instruction Like "double *" Or Instruction Like "bool *" Then
                NewVar(Instruction)
            Else
                If Instruction Like "return *" Or Instruction Like "Return *" Then
                    ' The whole value after "return " is written, as an assignment's value is.
                    Dim spl() As String = Instruction.Split(New Char() {" "c}, 2)
                    AddtoDest("Return ")
                    AddtoDest(VBValue(spl(1)) & vbCr)
                Else
                    Exit Sub
                End If
            End If
        End If
    End Sub
End Module
