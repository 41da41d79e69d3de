Module Relations
    Public ClassAdd As String = ""
    Public MakeVar As Boolean = False
    Public CurrentMethod As String = ""

    ''' <summary>
    ''' Expects "Class.Method(args)". For "myClass.MyMeth(5)" the name is "myClass.MyMeth" and
    ''' params is "5". A request without "(" has no second part and throws.
    ''' </summary>
    Public Sub Input(Request As String)
        Dim FullName, params As String
        Dim NameAndParam = Request.Split(New Char() {"("c, ")"c})
        FullName = NameAndParam(0)
        params = NameAndParam(1)
        FindMethod(FullName, params) 'gets current method in CurrentMethod
    End Sub

    ''' <summary>
    ''' Runs a call with MakeVar set, so its return value lands in the variable named after the
    ''' method, which Input leaves in CurrentMethod. That value is returned, and CurrentMethod gets
    ''' back the running method's name.
    ''' </summary>
    Public Function CallValue(Request As String) As String
        Dim Running As String = CurrentMethod
        MakeVar = True
        Input(Request)
        MakeVar = False
        CallValue = GetVal(CurrentMethod)
        CurrentMethod = Running
    End Function

    ''' <summary>
    ''' Only a two-part "Class.Method" name is looked up; a three-part name does nothing.
    ''' </summary>
    Public Sub FindMethod(FullName As String, params As String)
        Dim ClassAndMeth() As String = FullName.Split(".")
        If ClassAndMeth.Length = 2 Then
            Dim ClassName = ClassAndMeth(0), MethodName = ClassAndMeth(1)
            FindInclude(ClassName, MethodName, params)
        ElseIf ClassAndMeth.Length = 3 Then
        End If
    End Sub

    Public Sub FindInclude(ClassName As String, MethodName As String, params As String)
        'get add of class.xml
        Dim SolFile As XElement = XElement.Load(SolAdd)
        Dim root As New XElement("Root")
        ' The Include elements are joined into one text whose entries end with ";". Line breaks
        ' are removed first so an entry may span lines.
        root.Add(From el In SolFile.Elements("Include"))
        Dim LinesSol() As String = root.Value.Split(vbLf)
        Dim SolLines = "" 'solution lines 
        For Each line In LinesSol
            SolLines &= line
        Next

        Dim Lines() As String = SolLines.Split(";")

        For Each line In Lines
            line = line.Trim
            ' Each entry reads "Include path". The file name after the last "\" must equal
            ' ClassName & ".xml".
            If line Like ("Include*") Then
                Dim AddAndName() As String = line.Split(" ")
                Dim Add_ClassName = AddAndName(1) 'gets add (possible class)
                Dim ClassAddFrags() = Add_ClassName.Split("\")
                Dim ClassNameAndExt = ClassAddFrags(ClassAddFrags.Length - 1)
                If ClassNameAndExt = ClassName & ".xml" Then
                    ClassAdd = Add_ClassName
                    ' Every matching entry loads and runs the method again, so a class listed
                    ' twice runs twice.
                    LoadMethod(MethodName, params)
                End If
            End If
        Next
    End Sub

    Public Sub LoadMethod(MethodName As String, params As String)
        Dim ClassFile As XElement = XElement.Load(ClassAdd) 'add has been set with look for Include above
        Dim StmtAndLocals As String = GetCode(MethodName, ClassFile) 'gets method code
        ' Cleared once the code is read, so the next lookup starts without a path.
        ClassAdd = "" 'reset to nothing
        ' The text before the first "{" is the header "type name(param; param)".
        Dim StmtsAndLocals() As String = StmtAndLocals.Split(New Char() {"{", "}"})
        Dim Stmts = StmtsAndLocals(0)
        Dim HeadAndVars() As String = Stmts.Split("("c, ")"c)
        Dim Head() As String = HeadAndVars(0).Split(" ")
        CurrentMethod = Head(1) 'sets current method
        ' When MakeVar is set, the header text such as "double Add" is declared as a variable. Its
        ' second word is the name RetVal assigns to.
        If MakeVar = True Then Basic.NewVar(HeadAndVars(0))
        Dim Vars = HeadAndVars(1)
        If Not (Vars = "") And Not (params = "") Then 'if there is an add like myClass.MyMeth(5)
            ' Parameters are separated by ";" and arguments by ",", and they are paired by
            ' position. Example: "double a; double b" with "2,3" runs "a = 2" and "b = 3". There
            ' must be at least as many arguments as parameters.
            Dim VarList() As String = Vars.Split(";")
            Dim SpotLast As Integer = VarList.Length - 1
            Dim ParamList() As String = params.Split(",")
            For Each paramName In VarList ' makes vars
                paramName = paramName.Trim
                If paramName = "" Or paramName = " " Then
                    Continue For
                Else
                    Basic.NewVar(paramName)
                End If
            Next
            For a = 0 To SpotLast
                If VarList(a) = "" Or VarList(a) = " " Then
                    Continue For
                Else
                    VarList(a) = VarList(a).Trim
                    Dim VarListTyp() As String = VarList(a).Split(" ")
                    VarListTyp(1) = VarListTyp(1).Trim
                    ParamList(a) = ParamList(a).Trim
                    Dim exec As String = VarListTyp(1) & " = " & ParamList(a)
                    Executor.Process(exec)
                End If
            Next
        End If
        ' The whole text, header included, is passed to Run.
        Run(StmtAndLocals) 'runs method
    End Sub

    Public Function GetCode(Methodname As String, ClassFile As XElement) As String 'method code
        Dim root As New XElement("root")
        root.Add(From el In ClassFile.Elements("Method").Elements("Name") Where el.Value = Methodname Select el.Attribute("id").Value)
        ' Converting the element reads its text. An unknown method name leaves it empty and the
        ' Integer conversion throws.
        Dim id As Integer = root
        Dim root1 As New XElement("root")
        root1.Add(From el In ClassFile.Elements("Method").Elements("Code") Where el.Attribute("id") = id.ToString Select el)
        Return root1 'stmt and locals
    End Function

    Public Sub RetVal(stmt As String)
        Dim ValOnSpace() As String = stmt.Split(New Char() {" "c}, 2)

        ' Everything after the first space is the value, so "return a + b" sets the method's
        ' variable to a + b.
        Dim SetCommand As String = CurrentMethod & " = " & ValOnSpace(1)
        Basic.AssignVal(SetCommand)
    End Sub

End Module
