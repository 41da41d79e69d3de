''' <summary>
''' Reads back the layers stored in EBNFGen.xml. Each Get function gathers the rep elements with one
''' sid (1 original code, 2 index code, 3 classification) and returns their concatenated text.
''' GetOrigPart calls LoadCodes first, so it sees whatever ProcessCode last added, then splits the
''' original text on spaces to pick out words.
''' </summary>
Module EBNFRead

    Public OrigCode As String = ""
    Public IndexCode As String = ""
    Public EBNFCode As String = ""

    Function GetOrigCode()

        Dim root As XElement = _
       <root>
               <%= From el In EBNFGen.xml.<rep> _
                   Where el.Attribute("sid") = "1" _
                   Select el %>
           </root>

        Return CStr(root)

    End Function


    Function GetIndexCode()

        Dim root As XElement = _
       <root>
               <%= From el In EBNFGen.xml.<rep> _
                   Where el.Attribute("sid") = "2" _
                   Select el %>
           </root>

        Return CStr(root)

    End Function

    Function GetEBNFCode()

        Dim root As XElement = _
       <root>
               <%= From el In EBNFGen.xml.<rep> _
                   Where el.Attribute("sid") = "3" _
                   Select el %>
           </root>

        Return CStr(root)

    End Function

    Sub LoadCodes()

        OrigCode = GetOrigCode()
        IndexCode = GetIndexCode()
        EBNFCode = GetEBNFCode()

    End Sub

    Function GetOrigPart(ByVal Index As String)

        LoadCodes()

        Dim s As String = ""
        Dim Index1 As Integer = 0
        Dim Index2 As Integer = 0

        ' A "first|last" index, the form ProcessCode writes for a multi-word span, selects a range
        ' of words; a plain number selects one word.
        If Index Like "*|*" Then
            Dim s2() As String = Index.Split("|")
            Index1 = CInt(s2(0))
            Index2 = CInt(s2(1))
        Else
            Index1 = CInt(Index)
        End If

        Dim s3() As String = OrigCode.Split(" ".ToCharArray())
        Dim n As Integer

        If Index2 <> 0 Then
            ' n starts one before Index1 so the first pass reads Index1; "2|4" yields " w2 w3 w4",
            ' with a leading space.
            n = Index1 - 1
            Do While (n <> Index2)
                n = n + 1
                s = s & " " & s3(n)
            Loop
        ElseIf Index2 = 0 Then
            s = s3(Index1)
        End If

        Return s

    End Function

End Module
