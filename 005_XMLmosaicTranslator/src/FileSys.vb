Module FileSys
    Public Sub ProcessFS(ByVal MetCall As String)

    End Sub
End Module
