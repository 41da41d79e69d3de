''' <summary>
''' Translates a small scripting syntax for if/elseif/else blocks and do until/do while loops into
''' Visual Basic source text. StmtProcess picks a handler by the statement's leading keywords. Each
''' handler splits the statement on square brackets into condition headers and bodies, and sends the
''' VB keyword, the translated condition (from EvalStmt or EvalStmt2) and each body to AddtoDest.
''' Bodies are split on colons by StmtsExec and handed one instruction at a time to Process. Pieces
''' go out in call order, so a keyword must be sent before its condition, and Loop or End If after
''' the last body.
''' </summary>
Module Statements
    Public CurType As String = ""

    Public Sub StmtProcess(Stmt As String)
        ' Each prefix needs one space after the keyword. A statement matching none of the patterns
        ' sends nothing.
        If Stmt Like "if *" Then
            ProcessIf(Stmt)

        ElseIf Stmt Like "do until *" Then
            ProcessDU(Stmt)
        ElseIf Stmt Like "do while *" Then
            ProcessDW(Stmt)
        End If

    End Sub
    Public Sub ProcessDU(DUStmt As String)
        DUStmt = DUStmt.Trim
        Dim Instructions() As String 'The condition and the statements of the loop
        ' For "do until x ( 10 [a:b]" this gives "do until x ( 10 ", "a:b" and a trailing empty
        ' string, so index 1 is the loop body.
        Instructions = DUStmt.Split("["c, "]"c)
        Dim afterstmt As String = Instructions(0)
        ' The header must use single spaces, so "do", "until", operand, operator and operand fall
        ' at indices 0 to 4.
        Dim work() As String = afterstmt.Split(" ")
        Dim value1 As String = work(2)
        Dim value2 As String = work(4)
        Dim oper As String = work(3)
        oper = oper.Trim
        AddtoDest("Do Until ")
        ' The header is rebuilt with a leading "if " so the operands sit at indices 1 to 3, where
        ' EvalStmt2 reads them. For the example above this gives "x < 10".
        Dim stmt As String = "if " & value1 & " " & oper & " " & value2
        Dim dests As String = EvalStmt2(stmt)
        AddtoDest(dests)
        StmtsExec(Instructions(1))
        AddtoDest("Loop" & vbCr)

    End Sub
    ''' <summary>
    ''' Works like ProcessDU, except that the loop opens with Do While.
    ''' </summary>
    Public Sub ProcessDW(DWStmt As String)
        DWStmt = DWStmt.Trim
        Dim Instructions() As String 'The condition and the statements of the loop
        Instructions = DWStmt.Split("["c, "]"c)
        Dim afterstmt As String = Instructions(0)
        Dim work() As String = afterstmt.Split(" ")
        Dim value1 As String = work(2)
        Dim value2 As String = work(4)
        Dim oper As String = work(3)
        oper = oper.Trim
        AddtoDest("Do While ")
        Dim stmt As String = "if " & value1 & " " & oper & " " & value2
        Dim dests As String = EvalStmt2(stmt)
        AddtoDest(dests)
        StmtsExec(Instructions(1))
        AddtoDest("Loop" & vbCr)

    End Sub
    Public Sub ProcessIf(IfStmt As String)
        IfStmt = IfStmt.Trim
        Dim Parts() As String = IfStmt.Split("["c, "]"c)
        ' For "if a == b [s1]elseif c != d [s2]else[s3]" Parts has 7 entries ending in an empty
        ' string, so MaxIndex is 5, the last body. The loop stops once a body at that index has
        ' been processed.
        Dim MaxIndex As Integer = Parts.Length - 2
        Dim ExpPt As String
        Dim ExpIndex As Integer = -1
        Do Until ExpIndex = MaxIndex
            ExpIndex = ExpIndex + 1
            ' Like matches from the start, so "elseif ..." fails "if *" and is caught by the
            ' second pattern.
            If Parts(ExpIndex) Like "if *" Or Parts(ExpIndex) Like "elseif *" Then
                If Parts(ExpIndex) Like "if*" Then
                    AddtoDest("If ")
                ElseIf Parts(ExpIndex) Like "elseif*" Then
                    AddtoDest("ElseIf ")
                End If
                ExpPt = EvalStmt(Parts(ExpIndex))
                AddtoDest(ExpPt)
                ' Steps past the header to the body that follows it, so the next pass reads the
                ' next header.
                ExpIndex = ExpIndex + 1
                StmtsExec(Parts(ExpIndex))

            ElseIf Not Parts(ExpIndex) Like "elseif" And Parts(ExpIndex) Like "else" Then
                AddtoDest("Else" & vbCr)
                ExpIndex = ExpIndex + 1
                StmtsExec(Parts(ExpIndex))
            End If
        Loop
        AddtoDest("End If" & vbCr)
    End Sub

    Public Function EvalStmt(stmt As String) As String
        'eval expression
        Dim exparray() As String = stmt.Split(" ")
        Dim value1 As String = exparray(1)
        Dim value2 As String = exparray(3)
        Dim oper As String = exparray(2)
        ' A single-quoted value such as 'abc' becomes the VB literal "abc". Values cannot contain
        ' spaces because of the split above.
        If value1.Contains("'") Then
            value1 = value1.Trim
            value1 = value1.Trim("'")
            value1 = Chr(34) & value1 & Chr(34)
        ElseIf Not value1.Contains("'") Then
            value1 = value1.Trim
        End If

        If value2.Contains("'") Then
            value2 = value2.Trim
            value2 = value2.Trim("'")
            value2 = Chr(34) & value2 & Chr(34)
        ElseIf Not value2.Contains("'") Then
            value2 = value2.Trim
        End If
        oper = oper.Trim
        Dim dests As String = ""
        If oper = "==" Then
            dests = value1 & " = " & value2 & " Then" & vbCr
        ElseIf oper = "!=" Then
            dests = value1 & " <> " & value2 & " Then" & vbCr
        ElseIf oper = ")" Then
            dests = value1 & " > " & value2 & " Then" & vbCr
        ElseIf oper = "(" Then
            dests = value1 & " < " & value2 & " Then" & vbCr
        ElseIf oper = ")=" Or oper = "!(" Then
            dests = value1 & " >= " & value2 & " Then" & vbCr
        ElseIf oper = "(=" Or oper = "!)" Then
            dests = value1 & " <= " & value2 & " Then" & vbCr
        ElseIf oper = "!)=" Then
            ' "!)=" and "!(=" keep the comparison and append "= False", for example "a >= b =
            ' False Then".
            dests = value1 & " >= " & value2 & " = False Then" & vbCr
        ElseIf oper = "!(=" Then
            dests = value1 & " <= " & value2 & " = False Then" & vbCr
        ElseIf oper = "like" Then
            dests = value1 & " Like " & value2 & " Then" & vbCr
        ElseIf oper = "!like" Then
            dests = value1 & " Like " & value2 & " = False Then" & vbCr
        End If
        ' Returns an empty string for an unrecognized operator, so only the keyword reaches the
        ' output.
        EvalStmt = dests
    End Function
    ''' <summary>
    ''' Same operand and operator mapping as EvalStmt, but without "Then", since loop conditions
    ''' have none.
    ''' </summary>
    Public Function EvalStmt2(stmt As String) As String
        'eval expression
        Dim exparray() As String = stmt.Split(" ")
        Dim value1 As String = exparray(1)
        Dim value2 As String = exparray(3)
        Dim oper As String = exparray(2)
        If value1.Contains("'") Then
            value1 = value1.Trim
            value1 = value1.Trim("'")
            value1 = Chr(34) & value1 & Chr(34)
        ElseIf Not value1.Contains("'") Then
            value1 = value1.Trim
        End If

        If value2.Contains("'") Then
            value2 = value2.Trim
            value2 = value2.Trim("'")
            value2 = Chr(34) & value2 & Chr(34)
        ElseIf Not value2.Contains("'") Then
            value2 = value2.Trim
        End If
        oper = oper.Trim
        Dim dests As String = ""
        If oper = "==" Then
            dests = value1 & " = " & value2 & vbCr
        ElseIf oper = "!=" Then
            dests = value1 & " <> " & value2 & vbCr
        ElseIf oper = ")" Then
            dests = value1 & " > " & value2 & vbCr
        ElseIf oper = "(" Then
            dests = value1 & " < " & value2 & vbCr
        ElseIf oper = ")=" Or oper = "!(" Then
            dests = value1 & " >= " & value2 & vbCr
        ElseIf oper = "(=" Or oper = "!)" Then
            dests = value1 & " <= " & value2 & vbCr
        ElseIf oper = "!)=" Then
            dests = value1 & " >= " & value2 & " = False" & vbCr
        ElseIf oper = "!(=" Then
            dests = value1 & " <= " & value2 & " = False" & vbCr
        ElseIf oper = "like" Then
            dests = value1 & " Like " & value2 & vbCr
        ElseIf oper = "!like" Then
            dests = value1 & " Like " & value2 & " = False" & vbCr
        End If
        EvalStmt2 = dests
    End Function
    Public Sub StmtsExec(Instructions As String)
        Dim arr1() As String
        ' Instructions inside a body are separated by colons, and each piece is passed to Process
        ' in order.
        arr1 = Instructions.Split(":")
        Dim instruction As String
        For Each instruction In arr1
            Process(instruction)
        Next instruction
    End Sub


End Module
