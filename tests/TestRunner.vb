Imports System.Reflection

''' <summary>
''' Runs every public method of the TestCase classes, each on an emptied test database, and exits
''' with 1 when any fails. The database (POS_TEST_DB, default below) is created from
''' db/schema.sql first. A test name given on the command line runs only the tests containing it.
''' </summary>
Module TestRunner
    <STAThread>
    Function Main(ByVal args() As String) As Integer
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        TestCase.CreateDatabase()
        Dim failed, passed As Integer
        For Each testClass As Type In GetType(TestRunner).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(TestCase))).OrderBy(Function(t) t.Name)
            For Each test As MethodInfo In testClass.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                Dim name As String = testClass.Name & "." & test.Name
                If args.Length > 0 AndAlso Not name.Contains(args(0)) Then
                    Continue For
                End If
                Dim instance As TestCase = CType(Activator.CreateInstance(testClass), TestCase)
                Try
                    instance.SetUp()
                    test.Invoke(instance, Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As Exception
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex).ToString())
                Finally
                    instance.TearDown()
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function
End Module
