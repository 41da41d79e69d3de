Module Executor

    ''' <summary>
    ''' Runs one statement whose ';' is already removed. The checks run in order and the first match
    ''' wins, so a declaration with an initializer such as "int x = 5" goes to AssignVal. A
    ''' statement that matches nothing is ignored.
    ''' </summary>
    Sub Process(ByVal Instruction As String)
        Instruction = Instruction.Trim

        If Instruction Like "//*" Then Return

        If Instruction = "" Or Instruction = " " Then Return

        ' Brackets take priority over every other form, including assignments.
        If Instruction.Contains("[") And Instruction.Contains("]") Then
            StmtProcess(Instruction)
            Exit Sub
        End If

        ' The spaces are required, so "x=5" is not an assignment. " == " is left out so
        ' comparisons are not taken as assignments.
        If Instruction Like "* = *" And Not Instruction Like "* == *" Then
            AssignVal(Instruction)
            Exit Sub
        End If

        If Instruction Like "*(*)*" Or Instruction Like "*()*" Then
            Select Case True
                Case Instruction.Contains("Console.ReadLine()")
                    AssignVal(Instruction)
                Case Instruction.Contains("ReadAllText")
                    AssignVal(Instruction)
                Case Instruction.Contains("Console.ReadKey()")
                    Console.ReadKey()
                Case Instruction.Contains("Console.Clear()")
                    Console.Clear()
                Case Else
                    ' DelimBy(0) gets the text before the last '.' outside single quotes and
                    ' parentheses, and DelimBy(1) gets the rest, quote marks kept. Example:
                    ' "Console.WriteLine('a.b')" gives "Console" and "WriteLine('a.b')".
                    Dim DelimBy As String() = {"", ""}
                    'Coordinates of char
                    Dim Count As Integer = -1
                    Dim gtCoor As Integer = Instruction.Length - 1
                    Dim Piece As String = ""
                    Dim Char0 As String = ""
                    Dim AmIInQuote As Boolean = False
                    'This is our counter loop
                    Do Until Count = gtCoor
                        Count += 1
                        'Start assigning values to our char starting from zero
                        Char0 = Instruction(Count)
                        'check if current char matches a quotation mark
                        If Char0 = Chr(39) Then
                            'Basically, the first time the first quote mark is counted, the next block of code will be executed
                            If AmIInQuote = False Then
                                'Make AmIInQuote True so loop will know that the statements in the next few lines are just a Quote
                                AmIInQuote = True
                                'Else, if the last code block was executed and a new quote mark is encountered, basically meaning that a quote has ended.
                            ElseIf AmIInQuote = True Then
                                AmIInQuote = False
                            End If
                        End If
                        'If current Char is a fullstop
                        If Char0 = "." And AmIInQuote = True Then
                            Piece &= Char0
                            'If current char is a fullstop and it is not in quote
                        ElseIf Char0 = "." And AmIInQuote = False And Not Piece.Contains("(") Then
                            Piece = Piece.Trim
                            DelimBy(0) = Piece
                            Piece = ""
                        Else
                            Piece &= Char0
                        End If
                        If Count = gtCoor Then
                            Piece = Piece.Trim
                            DelimBy(1) = Piece
                            Piece = ""
                        End If
                    Loop
                    ' With no '.' outside quotes, DelimBy(0) stays empty and the whole statement
                    ' goes to Input.
                    Select Case DelimBy(0)
                        Case Is = "Console"
                            ConsoleP(DelimBy(1))
                        Case Is = "FileSystem"
                            ProcessFS(DelimBy(1))
                        Case Else
                            ' The call sets CurrentMethod to its own name, so the running
                            ' method's name is put back.
                            Dim Running As String = CurrentMethod
                            Input(Instruction)
                            CurrentMethod = Running
                    End Select
            End Select
            ' Anything with parentheses stops here, so a declaration or return containing a call
            ' never reaches NewVar or RetVal.
            Exit Sub
        End If

        If Instruction Like "string *" Or Instruction Like "int *" Or Instruction Like "double *" Or Instruction Like "bool *" Then
            NewVar(Instruction)
            Exit Sub
        End If

        If Instruction Like "return *" Or Instruction Like "Return *" Then
            RetVal(Instruction)
            Exit Sub
        End If

    End Sub


End Module
