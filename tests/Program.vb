Imports System.Reflection

' Runs every public parameterless Sub of the classes named *Tests, each from a fresh copy of the
' stand-in directory, and ends with the line "N passed, N failed".
Module Program

    <STAThread>
    Function Main(args As String()) As Integer
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        Dim passed = 0, failed = 0
        Dim fixtures = GetType(Program).Assembly.GetTypes().Where(Function(t) t.Name.EndsWith("Tests")).OrderBy(Function(t) t.Name)
        For Each t In fixtures
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Where(Function(x) x.GetParameters().Length = 0)
                Dim name = t.Name & "." & m.Name
                If args.Length > 0 AndAlso Not args.Any(Function(a) name.Contains(a)) Then Continue For
                Try
                    Ui.Reset()
                    m.Invoke(Activator.CreateInstance(t), Nothing)
                    Ui.Check()
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As Exception
                    Dim inner = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & inner.ToString())
                Finally
                    Ui.CloseAll()
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        ' Ends here, without finalizers: under Mono the windows left to them fail to dispose once
        ' their owners are gone, and that would crash the run after its summary.
        Console.Out.Flush()
        _exit(If(failed = 0, 0, 1))
        Return 0
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Sub _exit(code As Integer)
    End Sub

End Module
