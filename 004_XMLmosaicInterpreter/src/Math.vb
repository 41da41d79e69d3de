''' <summary>
''' Evaluates arithmetic written as space-separated tokens and leaves the result as text in Ans.
''' MathExpr turns names, calls, Sqrt| and Pi| tokens into values. EvalMath then does one leftmost *
''' or / per pass and calls itself until none remain, and EvalMath2 does the same for + and -. eval
''' computes each single 'a op b' step through Arit. DoEval is shared by every pass: it goes False
''' after the first step of a pass so the rest of that pass is copied unchanged, and each pass sets
''' it back to True before the next. Callers read Ans after MathExpr returns.
''' </summary>
Module Math
    Dim Arit As New Arithmetic
    Public Ans As String 'Holds the value from mathexpr
    Public DoEval As Boolean = True

    ''' <summary>
    ''' Replaces each space-separated token by a value, then evaluates the result. A call gives the
    ''' value it returns, through CallValue.
    ''' "Sqrt|x" takes the root of a literal or variable and "Pi|" gives pi. Names starting with a
    ''' letter are looked up, and anything else is copied. Operators need spaces round them, so
    ''' "2*3" stays one token.
    ''' </summary>
    Sub MathExpr(ByVal expr As String)
        Dim ExprParts() As String = expr.Split(" "c)
        Dim ch As String
        Dim Count As Integer = -1
        Dim gtCoor As Integer = ExprParts.Length - 1
        Dim expr1 As String = ""
        Dim expr0 As String
        Do Until Count = gtCoor
            Count += 1
            ch = ExprParts(Count)
            ' A token with '(' is a call, such as 'Add(1,2)' or 'obj.Get(x)', and the value from
            ' CallValue replaces it.
            If ch Like "*.*(*" Or ch Like "*(*" Then
                expr0 = ""
                If ch Like "*.*(*)" Or ch Like "*(*)" Then
                    expr0 = ch
                Else
                    expr0 = ch
                    ' Arguments split by spaces are joined back with no separator, so 'f(a,' and
                    ' 'b)' become 'f(a,b)'. The loop stops at the first token holding ')'.
                    Do Until ExprParts(Count) Like "*)*"
                        Count += 1
                        expr0 &= ExprParts(Count)

                    Loop
                End If
                expr0 = expr0.Trim
                expr0 = CallValue(expr0)
                expr1 &= expr0 & " "
                Continue Do
            End If
            If ch Like "Sqrt|*" Then
                Dim SqrtParts() As String = ch.Split("|"c)
                If SqrtParts(1) Like "[A-Z]*" Or SqrtParts(1) Like "[a-z]*" Or SqrtParts(1) Like "[A-Z]" Or SqrtParts(1) Like "[a-z]" Then
                    SqrtParts(1) = SqrtParts(1).Trim
                    Dim HoldVal As Double = GetVal(SqrtParts(1))
                    expr1 &= CStr(System.Math.Sqrt(HoldVal)) & " "
                Else
                    ' A literal such as '16' is converted from text to Double by the call, giving
                    ' '4'.
                    expr1 &= CStr(System.Math.Sqrt(SqrtParts(1))) & " "
                End If
            ElseIf ch Like "Pi|*" Or ch Like "Pi|" Then
                expr1 &= CStr(System.Math.PI) & " "
            ElseIf ch Like "[A-Z]*" Or ch Like "[a-z]*" Or ch Like "[A-Z]" Or ch Like "[a-z]" And Not ch Like "Sqrt|*" Then
                expr1 &= GetVal(ch) & " "
            Else

                expr1 &= ch & " "
            End If

        Loop
        expr1 = expr1.Trim
        EvalMath(expr1)
    End Sub

    ''' <summary>
    ''' An expression ending in an operator is left alone, and Ans keeps its previous value. For '2
    ''' + 3 * 4', '2' and '+' are copied and '3' is held back because '*' follows. Then '3 * 4'
    ''' gives 12, so expr1 becomes '2 + 12', which has no * or / and goes to EvalMath2.
    ''' </summary>
    Sub EvalMath(ByVal expr As String)
        expr = expr.Trim
        If expr.EndsWith("*") Or expr.EndsWith("/") Then
            Exit Sub
        End If

        If expr.EndsWith("+") Or expr.EndsWith("-") Then
            Exit Sub
        End If
        Dim ExprParts() As String = expr.Split(" "c)
        Dim gtCoor As Integer = ExprParts.Length - 1
        Dim Count As Integer = -1
        Dim expr1 As String = ""
        Dim temp1, temp0, temp2, toEvald As String

        If expr.Contains(" * ") = False And expr.Contains(" / ") = False Then
            expr = expr.Trim
            EvalMath2(expr)
        End If

        Do Until Count = gtCoor
            Count += 1
            If gtCoor = 0 Then
                expr1 = expr
                expr1 = expr1.Trim
                GoTo a
            End If
            ExprParts(Count) = ExprParts(Count).Trim
            If DoEval = True Then
                If Count + 1 > gtCoor Or Count = gtCoor Or Count > gtCoor Then
                Else
                    ' An operand followed by * or / is not copied, because the step at the
                    ' operator uses it as its left side.
                    If ExprParts(Count + 1) = "*" Or ExprParts(Count + 1) = "/" Or ExprParts(Count) = "*" Or ExprParts(Count) = "/" Then
                        If ExprParts(Count) = "*" Or ExprParts(Count) = "/" Then
                            temp0 = ExprParts(Count)
                            temp1 = ExprParts(Count - 1)
                            temp2 = ExprParts(Count + 1)
                            temp1 = temp1.Trim
                            temp2 = temp2.Trim
                            toEvald = temp1 & " " & temp0 & " " & temp2
                            expr1 &= CStr(eval(toEvald)) & " "
                            ' Count now sits on the token after the right operand, which the
                            ' DoEval = False branch below copies.
                            Count += 2
                            DoEval = False
                            ' When the step used the last token, Count is set to the end so the
                            ' loop stops with DoEval back to True.
                            If Count > gtCoor Then
                                Count = gtCoor
                                DoEval = True
                            End If
                        End If
                    Else
                        expr1 &= ExprParts(Count) & " "
                    End If
                End If
            End If

            ' After one step, every remaining token of this pass is copied as it stands, and later
            ' * and / wait for the recursive pass.
            If DoEval = False Then
                expr1 &= ExprParts(Count) & " "
            End If

        Loop
        ' Reset so that the next pass, or a later call, starts evaluating again.
        DoEval = True

