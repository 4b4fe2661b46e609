' Runs the tests of one class, named on the command line, each public Sub in the order written,
' on one instance, and prints "N passed, N failed". tests/run starts one process a class, since a
' frmMain can be made only once in a process.
Imports System.Reflection

Module Program

    Function Main(ByVal args() As String) As Integer
        If args(0) = "second" Then Return SecondInstance()
        Dim testClass As Type = GetType(Program).Assembly.GetType("ZenvaTo.Tests." & args(0))
        Dim tests As Object = Activator.CreateInstance(testClass)
        Dim passed, failed As Integer
        For Each test As MethodInfo In testClass.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).OrderBy(Function(m) m.MetadataToken)
            Try
                test.Invoke(tests, Nothing)
                passed += 1
                Console.WriteLine("PASS {0}.{1}", args(0), test.Name)
            Catch ex As TargetInvocationException
                failed += 1
                Console.WriteLine("FAIL {0}.{1}: {2}", args(0), test.Name, ex.InnerException)
            End Try
        Next
        Console.WriteLine("{0} passed, {1} failed", passed, failed)
        ' Ends whatever the tests left running, such as a console that did not exit.
        Environment.Exit(If(failed = 0, 0, 1))
        Return 0
    End Function

    ' A second frmMain in a process whose first one holds the instance mutex: prints the message
    ' it shows; the process should end there.
    Private Function SecondInstance() As Integer
        Start()
        Window.BeginInvoke(New Func(Of frmMain)(Function() New frmMain()))
        Console.WriteLine(WaitMessage())
        Thread.Sleep(5000)
        Console.WriteLine("still running")
        Return 0
    End Function

End Module
