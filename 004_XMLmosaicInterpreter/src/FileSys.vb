Module FileSys

    ''' <summary>
    ''' Splitting "Name(args)" on both parentheses puts the name in Limiter1(0) and the argument
    ''' text in Limiter1(1). Unknown names do nothing.
    ''' </summary>
    Sub ProcessFS(ByVal MetCall As String)
        Dim Limiter As String = MetCall
        Dim Limiter1() As String = Limiter.Split("("c, ")"c)
        Select Case Limiter1(0)
            Case Is = "WriteAllText"
                WriteAll(Limiter1(1))
            Case Is = "CreateDirectory"
                CDir(Limiter1(1))
            Case Else
                'The pattern doesn't exist
        End Select
    End Sub

    Sub WriteAll(ByVal params As String)
        ' Arguments are split on every comma. The third becomes a Boolean choosing append over
        ' overwrite.
        Dim Parameters() As String = params.Split(CType(",", Char))
        Dim URL As String = StmtsGetVal(Parameters(0).Trim)
        Dim Content As String = StmtsGetVal(Parameters(1).Trim)
        Dim AllText As Boolean = CType(StmtsGetVal(Parameters(2).Trim), Boolean)
        My.Computer.FileSystem.WriteAllText(URL, Content, AllText)
    End Sub
    Sub CDir(ByVal add As String)
        add = StmtsGetVal(add.Trim)
        My.Computer.FileSystem.CreateDirectory(add)
    End Sub
End Module
