Module FileSys
    ''' <summary>
    ''' WriteAllText(path, text, append) and CreateDirectory(path) become the calls of the same
    ''' form in Microsoft.VisualBasic.FileIO.FileSystem. Other names write nothing.
    ''' </summary>
    Public Sub ProcessFS(ByVal MetCall As String)
        Dim Limiter1() As String = MetCall.Split("("c, ")"c)
        If Limiter1(0) = "WriteAllText" Or Limiter1(0) = "CreateDirectory" Then
            Dim Args As String = ""
            For Each Arg As String In Limiter1(1).Split(","c)
                Args &= VBValue(Arg) & ", "
            Next
            AddtoDest("FileIO.FileSystem." & Limiter1(0) & "(" & Args.TrimEnd(" "c, ","c) & ")" & vbCr)
        End If
    End Sub
End Module
