''' <summary>
''' Writes declarations, assignments and Console lines in VB, each line ending in vbCr. A value
''' means what the interpreter's Basic and Statements.StmtsGetVal make of it.
''' </summary>
Module Basic
    ''' <summary>
    ''' "int x" becomes "Dim x As Integer", with the type names Module1.Run uses for parameters.
    ''' </summary>
    Public Sub NewVar(ByVal Var As String)
        Dim str = Var.Split(" ")
        Dim VBType As String = str(0)
        If str(0) = "int" Then
            VBType = "Integer"
        ElseIf str(0) = "string" Then
            VBType = "String"
        ElseIf str(0) = "double" Then
            VBType = "Double"
        ElseIf str(0) = "bool" Then
            VBType = "Boolean"
        End If
        AddtoDest("Dim " & str(1) & " As " & VBType & vbCr)
    End Sub

    ''' <summary>
    ''' The name ends at the first "=", so "s = 'a=b'" keeps 'a=b' as the value. A value that is
    ''' one call of a class method, such as "Calc.Add(2,3)", is written by Relations.Input.
    ''' </summary>
    Public Sub AssignVal(ByVal assignment As String)
        Dim arr() As String = assignment.Split(New Char() {"="c}, 2)
        Dim Value As String = arr(1).Trim
        AddtoDest(arr(0).Trim & " = ")
        If Value Like "*.*(*)" And Not Value Like "*[ ']*(*" And Not Value Like "Console.*" And Not Value Like "FileSystem.*" Then
            Input(Value)
        Else
            AddtoDest(VBValue(Value) & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Only WriteLine is known, as in the interpreter. Its argument is the text between the first
    ''' "(" and the last ")".
    ''' </summary>
    Public Sub ConsoleP(ByVal Member As String)
        If Member Like "WriteLine(*)" Then
            AddtoDest("Console.WriteLine(" & VBValue(Member.Substring(10, Member.Length - 11)) & ")" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' A value holding single quotes is a string expression: 'Hi ' + name gives "Hi " &amp; name.
    ''' Console.ReadLine() stays, FileSystem.ReadAllText(f) reads through FileIO.FileSystem, and
    ''' anything else (numbers, variables, arithmetic, Sqrt|x, Pi|) goes through Math.MathExpr.
    ''' </summary>
    Public Function VBValue(ByVal Value As String) As String
        Value = Value.Trim
        If Value = "Console.ReadLine()" Then Return Value
        If Value Like "FileSystem.ReadAllText(*)" Then
            Return "FileIO.FileSystem.ReadAllText(" & VBValue(Value.Split("("c, ")"c)(1)) & ")"
        End If
        If Not Value.Contains("'") Then Return MathExpr(Value)
        Dim Text As String = ""
        Dim SQ As Boolean = False
        For Each c As Char In Value
            If c = "'"c Then
                SQ = Not SQ
                Text &= """"
            ElseIf c = """"c Then
                Text &= """"""
            ElseIf c = "+"c And SQ = False Then
                Text &= "&"
            Else
                Text &= c
            End If
        Next
        Return Text
    End Function
End Module
