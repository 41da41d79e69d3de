Module FileSys

    ''' <summary>
    ''' Splitting "Name(args)" on both parentheses puts the name in NameAndArgs(0) and the argument
    ''' text in NameAndArgs(1). Unknown names do nothing.
    ''' </summary>
    Sub ProcessFS(ByVal MetCall As String)
        Dim NameAndArgs() As String = MetCall.Split("("c, ")"c)
        Select Case NameAndArgs(0)
            Case Is = "WriteAllText"
                WriteAll(NameAndArgs(1))
            Case Is = "CreateDirectory"
                CDir(NameAndArgs(1))
            Case Else
                'The pattern doesn't exist
        End Select
    End Sub

    Sub WriteAll(ByVal params As String)
        ' Arguments are split on every comma. The third becomes a Boolean choosing append over
        ' overwrite.
        Dim Parameters() As String = params.Split(","c)
        Dim FilePath As String = StmtsGetVal(Parameters(0).Trim)
        Dim Content As String = StmtsGetVal(Parameters(1).Trim)
        Dim Append As Boolean = StmtsGetVal(Parameters(2).Trim)
        My.Computer.FileSystem.WriteAllText(FilePath, Content, Append)
    End Sub
    Sub CDir(ByVal add As String)
        add = StmtsGetVal(add.Trim)
        My.Computer.FileSystem.CreateDirectory(add)
    End Sub
End Module
