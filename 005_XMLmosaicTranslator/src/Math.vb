''' <summary>
''' Rewrites a space-separated expression token by token, turning "Sqrt|x" into System.Math.Sqrt(x)
''' and any token starting "Pi|" into System.Math.PI, copying other tokens and rejoining all with
''' single spaces.
''' </summary>
Module Math
    Public DoEval As Boolean = True

    Function MathExpr(ByVal expr As String)
        Dim arr() As String = expr.Split(" ")
        Dim lth As Integer = arr.Length - 1
        Dim i As Integer = -1
        Dim Sol As String = ""

        ' lth is the last index, so each token is visited once; an empty expr returns "".
        Do Until i = lth
            i = i + 1

            If arr(i) Like "Sqrt|*" Then
                Dim SqrtParts() As String = arr(i).Split("|")
                Sol = Sol + "System.Math.Sqrt(" & SqrtParts(1) & ") "
            Else
                If arr(i) Like "Pi|*" Or arr(i) Like "Pi|" Then
                    Sol = Sol + "System.Math.PI "
                Else
                    Sol = Sol + arr(i) + " "
                End If
            End If
        Loop
        Sol = Sol.Trim()
        Return Sol

    End Function

    Dim Arit As New Arithmetic

    Public Ans As String

End Module
