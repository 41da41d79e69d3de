''' <summary>
''' Writes a call to a translated method together with its arguments. Arguments are split at commas
''' and trimmed, and one containing a single quote has its outer quotes replaced by double quotes,
''' so 'hi' becomes "hi". A call prefixed with the current module's name (ClassNam) is written with
''' the bare member name.
''' </summary>
Module Relations
    Public ClassAdd As String = ""
    Public MakeVar As Boolean = False
    Public CurrentMethod As String = ""

    Sub Input(ByVal Request As String)
        Dim NameAndArgs() As String = Request.Split("("c, ")"c)
        Dim FullName As String = NameAndArgs(0)
        FullName = FullName.Trim
        Dim ClassAndMeth() As String = FullName.Split(".")
        Dim codeCuts() As String = NameAndArgs(1).Split(",")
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

        ClassAndMeth(0) = ClassAndMeth(0).Trim
        If ClassAndMeth(0) = ClassNam Then
            AddtoDest(ClassAndMeth(1))
        Else
            AddtoDest(FullName)
        End If
        AddtoDest("(" & codes & ")" & vbCr)
    End Sub
End Module
