''' <summary>
''' Runs the variable and console statements of an XMLmosaic program, keeping every declared
''' variable in vars.xml under the user's Documents\XMLO folder. NewVar records a name in varlist
''' and has AddVar append a typed, blank entry. AssignVal works out the right side of an assignment
''' (console input, file text, an arithmetic or string expression, or another variable) and rewrites
''' that entry's value. GetVal and GetTyp read entries back by name. Each write rebuilds the whole
''' file from its entries with sequential ids 1..Count, so the ids and the Counter element must stay
''' in step. EvalStr leaves its result in the shared Strs field instead of returning it.
''' </summary>
Module Basic
    ''' <summary>
    ''' Names declared so far, each followed by ';'. NewVar checks it to skip a second declaration
    ''' of the same name, and it lasts only for the run, unlike vars.xml.
    ''' </summary>
    Public varlist As String = ""
    ''' <summary>
    ''' Result of the last EvalStr call, read by AssignVal straight after that call.
    ''' </summary>
    Public Strs As String = ""
    Public Sub ConsoleP(ByVal Member As String) 'Prints a Console Line
        ' Splitting on both parentheses means "WriteLine(x)" gives parts(0) = "WriteLine". The
        ' argument runs to the last ")", so "WriteLine('Side (cm)')" prints Side (cm).
        Dim parts = Member.Split("("c, ")"c)
        If parts(0) = "WriteLine" Then
            ' 10 is the length of "WriteLine(", so the argument starts right after its opening
            ' parenthesis, and StmtsGetVal turns it into the printed text.
            Dim SP = Member.Substring(10, Member.LastIndexOf(")") - 10)
            Console.WriteLine(StmtsGetVal(SP))
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Declares a variable from text such as "int count": the first word is the type keyword and
    ''' the second the name. A name already in varlist is ignored, so a redeclaration keeps the old
    ''' entry and its value.
    ''' </summary>
    Public Sub NewVar(ByVal Var As String)
        Dim str = Var.Split(" ")
        Dim parts = varlist.Split(";")
        Dim match As Boolean = False
        For Each tr In parts
            If tr = str(1) Then
                match = True
            End If
        Next
        If match = False Then
            ' The name is recorded before the type is checked, so a keyword outside the five below
            ' adds it to varlist without writing an entry.
            varlist &= str(1) & ";"
            If str(0) = "string" Then
                Call AddVar(str(1), "string")
            ElseIf str(0) = "int" Then
                Call AddVar(str(1), "integer")
            ElseIf str(0) = "double" Then
                Call AddVar(str(1), "double")
            ElseIf str(0) = "bool" Then
                Call AddVar(str(1), "boolean")
            ElseIf str(0) = "void" Then
                Call AddVar(str(1), "string")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends a variable to vars.xml by reading every existing entry and writing the whole file
    ''' again, with the new entry last.
    ''' </summary>
    Public Sub AddVar(ByVal Name As String, ByVal Type As String)
        Dim myXML = XElement.Load(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml")

        ' Wrapping the query result in a root element lets CInt and CStr read the text of the
        ' matched element; every lookup below uses the same pattern.
        Dim xcount = <root><%= From el In myXML.Elements("Counter").Elements("Count") Select el %></root>
        Dim count As Integer = CInt(xcount)
        Dim NewVars = ""
        NewVars &= "<Variables>" & vbCr & "<Type>XMLmosaic Variables</Type>" & vbCr
        Dim i As Integer = 0
        ' Copies ids 1..count in order; with count 0 the loop does not run.
        Do Until i = count
            i += 1
            Dim xNameEl = <root><%= From el In myXML.Elements("Var").Elements("Name") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvarname = CStr(xNameEl)
            Dim xTypeEl = <root><%= From el In myXML.Elements("Var").Elements("Type") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvartype = CStr(xTypeEl)
            Dim xValueEl = <root><%= From el In myXML.Elements("Var").Elements("Value") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvarvalue = CStr(xValueEl)
            Dim XMLentry = <Var>
                               <Name id=<%= i %>><%= xvarname %></Name>
                               <Type id=<%= i %>><%= xvartype %></Type>
                               <Value id=<%= i %>><%= xvarvalue %></Value>
                           </Var>
            NewVars &= XMLentry.ToString & vbCr
        Loop
        ' The new entry gets id count + 1 and a single space as its value. With Count 2, for
        ' example, it becomes id 3 and Count is rewritten as 3.
        i += 1
        Dim NewXMLentry = <Var>
                              <Name id=<%= i %>><%= Name %></Name>
                              <Type id=<%= i %>><%= Type %></Type>
                              <Value id=<%= i %>><%= " " %></Value>
                          </Var>
        Dim UpdatedCount = <Counter>
                               <Count><%= i %></Count>
                           </Counter>
        NewVars &= NewXMLentry.ToString & vbCr & UpdatedCount.ToString & vbCr & "</Variables>"
        ' False overwrites the file instead of appending to it.
        My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml", NewVars, False)
    End Sub
    ''' <summary>
    ''' Handles "name = value". It works out the value text, normalises it into a new assignment
    ''' string, and then rewrites the named entry in vars.xml.
    ''' </summary>
    Public Sub AssignVal(ByVal assignment As String)
        Dim arr(1) As String : arr(0) = "" : arr(1) = ""
        Dim index As Integer = -1
        Dim max As Integer = assignment.Length - 1
        Dim str As String = ""
        Dim c As String = ""
        Dim SQ As Boolean = False
        ' Splits at an '=' outside single quotes: the text before it becomes arr(0), and the rest
        ' up to the end becomes arr(1). Quote marks are kept, so "s = 'a=b'" gives arr(0) "s" and
        ' arr(1) "'a=b'". With several unquoted '=', arr(0) gets the text just before the last
        ' one.
        Do Until index = max
            index += 1
            c = CStr(assignment(index))
            If c = "'" Then
                If SQ = False Then
                    SQ = True
                ElseIf SQ = True Then
                    SQ = False
                End If
            End If
            If c = "=" And SQ = True Then
                str &= c
            ElseIf c = "=" And SQ = False Then
                str = str.Trim
                arr(0) = str
                str = ""
            Else
                str &= c
            End If
            If index = max Then
                str = str.Trim
                arr(1) = str
                str = ""
            End If
        Loop
        arr(0) = arr(0).Trim
        arr(1) = arr(1).Trim
        Dim VType As String = CStr(GetTyp(arr(0)))
        ' Console input is read only here. A string value is wrapped in quotes so that the second
        ' parse and the type checks below treat it as a literal.
        If arr(1) = "Console.ReadLine()" Then
            If VType = "string" Then
                Dim Inp As String = Console.ReadLine
                assignment = arr(0) & " = '" & Inp & "'"
            ElseIf VType = "boolean" Then
                Dim Inp As String = Console.ReadLine
                assignment = arr(0) & " = " & Inp
            ElseIf VType = "integer" Or VType = "double" Then
                Dim Inp As String = Console.ReadLine
                assignment = arr(0) & " = " & Inp
            End If
        ElseIf arr(1) Like "FileSystem.ReadAllText(*)" Then
            ' sp(1) is the text between the first '(' and the next ')'. StmtsGetVal resolves it to
            ' a path, and the file's whole text becomes the value.
            Dim sp = arr(1).Split("("c, ")"c)
            Dim f = sp(1).Trim
            f = StmtsGetVal(f)
            Dim val = My.Computer.FileSystem.ReadAllText(f)
            If VType = "string" Then
                assignment = arr(0) & " = '" & val & "'"
            ElseIf VType = "boolean" Then
                assignment = arr(0) & " = " & val
            ElseIf VType = "integer" Or VType = "double" Then
                assignment = arr(0) & " = " & val
            End If
        ElseIf arr(1).Contains(" * ") = True Or arr(1).Contains(" / ") = True Or arr(1).Contains(" - ") = True Or arr(1).Contains(" + ") = True Or arr(1).Contains("Sqrt|") = True And arr(1).Contains("'") = False Or arr(1).Contains("Pi|") = True Or arr(1) Like "*.*(*)*" Or arr(1) Like "*.*.*(*)*" And Not arr(1) = "Console.ReadLine()" And Not arr(1).Contains("FileSystem.ReadAllText") Then
            ' Numbers go through Math.MathExpr and take Math.Ans, while strings go through EvalStr
            ' and are quoted. A boolean target keeps the assignment as written.
            If GetTyp(arr(0)) = "integer" Or GetTyp(arr(0)) = "double" Then
                Math.MathExpr(arr(1))
                assignment = arr(0) & " = " & Math.Ans
            End If
            If GetTyp(arr(0)) = "string" Then
                EvalStr(arr(1))
                assignment = arr(0) & " = '" & Strs & "'"
            End If
        End If
        ' Parses the possibly rewritten assignment again in the same way, so the checks below see
        ' the final value text.
        Dim arr2(1) As String : arr2(0) = "" : arr2(1) = ""
        Dim index2 As Integer = -1
        Dim max2 As Integer = assignment.Length - 1
        Dim str2 As String = ""
        Dim c2 As String = ""
        Dim SQ2 As Boolean = False
        Do Until index2 = max2
            index2 += 1
            c2 = CStr(assignment(index2))
            If c2 = "'" Then
                If SQ2 = False Then
                    SQ2 = True
                ElseIf SQ2 = True Then
                    SQ2 = False
                End If
            End If
            If c2 = "=" And SQ2 = True Then
                str2 &= c2
            ElseIf c2 = "=" And SQ2 = False Then
                str2 = str2.Trim
                arr2(0) = str2
                str2 = ""
            Else
                str2 &= c2
            End If
            If index2 = max2 Then
                str2 = str2.Trim
                arr2(1) = str2
                str2 = ""
            End If
        Loop
        arr2(0) = arr2(0).Trim(" "c)
        arr2(1) = arr2(1).Trim(" "c)
        Dim type As String = CStr(GetTyp(arr2(0)))
        If type = "string" Then
            ' A string value without a quoted part is taken as a variable name and replaced by
            ' that variable's value. For example, "b = a" with a holding Hi becomes "b = Hi".
            If arr2(1) Like "*'*'*" Or arr2(1) Like "'*'" Then
                'do nothing
            Else
                assignment = arr2(0) & " = " & GetVal(arr2(1))
            End If
        ElseIf type = "boolean" Then
            ' Only these four spellings are kept as literals; any other text is looked up as a
            ' variable name.
            If arr2(1) Like "true" Or arr2(1) Like "false" Or arr2(1) Like "False" Or arr2(1) Like "True" Then
                'do nothing
            Else
                assignment = arr2(0) & " = " & GetVal(arr2(1))
            End If
        ElseIf type = "integer" Or type = "double" Then
            ' A value starting with a letter is read as a variable name, and any other value stays
            ' as a number.
            If arr2(1) Like "[A-Z]*" Or arr2(1) Like "[a-z]*" Or arr2(1) Like "[A-Z]" Or arr2(1) Like "[a-z]" Then
                assignment = arr2(0) & " = " & GetVal(arr2(1))
            End If
        End If
        Dim myXML = XElement.Load(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml")
        Dim xcount = <root><%= From el In myXML.Elements("Counter").Elements("Count") Select el %></root>
        Dim count As Integer = CInt(xcount)
        ' Splitting at the first '=' with a limit of 2 keeps any further '=' inside the value.
        Dim NameValue As String() = assignment.Split(New Char() {"="c}, 2)
        NameValue(0) = NameValue(0).Trim(" "c)
        NameValue(1) = NameValue(1).Trim(" "c)
        Dim NewVars = ""
        NewVars &= "<Variables>" & vbCr & "<Type>XMLmosaic Variables</Type>" & vbCr
        Dim i As Integer = 0
        ' Finds the id of the entry whose Name equals the target. The entries before it are copied
        ' unchanged, that entry is rebuilt, and then the rest are copied up to Count.
        Dim allvarXNm = <root><%= From el In myXML.Elements("Var").Elements("Name") Where el.Value = NameValue(0) Select el.Attribute("id").Value %></root>
        Dim varid As Integer = CInt(allvarXNm)
        ' With varid 1 this loop does not run. For example, Count 3 and varid 2 copy id 1, rebuild
        ' id 2 and copy id 3.
        Do Until i = varid - 1
            i += 1
            Dim xNameEl = <root><%= From el In myXML.Elements("Var").Elements("Name") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvarname = CStr(xNameEl)
            Dim xTypeEl = <root><%= From el In myXML.Elements("Var").Elements("Type") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvartype = CStr(xTypeEl)
            Dim xValueEl = <root><%= From el In myXML.Elements("Var").Elements("Value") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim xvarvalue = CStr(xValueEl)
            Dim XMLentry = <Var>
                               <Name id=<%= i %>><%= xvarname %></Name>
                               <Type id=<%= i %>><%= xvartype %></Type>
                               <Value id=<%= i %>><%= xvarvalue %></Value>
                           </Var>
            NewVars &= XMLentry.ToString & vbCr
        Loop
        i += 1
        Dim xaNameEl = <root><%= From el In myXML.Elements("Var").Elements("Name") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
        Dim xavname = CStr(xaNameEl)
        Dim xaTypeEl = <root><%= From el In myXML.Elements("Var").Elements("Type") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
        Dim xatype = CStr(xaTypeEl)
        Dim AssignedEntry As XElement
        ' The value is converted by the stored type. Strings lose their surrounding single quotes,
        ' integers go through CInt (which rounds, so 3.7 becomes 4), doubles go through CDbl and
        ' booleans through CBool. Any other type gets an empty value.
        If xatype = "string" Then
            NameValue(1) = NameValue(1).Trim("'"c)
            AssignedEntry = <Var>
                                  <Name id=<%= i %>><%= xavname %></Name>
                                  <Type id=<%= i %>><%= xatype %></Type>
                                  <Value id=<%= i %>><%= NameValue(1) %></Value>
                              </Var>
        ElseIf xatype = "integer" Then
            AssignedEntry = <Var>
                                  <Name id=<%= i %>><%= xavname %></Name>
                                  <Type id=<%= i %>><%= xatype %></Type>
                                  <Value id=<%= i %>><%= CInt(NameValue(1)) %></Value>
                              </Var>
        ElseIf xatype = "double" Then
            AssignedEntry = <Var>
                                  <Name id=<%= i %>><%= xavname %></Name>
                                  <Type id=<%= i %>><%= xatype %></Type>
                                  <Value id=<%= i %>><%= CDbl(NameValue(1)) %></Value>
                              </Var>
        ElseIf xatype = "boolean" Then
            AssignedEntry = <Var>
                                  <Name id=<%= i %>><%= xavname %></Name>
                                  <Type id=<%= i %>><%= xatype %></Type>
                                  <Value id=<%= i %>><%= CBool(NameValue(1)) %></Value>
                              </Var>
        Else
            AssignedEntry = <Var>
                                  <Name id=<%= i %>><%= xavname %></Name>
                                  <Type id=<%= i %>><%= xatype %></Type>
                                  <Value id=<%= i %>><%= "" %></Value>
                              </Var>
        End If
        NewVars &= AssignedEntry.ToString & vbCr
        ' Because i ends at count, the Counter is rewritten with the same number.
        Do Until i = count
            i += 1
            Dim avNameEl = <root><%= From el In myXML.Elements("Var").Elements("Name") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim avname = CStr(avNameEl)
            Dim aTypeEl = <root><%= From el In myXML.Elements("Var").Elements("Type") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim atype = CStr(aTypeEl)
            Dim aValueEl = <root><%= From el In myXML.Elements("Var").Elements("Value") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
            Dim avalue = CStr(aValueEl)
            Dim NewXMLentry = <Var>
                                  <Name id=<%= i %>><%= avname %></Name>
                                  <Type id=<%= i %>><%= atype %></Type>
                                  <Value id=<%= i %>><%= avalue %></Value>
                              </Var>
            NewVars &= NewXMLentry.ToString & vbCr
        Loop
        Dim UpdatedCount = <Counter>
                               <Count><%= i %></Count>
                           </Counter>
        NewVars &= UpdatedCount.ToString & vbCr & "</Variables>"
        My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml", NewVars, False)
    End Sub
    ''' <summary>
    ''' Returns a variable's stored text. It finds the id on the Name element equal to VarName, then
    ''' reads the Value element with that id. With no return type declared, callers receive an
    ''' Object holding the string.
    ''' </summary>
    Public Function GetVal(ByVal VarName As String)
        Dim myXML = XElement.Load(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml")
        Dim x = <root><%= From el In myXML.Elements("Var").Elements("Name") Where el.Value = VarName Select el.Attribute("id").Value %></root>
        Dim i As Integer = CInt(x)
        Dim vx = <root><%= From el In myXML.Elements("Var").Elements("Value") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
        Dim val = CStr(vx)
        Return val
    End Function
    ''' <summary>
    ''' Uses the same lookup as GetVal but returns the Type text written by NewVar's mapping, which
    ''' AssignVal compares against "string", "integer", "double" and "boolean".
    ''' </summary>
    Public Function GetTyp(ByVal VarName As String)
        Dim myXML = XElement.Load(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\XMLO\vars.xml")
        Dim x = <root><%= From el In myXML.Elements("Var").Elements("Name") Where el.Value = VarName Select el.Attribute("id").Value %></root>
        Dim i As Integer = CInt(x)
        Dim tx = <root><%= From el In myXML.Elements("Var").Elements("Type") Where CStr(el.Attribute("id")) = i.ToString Select el %></root>
        Dim typ = CStr(tx)
        Return typ
    End Function
    ''' <summary>
    ''' Joins the parts of a string expression that are separated by '+' outside single quotes, and
    ''' stores the result in Strs. Each part is handled the same way, whether a '+' ends it or it is
    ''' the last one. A call form goes to Relations.CallValue, and a quoted part loses its quotes.
    ''' Other text is replaced by a variable's value when GetVal gives non-empty text, and is
    ''' otherwise kept as written.
    ''' </summary>
    Public Sub EvalStr(ByVal expr As String)
        Dim Ans As String = "" 'define result variable
        expr = expr.Trim
        Dim str As String = ""
        Dim max As Integer = expr.Length - 1
        Dim SQ As Boolean = False
        Dim c As String = ""
        Dim index As Integer = -1
        Do Until index = max
            index += 1
            c = CStr(expr(index))
            ' The quote toggle runs before the character is added, so quote marks stay in the part
            ' and the quoted test below can recognise them.
            If c = "'" Then
                If SQ = False Then
                    SQ = True
                ElseIf SQ = True Then
                    SQ = False
                End If
            End If
            ' An unquoted '+' is dropped, while inside quotes it is kept as text.
            If SQ = False Then
                If Not c = "+" Then
                    str &= c
                End If
            ElseIf SQ = True Then
                str &= c
            End If
            If c = "+" And SQ = False Then
                str = str.Trim
                ' A piece that looks like a call is replaced by the value it returns.
                If str Like "*.*(*)" Or str Like "*(*)" Then
                    str = str.Trim
                    str = Relations.CallValue(str)
                    Ans &= str
                ElseIf str Like "'*'" Then
                    str = str.Trim
                    str = str.Trim("'"c)
                    Ans &= str
                ElseIf Not str Like "'*'" Then
                    str = str.Trim
                    If GetVal(str) <> "" Then
                        str = GetVal(str)
                    End If
                    Ans &= str
                End If
                str = ""
            End If
            ' The last part has no '+' after it, so it is flushed here. For example, "'Hi ' +
            ' name" with name holding Bob adds "Hi " and then Bob, so Strs becomes "Hi Bob".
            If index = max Then
                str = str.Trim
                If str Like "*.*(*)" Or str Like "*(*)" Then
                    str = str.Trim
                    str = Relations.CallValue(str)
                    Ans &= str
                ElseIf str Like "'*'" Then
                    str = str.Trim
                    str = str.Trim("'"c)
                    Ans &= str
                ElseIf Not str Like "'*'" Then
                    str = str.Trim
                    If GetVal(str) <> "" Then
                        str = GetVal(str)
                    End If
                    Ans &= str
                End If
                str = ""
            End If
        Loop
        Strs = Ans
    End Sub
End Module
