Module hello
    Sub Main()
        'sub main indicates the start of the application, the subroutine place before all others are ran.

        testmethod()
        vartest()
        functest()
        mathdemo.mathtest()
        stmts.iftest()
        stmts.dotest()
        Console.ReadKey() 'waits for a key press before the program ends.
    End Sub

    Sub Receive()
        Console.WriteLine("You have called upon Receive in hello")
    End Sub

    Sub testmethod()
        Console.WriteLine("Hello World")
        Console.WriteLine("foobar")
        Console.WriteLine("Success")
        'this is how you make a block of comment, very useful to write stuff that doesn't require to be read.

        Dim name As String 'define a variable called name that holds a string
        Dim index As Integer 'define a variable called index that holds a number
        Dim answer As Boolean 'define a variable that holds a boolean
        Dim number As Double 'define a variable called number
        Dim badx As Double, bady As Integer 'defining two variables in the same line
        Dim badstring As String, badanswer As Boolean

        name = "Alex Morgan" 'assigns the variable name with this value
        index = 11 'assigns index, this time a number, always use "" for string, but not with numbers
        answer = True 'assigns answer with a boolean expression. 
        number = 11.5 'assigns number with a double value

        Console.WriteLine("badstring / good  string")
        Console.WriteLine("12 can be written in words as twelve")
        Console.WriteLine("End of Program")

        Dim numbers As Integer 'define a variable called numbers


        numbers = 2038 'assigns numbers
        ' The & operator turns answer into "True" and numbers into "2038" in the printed line.
        Console.WriteLine(name & " is " & answer & " and his index number is " & numbers)
        'using the & operator, you concatenate two strings. Meaning they are now a string.

        badstring = name
        badanswer = answer
        badx = index 'an Integer fits in a Double
        ' CInt rounds halves to the even Integer, so 11.5 gives 12 but 12.5 would also give 12.
        bady = CInt(number) 'a Double is rounded to the nearest Integer

        ' The program stops here until a key is pressed, before asking for a string.
        Console.ReadKey()

        Console.WriteLine("Please enter a string!")
        name = Console.ReadLine() 'you can now input values into your console program
        Console.WriteLine(name & " was entered on this very console")

        Receive() 'telling main to execute Receive
        extclass.Receive() 'the existence of two subs called the same, they are separated with a namespace.class
        extclass.NameAge()
        Console.WriteLine("Enter your first name")
        Dim firstname As String = Console.ReadLine()
        Console.WriteLine("Enter your last name")
        Dim lastname As String = Console.ReadLine()
        extclass.FullName(firstname, lastname)


    End Sub

    Sub vartest()
        'various examples on how to use alphanumeric characters in variables, also throwing in two assignments in one line.
        Dim myindex1 As Integer = 5, myindex2 As Integer = 2


        Dim teststring As String = "abcdefghijlmnopqrstuvwxyz" '<-- can these do it? 
        'the teststring is assigned with letters apart from k, a.k.a like when you use a set of characters

    End Sub

    Sub functest()
        Dim myfunc As String
        myfunc = extclass.RetHello  'assign the myfunc variable from extclass with RetHello function
        Console.WriteLine(myfunc)
    End Sub

End Module

Module extclass
    Sub Receive()
        Console.WriteLine("You have called upon Receive in extclass")
    End Sub
    Sub NameAge()
        Dim RName As String
        Console.WriteLine("Please write down your name")
        RName = Console.ReadLine()


        Dim RAge As Integer
        Console.WriteLine("Please write down your age as a number")
        ' An empty line fails the same way as words do, because CInt cannot convert it.
        RAge = CInt(Console.ReadLine()) 'issue error when writing numbers as words
        Console.WriteLine("Your name is " & RName & " and you are " & RAge & " years old")
    End Sub

    Sub FullName(ByVal nameonly As String, ByVal surname As String)
        Console.WriteLine("Your full name is " & nameonly & " " & surname) 'I reckon keep it like this
    End Sub

    Function RetHello() As String
        Dim myhello As String = "Hello World"
        ' Assigning to the function's name sets the value it returns, here "Hello World".
        RetHello = myhello
    End Function

End Module

