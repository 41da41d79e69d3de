Module Relations
    Public ClassAdd As String = ""
    Public MakeVar As Boolean = False
    Public CurrentMethod As String = ""

    ''' <summary>
    ''' Inside class Calc, "Calc.Add(1, 'hi')" emits Add(1, "hi"), while calls to other classes keep
    ''' the full dotted name. Arguments are split on every comma, and single quotes become double
    ''' quotes.
    ''' </summary>
    Sub Input(ByVal Request As String)
        Dim dots() As String = Request.Split("("c, ")"c)
        Dim Cldr As String = dots(0)
        Cldr = Cldr.Trim
        Dim clds() As String = Cldr.Split(".")
        Dim cods As String = dots(1)
        Dim codeCuts() As String = cods.Split(",")
        Dim codes As String = ""
        For Each itm As String In codeCuts
            If itm.Contains("'") Then
                itm = itm.Trim
                itm = itm.Trim("'")
                itm = """" & itm & """"
            Else
                itm = itm.Trim
            End If
            codes = codes & itm & ", "
        Next
        codes = codes.Trim
        codes = codes.Trim(",")

        clds(0) = clds(0).Trim
        If clds(0) = ClassNam Then
            AddtoDest(clds(1))
        Else
            AddtoDest(Cldr)
        End If
        AddtoDest("(" & codes & ")" & vbCr)
    End Sub
End Module
