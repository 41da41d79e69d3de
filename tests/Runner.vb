''' <summary>
''' Starts a part's built program under Mono as the README's start commands do: typed answers on
''' standard input, in a new folder that is also HOME, with MONO_IOMAP=all only where asked.
''' </summary>
Module Runner
    ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    ' The tests run from tests/bin/Configuration/net48, four folders below the repository.
    ReadOnly Configuration As String = New DirectoryInfo(BaseDir).Parent.Name
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(BaseDir, "..", "..", "..", ".."))

    Function ExePath(Part As String, Name As String) As String
        Return Path.Combine(Root, Part, "src", "bin", Configuration, "net48", Name)
    End Function

    Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "xmlo" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' Returns standard output followed by standard error. Without Display the program has no X
    ''' display, so a message box throws at once instead of waiting for a click. With PressEnter,
    ''' xdotool presses Enter on every window every 3 seconds, which closes a message box.
    ''' </summary>
    Function Run(Exe As String, Input As String, Folder As String, Optional IOMap As Boolean = False, Optional Display As Boolean = False, Optional PressEnter As Boolean = False, Optional Tries As Integer = 3) As String
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .RedirectStandardError = True, .WorkingDirectory = Folder}
        Info.EnvironmentVariables("HOME") = Folder
        Info.EnvironmentVariables.Remove("MONO_IOMAP")
        If IOMap Then Info.EnvironmentVariables("MONO_IOMAP") = "all"
        If Not Display Then Info.EnvironmentVariables.Remove("DISPLAY")
        Using P As Process = Process.Start(Info)
            P.StandardInput.Write(Input)
            P.StandardInput.Close()
            Dim Out = P.StandardOutput.ReadToEndAsync()
            Dim Err = P.StandardError.ReadToEndAsync()
            For Press = 1 To If(PressEnter, 20, 0)
                If P.WaitForExit(3000) Then Exit For
                Process.Start("xdotool", "search --name . key --window %@ Return").WaitForExit()
            Next
            If Not P.WaitForExit(180000) Then P.Kill()
            Dim Output = Out.Result & Err.Result
            ' Under Xvfb, Mono now and then fails to open the display before Main runs, so such a
            ' run is started again.
            If Display AndAlso Tries > 1 AndAlso Output.Contains("Could not open display") Then
                Return Run(Exe, Input, Folder, IOMap, Display, PressEnter, Tries - 1)
            End If
            Return Output
        End Using
    End Function

    ''' <summary>
    ''' Writes ClassName.xml with one method for each code text, the ids running from 1 as LoadFile and
    ''' Relations.GetCode read them.
    ''' </summary>
    Sub WriteClass(Folder As String, ClassName As String, ParamArray Codes() As String)
        Dim Cls = <Class>
                      <Counter><Count><%= Codes.Length %></Count></Counter>
                      <%= From i In Enumerable.Range(1, Codes.Length)
                          Select <Method id=<%= i %>>
                                     <Name id=<%= i %>><%= Codes(i - 1).Split("("c)(0).Split(" "c)(1) %></Name>
                                     <Code id=<%= i %>><%= Codes(i - 1) %></Code>
                                 </Method> %>
                  </Class>
        Cls.Save(Path.Combine(Folder, ClassName & ".xml"))
    End Sub

    ''' <summary>
    ''' Solution.xml starts the first class and includes them all.
    ''' </summary>
    Sub WriteSolution(Folder As String, ParamArray ClassNames() As String)
        Dim Sol = <Solution>
                      <StartClass><%= ClassNames(0) %>.xml</StartClass>
                      <Include><%= String.Join(" ", ClassNames.Select(Function(n) "Include " & n & ".xml;")) %></Include>
                  </Solution>
        Sol.Save(Path.Combine(Folder, "Solution.xml"))
    End Sub

    Function Lines(Output As String) As String()
        Return Output.Replace(vbCr, "").Split(CChar(vbLf))
    End Function

    ''' <summary>
    ''' The line printed right after the line Prompt, such as the answer to a prompt.
    ''' </summary>
    Function LineAfter(Printed As String(), Prompt As String) As String
        Return Printed.SkipWhile(Function(l) l <> Prompt).ElementAt(1)
    End Function
End Module