Module mathdemo
    Sub mathtest()
        Dim myi As Integer
        Dim myval As Double
        Dim myanswer As String

        myval = 291
        Console.WriteLine(myval)
        myval = 5
        Console.WriteLine(myval) 'trivial

        'trivial, basic assignments and simple types. nothing really to assign or use in here.
        'raise your hand if you are completely lost on these.
        'no one in their right mind should stay lost for this, no excuses

        myval = 2
        Console.WriteLine(myval)
        myval = 20
        Console.WriteLine(myval)
        myval = 25
        Console.WriteLine(myval)
        ' The colon lets two statements share one line.
        myval = 53 : Console.WriteLine(myval)
        myval = 0.5 : Console.WriteLine(myval)

        Dim tempvar As Double  'don't confuse variables with constants, constants do not change, variables do.
        tempvar = myval 'now the value of tempvar is 0.5
        Console.WriteLine(tempvar)

        Dim tempstr As String
        tempstr = CStr(myval)  'trivial, just saying
        Console.WriteLine(tempstr)
        '-------------------------------------------------------------------------------------------
        Console.WriteLine("Please enter a value for i")
        ' VB checks Integer overflow, so any input above 429496729 makes myi *= 5 throw an
        ' OverflowException, and text that is not a number fails in CInt.
        myi = CInt(Console.ReadLine) 'the same method of interacting with Console.exe as used before.
        myi *= 5
        Console.WriteLine(myi)

        '-------------------------------------------------------------------------------------------
        Console.WriteLine("Please enter a value for x")
        myval = CDbl(Console.ReadLine)
        ' For x = 2 this gives 3 * 2 - 3 = 3.
        tempvar = (3 * myval) - (3)   '3x-3
        Console.WriteLine(tempvar)

        myval = -12 'just declare a negative value the usual way
        Console.WriteLine(myval)
        myval = 13
        Console.WriteLine(myval)

        myval = 16
        myval = Math.Sqrt(myval) 'square root of 16
        Console.WriteLine(myval)

        ' Squaring the root of 16 gives 4 * 4 = 16 again.
        myval *= myval 'multiply myval for myval and assign to myval
        Console.WriteLine(myval)

        myval = Math.Sqrt(144)
        ' Math.Sqrt(144) is 12, so this reads "The answer for x is 12".
        myanswer = "The answer for x is " & myval
        Console.WriteLine(myanswer)
    End Sub

End Module

Module stmts
    Sub iftest()
        Dim extra As Double
        extra = 12
        'this is how you will scope out which statement is run with what results.
        If extra = 10 Then
            Console.WriteLine("x is 10")
        ElseIf extra = 5 Then
            Console.WriteLine("x is 5")
            Console.WriteLine("x is not 10")
        ElseIf extra = 12 Then
            Console.WriteLine("x is 12")
        Else
            Console.WriteLine("this was the last resort")
            Console.WriteLine("x is not 10")
            Console.WriteLine("x is not 5")
            Console.WriteLine("x could be 12")
        End If

        'trivial, only the first process is read. In other words, if a two or more A_conditions are met,
        'then just the first condition will be processed in a terenary relation (ABC/if-elseif-else)

        Console.WriteLine("----------------------------------------------------")
        extra = 4
        ' The three tests cover equal, above and below, so exactly one line prints; 4 prints "x is
        ' less than 10".
        If extra = 10 Then
            Console.WriteLine("x is 10")
        ElseIf extra > 10 Then
            Console.WriteLine("x is more than 10")
        ElseIf extra < 10 Then
            Console.WriteLine("x is less than 10")
        End If

        Console.WriteLine("----------------------------------------------------")
        extra = 7
        ' Not applies after the comparison, so this reads as Not (extra <= 5) and 7 meets it.
        If Not extra <= 5 Then
            Console.WriteLine("condition has been met")
        End If
        Console.WriteLine("----------------------------------------------------")

        Dim mystr As String
        mystr = "hello world"
        'we shall use the Like operator.
        If mystr Like "h*" Then
            Console.WriteLine("word begins with h")
        ElseIf mystr = "fello" Then
            Console.WriteLine("word is fello")
        ElseIf mystr <> "hello" Then
            Console.WriteLine("word is not hello")
        End If
        Console.WriteLine("----------------------------------------------------")
    End Sub

    Sub dotest()
        'we will be using the while loop, a statement that runs whilst a true state has been detected.  
        'then we shall use until, it runs until a true state has been detected. 
        Dim count As Double
        count = 0
        ' count rises by whole numbers, which a Double holds exactly, so it reaches 5 and the loop
        ' prints 1 to 5.
        While (count <> 5)
            count = count + 1
            Console.WriteLine(count)
        End While
        Console.WriteLine("----------------------------------------------------")
        count = 0
        ' The test runs before each pass, so 5 still enters and the loop prints 1 to 6.
        Do Until count > 5
            count += 1
            Console.WriteLine(count)
        Loop
        Console.WriteLine("----------------------------------------------------")
        count = 0
        ' The first pass sets count to 1, so this body runs once.
        While count = 0
            count = count + 1
            Console.WriteLine(count)
        End While
        Console.WriteLine("----------------------------------------------------")
        count = 0
        ' The loop ends once count passes -3, printing -1 to -4.
        Do Until count < -3
            count = count - 1
            Console.WriteLine(count)
        Loop
    End Sub
End Module
