Module FileSys
    ''' <summary>
    ''' WriteAllText(path, text, append) and CreateDirectory(path) become the calls of the same
    ''' form in Microsoft.VisualBasic.FileIO.FileSystem. Other names write nothing.
    ''' </summary>
    Public Sub ProcessFS(ByVal MetCall As String)
        Dim NameAndArgs() As String = MetCall.Split("("c, ")"c)
        If NameAndArgs(0) = "WriteAllText" Or NameAndArgs(0) = "CreateDirectory" Then
            Dim Args As String = ""
            For Each Arg As String In NameAndArgs(1).Split(","c)
                Args &= VBValue(Arg) & ", "
            Next
            AddtoDest("FileIO.FileSystem." & NameAndArgs(0) & "(" & Args.TrimEnd(" "c, ","c) & ")" & vbCr)
        End If
    End Sub
End Module
