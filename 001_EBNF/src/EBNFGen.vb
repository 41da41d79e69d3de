''' <summary>
''' Builds three layers for one line of code: sid 1 is the spaced original, sid 2 the word
''' indexes, and sid 3 the grammar categories. xml2 holds the same layers for arithmetic spans.
''' </summary>
Module EBNFGen

    Public code As String = "" 'Original Code
    Public intcode As String = ""
    Public index As String = ""
    Public index2 As String = ""
    Public n As Integer = 0

    ''' <summary>
    ''' Each rep added later is one layer, and the readers select by sid, so each sid is
    ''' expected here once.
    ''' </summary>
    Public xml As XElement = <stmt id="1"></stmt>

    ''' <summary>
    ''' Each ProcessIntCode call adds a set of sid 1 to 3, and ret clears it once it has read sid 3.
    ''' </summary>
    Public xml2 As XElement = <stmt id="1"></stmt>

    Sub Main()
        Try
            Console.WriteLine("Enter a line of xmlmosaic code")
            code = Console.ReadLine()


            ' Puts a space before every '[' and after every ']' outside quotes, so brackets
            ' split into their own words. Example: x[1]=2 becomes "x [1] =2". On empty input i
            ' is -1 and the loop never runs.
            Dim i As Integer = code.Length - 1
            Dim j As Integer = -1
            Dim code2 As String = ""
            Dim isInString As Boolean = False
            Dim s As String
            Do While (j <> i)
                j = j + 1
                s = code(j)
                ' Each single quote toggles the string state, and brackets inside quotes are
                ' copied unchanged.
                If s = "'" Then
                    If isInString = False Then
                        isInString = True
                    ElseIf isInString = True Then
                        isInString = False
                    End If
                End If
                If (s <> "[" And s <> "]") Then
                    code2 = code2 & s
                ElseIf s = "[" Then
                    If isInString = False Then
                        code2 = code2 & " " & s
                    ElseIf isInString = True Then
                        code2 = code2 & s
                    End If
                ElseIf s = "]" Then
                    If isInString = False Then
                        code2 = code2 & s & " "
                    ElseIf isInString = True Then
                        code2 = code2 & s
                    End If
                End If
            Loop
            code = code2

            ' Removes the space added before a leading '[' or after a trailing ']'.
            code = code.Trim


            ' ProcessCode reads the field code, which now holds the spaced text. The sid 2
            ' indexes therefore match the words GetOrigPart splits out of sid 1.
            ProcessCode(code)

            Console.WriteLine("Enter an index")
            Dim s0 As String = Console.ReadLine()

            ' The index must be "n" or "a|b" as written in sid 2. A parse or range failure
            ' throws and is printed by the Catch.
            s0 = EBNFRead.GetOrigPart(s0)

            Console.WriteLine(s0)

            Console.ReadKey()
        Catch ex As Exception
            Console.WriteLine(ex)
            Console.ReadKey()
        End Try
    End Sub

    ''' <summary>
    ''' Split is on single spaces, so doubled spaces give empty words that still take an index.
    ''' </summary>
    Sub ProcessCode(ByVal stmt As String)

        Dim xml_ As XElement = <rep sid="1"><%= code %></rep>
        xml.Add(xml_)

        'First, Assign an index for each sub (s) and trim out unneeded spaces
        'This will result in a compressed version of the original code with no annotation
        Dim s() As String = code.Split(" ".ToCharArray())
        'If a word contains a single quote, assume the word is a comment or a literal
        'If a word contains a paranthesis, assume it is relevant to the next if section with the same indexing as the lowest-level paranthesis

        Dim sub_ As String = ""

        Dim code2 As String = ""
        Dim j As Integer = -1
        Dim i As Integer = s.Length - 1
        index = ""
        Do While (j <> i)
            j = j + 1
            sub_ = s(j)
            ' A quoted literal broken by spaces becomes one inclusive span, ending at the next
            ' word holding a quote. Example: "if 'a b' then" gives "0 1|2 3". A missing
            ' closing quote runs past the last word and throws.
            If sub_.Contains("'") And Not sub_ Like "*(*)" Then
                index = j.ToString
                If sub_ Like "'*'" Then
                    index = j
                Else
                    j = j + 1
                    Do While (s(j).Contains("'") = False)
                        j = j + 1
                    Loop
                    index = index & "|" & j.ToString
                End If
            ElseIf sub_.Contains("(") And sub_ <> "(=" And sub_ <> "!(" And sub_ <> "!(=" And sub_ <> "(" Then
                index = j.ToString
                If sub_ Like "*(*)" Or sub_ Like "*(*)*" Then
                    index = j
                Else
                    j = CallSpanEnd(s, j)
                    index = index & "|" & j.ToString
                End If
            ElseIf sub_.Contains("[") Then
                index = j.ToString
                If sub_ Like "*[[]*]" Then
                    index = j
                Else
                    j = j + 1
                    Do While s(j) Like "*]" = False
                        j = j + 1
                    Loop
                    index = index & "|" & j.ToString
                End If
            Else
                index = j 'ISNOTPARENS
            End If
            sub_ = index
            ' code2 becomes one space-separated index per word or span, and sid 2 stores it.
            code2 = code2 & sub_ & " "
        Loop
        code2 = code2.Trim()

        'code2 is now the indexed-code.  This will be used to return the original code during retrieval

        xml_ = <rep sid="2"><%= code2 %></rep>
        xml.Add(xml_)

        'Then, Assign an index for each sub (f) to determine the type of the sub
        'e.g. if = 1, 3 < 4 = 2 , then = 1, if = 1, 4 < 5 = 2, then = 1, printline = 3 etc.

        'Perhaps, make functions identified by: "*(*)"


        Dim s2() As String = code2.Split(" ".ToCharArray())
        Dim idx As String 'currect index
        Dim ident As String = "" 'identifiers
        Dim j2 As Integer = -1
        Dim i2 As Integer = s2.Length - 1

        Do While (j2 <> i2)
            j2 = j2 + 1
            idx = s2(j2)
            ' A span is rejoined with single spaces before it is classified. x starts one
            ' lower because the loop increments before reading.
            If idx.Contains("|") = False Then
                idx = s(idx)
            ElseIf idx.Contains("|") Then
                Dim s3() As String = idx.Split("|")
                Dim x As Integer = CInt(s3(0))
                Dim y As Integer = CInt(s3(1))
                x = x - 1
                idx = ""
                Do While (x <> y)
                    x = x + 1
                    idx = idx & s(x) & " "
                Loop
                idx = idx.Trim()
            End If
            idx = ret(idx)
            ident = ident & idx & " "
            ' A comment runs to the end of the line, so its words are not classified.
            If idx Like "comment*" Then Exit Do
        Loop

        ident = ident.Trim()

        xml_ = <rep sid="3"><%= ident %></rep>
        xml.Add(xml_)
        Console.WriteLine(xml)

        ' Overwrites the file in Documents\Code on every run, because append is False.
        My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Code")
        My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Code\xml.xml", xml.ToString, False)

        'The code is now ready to be stored.  It must be stored in such a way so that retrieving the original code will be easy.


    End Sub


    ''' <summary>
    ''' Same indexing and classification as ProcessCode, stored in xml2. There is no '[' branch,
    ''' so a bracketed word can be indexed differently than in ProcessCode.
    ''' </summary>
    Sub ProcessIntCode(ByVal stmt As String)
        intcode = stmt
        Dim xml_ As XElement = <rep sid="1"><%= intcode %></rep>
        xml2.Add(xml_)


        Dim s() As String = intcode.Split(" ".ToCharArray())
        Dim sub_ As String = ""
        Dim code2 As String = ""
        Dim j As Integer = -1
        Dim i As Integer = s.Length - 1
        index2 = ""
        Do While (j <> i)
            j = j + 1
            sub_ = s(j)
            If sub_.Contains("'") And Not sub_ Like "*(*)" Then
                index2 = j.ToString
                If sub_ Like "'*'" Then
                    index2 = j
                Else
                    j = j + 1
                    Do While (s(j).Contains("'") = False)
                        j = j + 1
                    Loop
                    index2 = index2 & "|" & j.ToString
                End If
            ElseIf sub_.Contains("(") And sub_ <> "(=" And sub_ <> "!(" And sub_ <> "!(=" And sub_ <> "(" Then
                index2 = j.ToString
                If sub_ Like "*(*)" Or sub_ Like "*(*)*" Then
                    index2 = j
                Else
                    j = CallSpanEnd(s, j)
                    index2 = index2 & "|" & j.ToString
                End If
            Else
                index2 = j
            End If
            sub_ = index2
            code2 = code2 & sub_ & " "
        Loop
        code2 = code2.Trim()


        xml_ = <rep sid="2"><%= code2 %></rep>
        xml2.Add(xml_)

        Dim s2() As String = code2.Split(" ".ToCharArray())
        Dim idx As String 'currect index
        Dim ident As String = "" 'identifiers
        Dim j2 As Integer = -1
        Dim i2 As Integer = s2.Length - 1

        Do While (j2 <> i2)
            j2 = j2 + 1
            idx = s2(j2)
            If idx.Contains("|") = False Then
                idx = s(idx)
            ElseIf idx.Contains("|") Then
                Dim s3() As String = idx.Split("|")
                Dim x As Integer = CInt(s3(0))
                Dim y As Integer = CInt(s3(1))
                x = x - 1
                idx = ""
                Do While (x <> y)
                    x = x + 1
                    idx = idx & s(x) & " "
                Loop
                idx = idx.Trim()
            End If
            idx = ret(idx)
            ident = ident & idx & " "
            If idx Like "comment*" Then Exit Do
        Loop

        ident = ident.Trim()

        xml_ = <rep sid="3"><%= ident %></rep>
        xml2.Add(xml_)
    End Sub

    ''' <summary>
    ''' Returns the index of the word where every '(' opened from word j on is closed, so a
    ''' nested call's ')' does not end the span.
    ''' </summary>
    Function CallSpanEnd(ByVal s() As String, ByVal j As Integer) As Integer
        Dim open As Integer = s(j).Split("(").Length - s(j).Split(")").Length
        Do
            j = j + 1
            open = open + s(j).Split("(").Length - s(j).Split(")").Length
        Loop While open > 0
        Return j
    End Function

    ''' <summary>
    ''' Order matters: type names and if/elseif/else must be tested before the letter pattern,
    ''' or they would become ident. Text matching no test, such as operators, is returned
    ''' unchanged.
    ''' </summary>
    Function ret(ByVal s As String) As String

        s = s.Trim()

        If s = "" Then
            s = ""
        ElseIf s Like "//*" Then
            s = "comment"
        ElseIf s Like "'*'" Then
            s = "str"
        ElseIf s = "string" Or s = "bool" Or s = "int" Or s = "double" Then
            s = "type"
        ElseIf s Like "Sqrt|*" Or s Like "Pi|*" Then
            Dim n As Integer = s.IndexOf("|")
            Dim ss As String = s.Substring(n + 1)
            ss = ret(ss)
            s = "infunc|" & ss

        ElseIf s Like "*(*)" Then
            Dim f As String = "func("
            Dim startIndex As Integer = s.IndexOf("(", 0) + 1
            Dim stopIndex As Integer = s.Length - 1
            Dim s2 As String = ""
            s2 = s.Substring(startIndex)
            ' Only the call's own closing ')' is removed, so a last argument that is a call keeps
            ' its own.
            s2 = s2.Substring(0, s2.Length - 1)
            Dim isInString As Boolean = False
            Dim depth As Integer = 0
            Dim c As Integer = -1
            Dim j As String = ""
            Dim i As Integer = s2.Length - 1
            Dim k As String
            Do While (c <> i)
                c = c + 1
                k = s2(c)
                If k = "'" Then
                    If isInString = False Then
                        isInString = True
                    ElseIf isInString = True Then
                        isInString = False
                    End If
                End If
                ' Commas inside a nested call's parentheses belong to that call's argument.
                If isInString = False And k = "(" Then depth = depth + 1
                If isInString = False And k = ")" Then depth = depth - 1
                If k <> "," Or depth > 0 Then j = j & k
                If k = "," Then
                    If isInString = False And depth = 0 Then
                        j = ret(j)
                        f = f & j & ","
                        j = ""
                    End If
                End If
                ' The last argument has no trailing comma, so it is flushed here.
                If c = i Then
                    j = ret(j)
                    f = f & j & ","
                    j = ""
                End If
            Loop
            f = f.Trim(",")
            f = f & ")" 'func(f(e) , ret(e) );result: func(f(e),ret(e))
            s = f

        ElseIf s.Contains(" + ") Or s.Contains(" - ") Or s.Contains(" * ") Or s.Contains(" / ") Then
            ProcessIntCode(s)

            ' xml2 holds only this expression's layers, because it is cleared after each read.
            Dim root As XElement = _
                <Root>
                        <%= From el In xml2.<rep> _
                            Where el.Attribute("sid") = "3" _
                            Select el %>
                    </Root>
            s = root
            xml2.RemoveNodes()
        ElseIf s = "if" Or s = "elseif" Or s = "else" Then
            s = s
        ElseIf s Like "[a-z]*" Or s Like "[A-Z]*" Then
            s = "ident"
        ElseIf s Like "[0-9]" Or s Like "[0-9]*" Or s Like "[0-9][0-9]*" Then
            s = "num"
        End If

        Return s
    End Function

End Module