a:
        ' Each pass removes one * or /, so '2 * 3 * 4' becomes '6 * 4' and then '24' before + and
        ' - are handled.
        If expr1.Contains(" * ") Or expr1.Contains(" / ") Then
            expr1 = expr1.Trim
            EvalMath(expr1)
        Else
            expr1 = expr1.Trim
            Call EvalMath2(expr1)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same one-step-per-pass scheme as EvalMath for + and -, working left to right, so
    ''' '10 - 2 + 3' becomes '8 + 3' and then '11'. A text with no ' + ' or ' - ' becomes the answer
    ''' directly.
    ''' </summary>
    Sub EvalMath2(ByVal expr As String)
        expr = expr.Trim
        If expr.EndsWith("+") Or expr.EndsWith("-") Then
            Exit Sub
        End If

        Dim ExprParts() As String = expr.Split(" "c)
        Dim gtCoor As Integer = ExprParts.Length - 1
        Dim Count As Integer = -1
        Dim expr1 As String = ""
        Dim temp1, temp0, temp2, toEvald As String

        If expr.Contains(" + ") = False And expr.Contains(" - ") = False Then
            expr = expr.Trim
            expr1 = expr
            GoTo a
        End If

        Do Until Count = gtCoor
            Count += 1
            If gtCoor = 0 Then
                expr1 = expr
                expr1 = expr1.Trim
                GoTo a
            End If
            ExprParts(Count) = ExprParts(Count).Trim
            If DoEval = True Then
                If Count + 1 > gtCoor Or Count = gtCoor Or Count > gtCoor Then
                Else
                    If ExprParts(Count + 1) = "+" Or ExprParts(Count + 1) = "-" Or ExprParts(Count) = "+" Or ExprParts(Count) = "-" Then
                        If ExprParts(Count) = "+" Or ExprParts(Count) = "-" Then
                            temp0 = ExprParts(Count)
                            temp1 = ExprParts(Count - 1)
                            temp2 = ExprParts(Count + 1)
                            temp1 = temp1.Trim
                            temp2 = temp2.Trim
                            toEvald = temp1 & " " & temp0 & " " & temp2
                            expr1 &= CStr(eval(toEvald)) & " "
                            Count += 2
                            DoEval = False
                            If Count > gtCoor Then
                                Count = gtCoor
                                DoEval = True
                            End If
                        End If
                    Else
                        expr1 &= ExprParts(Count) & " "
                    End If
                End If
            End If

            If DoEval = False Then
                expr1 &= ExprParts(Count) & " "
            End If

        Loop
        DoEval = True
        If ExprParts(Count) = "+" Or ExprParts(Count) = "-" Then
            temp0 = ExprParts(Count)
            temp1 = ExprParts(Count - 1)
            temp2 = ExprParts(Count + 1)
            temp1 = temp1.Trim
            temp2 = temp2.Trim
            toEvald = temp1 & " " & temp0 & " " & temp2
            expr1 &= CStr(eval(toEvald)) & " "
            Count += 2
            DoEval = False
            If Count > gtCoor Then
                Count = gtCoor
                DoEval = True
            End If
        End If

a:
        If expr1.Contains(" + ") Or expr1.Contains(" - ") Then
            expr1 = expr1.Trim
            Call EvalMath2(expr1)
        Else
            expr1 = expr1.Trim
            Ans = expr1
            ' An empty expression gives '0'.
            If Ans = "" Then Ans = "0"
        End If


    End Sub

    ''' <summary>
    ''' Takes exactly three tokens, 'a op b', and hands the operand texts to Arit. Any operator
    ''' other than the four leaves the result 0.
    ''' </summary>
    Function eval(ByVal expr As String) As Double
        expr = expr.Trim
        Dim ExprParts() As String = expr.Split(" "c)
        ExprParts(0) = ExprParts(0).Trim
        ExprParts(2) = ExprParts(2).Trim
        Dim RetVal As Double
        If ExprParts(1) = "*" Then
            RetVal = Arit.Multiply(ExprParts(0), ExprParts(2))
        ElseIf ExprParts(1) = "/" Then
            RetVal = Arit.Divide(ExprParts(0), ExprParts(2))
        ElseIf ExprParts(1) = "+" Then
            RetVal = Arit.Add(ExprParts(0), ExprParts(2))
        ElseIf ExprParts(1) = "-" Then
            RetVal = Arit.Subtract(ExprParts(0), ExprParts(2))
        End If

        Return RetVal
    End Function

End Module
