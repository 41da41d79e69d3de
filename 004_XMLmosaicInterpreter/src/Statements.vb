''' <summary>
''' Interprets control-flow statements: if/elseif/else chains and do until / do while loops, whose
''' bodies sit in square brackets with statements separated by colons. StmtProcess routes each
''' statement by its prefix. The loop handlers rebuild their condition as an "if" statement so that
''' all three share EvalStmt, which splits a condition into left operand, comparison token and right
''' operand and resolves each side through StmtsGetVal. Chosen bodies go to StmtsExec, which hands
''' each statement to Executor.Process. CurType is shared state that StmtsGetVal overwrites with the
''' type of the last value it resolved.
''' </summary>
Module Statements
    Public CurType As String = ""

    ''' <summary>
    ''' Statements are matched on their prefix, trailing space included; a statement that matches
    ''' none of the three is dropped without effect.
    ''' </summary>
    Public Sub StmtProcess(Stmt As String)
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
        ' For "do until x == 5 [x = x + 1]" this gives "do until x == 5 " and "x = x + 1"; words 2
        ' to 4 of the head are then left operand, operator and right operand, so each operand must
        ' be a single word.
        Dim MainAndInstr() As String = DUStmt.Split(New Char() {"[", "]"})
        Dim MainPart = MainAndInstr(0).Split(" ")
        Dim ExprLeft = MainPart(2)
        Dim ExprRight = MainPart(4)
        Dim Oper = MainPart(3)
        Oper = Oper.Trim
        Dim stmt As String = "if " & ExprLeft & " " & Oper & " " & ExprRight
        Dim res As Boolean
        ' EvalStmt reads both operands every pass, so the body can change the condition. The test
        ' comes before the body, so the body may run zero times. The loop ends only when the
        ' condition turns true.
        Do
            res = EvalStmt(stmt)
            If res = True Then
                Exit Do
            ElseIf res = False Then
                StmtsExec(MainAndInstr(1))
            End If
        Loop
    End Sub

    ''' <summary>
    ''' This mirrors ProcessDU with the condition inverted: the body repeats while the condition is
    ''' true, and the test is again made before each pass.
    ''' </summary>
    Public Sub ProcessDW(DWStmt As String)
        DWStmt = DWStmt.Trim
        Dim MainAndInstr() As String = DWStmt.Split(New Char() {"[", "]"})
        Dim MainPart = MainAndInstr(0).Split(" ")
        Dim ExprLeft = MainPart(2)
        Dim ExprRight = MainPart(4)
        Dim Oper = MainPart(3)
        Oper = Oper.Trim
        Dim stmt As String = "if " & ExprLeft & " " & Oper & " " & ExprRight
        Dim res As Boolean
        Do
            res = EvalStmt(stmt)
            If res = True Then
                StmtsExec(MainAndInstr(1))
            ElseIf res = False Then
                Exit Do
            End If
        Loop
    End Sub

    Public Sub ProcessIf(IfStmt As String)
        IfStmt = IfStmt.Trim
        ' Headers sit at even indices and bodies at odd ones, and the final "]" leaves an empty
        ' trailing part. For "if a == 1 [x = 1]else[x = 3]" the parts are "if a == 1 ", "x = 1",
        ' "else", "x = 3", "", so SpotLast = 5 - 3 = 2, the index of the last header.
        Dim Ifparts() As String = IfStmt.Split(New Char() {"[", "]"})
        Dim SpotLast As Integer = Ifparts.Length - 3
        Dim x = -1
        Dim res As Boolean

        ' x steps through -1, 0, 2, 4 and so on over the headers, and the loop ends once the last
        ' header has been tested, so with no true condition and no else no body runs. The first
        ' branch taken returns at once, so at most one body executes.
        Do Until x = SpotLast
            If x = -1 Then
                x += 1
            Else
                x += 2
            End If

            If Ifparts(x) Like "if *" Or Ifparts(x) Like "elseif *" Then
                res = EvalStmt(Ifparts(x))
                If res = True Then
                    x += 1
                    StmtsExec(Ifparts(x))
                    Exit Sub
                End If
            ElseIf Not (Ifparts(x) Like "elseif") And Ifparts(x) Like "else" Then
                x += 1
                StmtsExec(Ifparts(x))
                Exit Sub
            End If
        Loop
    End Sub

    Public Function EvalStmt(stmt As String) As Boolean
        Dim StmtParts() As String = stmt.Split(" ")
        Dim Pos As Integer = 0
        Dim PosIfThen As Integer = StmtParts.Length - 1
        Dim FoundCompOp As Boolean = False
        Dim CompOpPos As Integer
        ' Word 0 ("if" or "elseif") is skipped, and the scan stops at the first operator word, so
        ' a condition must contain one. ")" means greater and "(" means less; ")=" and "!(" mean
        ' greater-or-equal; "(=" and "!)" mean less-or-equal; "!)=" and "!(=" negate the last two.
        Do
            Pos += 1
            If StmtParts(Pos).Trim = "==" Or StmtParts(Pos).Trim = "!=" Or StmtParts(Pos).Trim = ")" Or StmtParts(Pos).Trim = "!(" Or StmtParts(Pos).Trim = "(" Or StmtParts(Pos).Trim = "!)" Or StmtParts(Pos).Trim = ")=" Or StmtParts(Pos).Trim = "(=" Or StmtParts(Pos).Trim = "!)=" Or StmtParts(Pos).Trim = "!(=" Or StmtParts(Pos).Trim = "like" Or StmtParts(Pos).Trim = "!like" Then '==
                CompOpPos = Pos
                FoundCompOp = True
            End If
        Loop Until FoundCompOp = True
        Dim ExprLeft As String = ""
        Dim ExprRight As String = ""
        Pos = 0
        ' Words are rejoined with single spaces, so operands may span several words. For "if x + 1
        ' ) 5 then" the operator is at index 4, the left side becomes "x + 1", and because a final
        ' "then" is cut off through EndPos, the right side becomes "5".
        Do Until Pos = CompOpPos - 1
            Pos += 1
            ExprLeft &= StmtParts(Pos).Trim & " "
        Loop
        Pos += 1
        Dim EndPos As Integer
        If StmtParts(PosIfThen).Trim() = "then" Then
            EndPos = PosIfThen - 1
        Else
            EndPos = PosIfThen
        End If
        Do Until Pos = EndPos
            Pos += 1
            ExprRight &= StmtParts(Pos).Trim & " "
        Loop

        Dim CompOp = StmtParts(CompOpPos)
        Dim valLeft As String = StmtsGetVal(ExprLeft.Trim)
        ' The right side is resolved last, so CurType ends up holding the right operand's type.
        Dim valRight As String = StmtsGetVal(ExprRight.Trim)

        Dim res As Boolean
        CompOp = CompOp.Trim
        ' == and != compare the resolved text. Numeric literals have been normalized through CDbl,
        ' so "5.0" and "5" both become "5" and compare equal. The ordering operators convert both
        ' sides with CDbl, so both sides must be numeric.
        If CompOp = "==" Then
            If valLeft = valRight Then '==
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "!=" Then '!=
            If Not (valLeft = valRight) Then
                res = True
            Else : res = False
            End If
        ElseIf CompOp = ")" Then 'greater
            If CDbl(valLeft) > CDbl(valRight) Then
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "(" Then 'less
            If CDbl(valLeft) < CDbl(valRight) Then
                res = True
            Else : res = False
            End If
        ElseIf CompOp = ")=" Or CompOp = "!(" Then
            If CDbl(valLeft) >= CDbl(valRight) Then '>-
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "(=" Or CompOp = "!)" Then
            If CDbl(valLeft) <= CDbl(valRight) Then '<-
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "!)=" Then
            If Not (CDbl(valLeft) >= CDbl(valRight)) Then '!>-
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "!(=" Then
            If Not (CDbl(valLeft) <= CDbl(valRight)) Then '!<-
                res = True
            Else : res = False
            End If
        ElseIf CompOp = "like" Then
            If valLeft Like valRight Then
                res = True
            Else
                res = False
            End If
        ElseIf CompOp = "!like" Then
            If Not (valLeft Like valRight) Then
                res = True
            Else
                res = False
            End If
        End If

        Return res
    End Function


    Public Function StmtsGetVal(ident As String) As String
        Dim val As String = ""

        ident = ident.Trim
        ' Text that starts with a letter, holds a quote or holds a spaced arithmetic operator is
        ' treated as an expression or a name. Anything else reaches the ElseIf, whose test is then
        ' always true, and is read as a number.
        If ident Like "[A-Z]*" Or ident Like "[a-z]*" Or ident Like "[A-Z]" Or ident Like "[a-z]" Or ident.Contains("'") Or ident.Contains(" + ") Or ident.Contains(" - ") Or ident.Contains(" * ") Or ident.Contains(" / ") Then
            If ident.Contains("'") Then
                ' The result is read from Strs right after EvalStr, just as Ans is read right
                ' after MathExpr below.
                EvalStr(ident)
                val = Strs
                CurType = "string"
            ElseIf Not ident.Contains("'") Then
                ' Arithmetic is recognised only with spaces around the operator, so "a+b" falls
                ' through to GetVal as a name.
                If ident.Contains(" * ") Or ident.Contains(" / ") Or ident.Contains(" - ") Or ident.Contains(" + ") Or ident.Contains("Sqrt|") And Not ident.Contains("'") Or ident.Contains("Pi|") Then
                    MathExpr(ident)
                    val = Ans
                    CurType = "double"
                ElseIf ident.Trim = "true" Or ident.Trim = "True" Then
                    val = "True"
                    CurType = "boolean"
                ElseIf ident.Trim = "false" Or ident.Trim = "False" Then
                    val = "False"
                    CurType = "boolean"
                Else
                    val = GetVal(ident)
                    CurType = GetTyp(ident)
                End If
            End If
        ElseIf Not (ident Like "[A-Z]*") And Not (ident Like "[a-z]*") And Not (ident Like "[A-Z]") And Not (ident Like "[a-z]") Then
            ' The round trip through Double normalizes the text, so "007" becomes "7".
            ident = CStr(CDbl(ident))
            val = ident
            CurType = "double"
        End If

        Return val
    End Function

    Public Sub StmtsExec(Instructions As String)
        ' A body is split at every colon, and the pieces run in order.
        Dim InstArr() As String = Instructions.Split(":")
        Dim Stmt As String
        For Each Stmt In InstArr
            Executor.Process(Stmt)
        Next
    End Sub
End Module
