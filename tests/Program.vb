''' <summary>
''' Runs the tests in this process, so that Application.StartupPath is this folder, which holds
''' mct_courses.txt as the program's folder does. The exit code is the number of failures, or 1
''' when no test passed.
''' </summary>
Module Program
    Function Main() As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        runner.Load(GetType(Program).Assembly, New Dictionary(Of String, Object)())
        Dim result As ITestResult = runner.Run(TestListener.NULL, TestFilter.Empty)
        ReportFailures(result)
        Console.WriteLine("{0} passed, {1} failed", result.PassCount, result.FailCount)
        Return If(result.PassCount = 0, 1, result.FailCount)
    End Function

    Private Sub ReportFailures(ByVal result As ITestResult)
        If result.HasChildren Then
            For Each child As ITestResult In result.Children
                ReportFailures(child)
            Next
        ElseIf result.ResultState.Status = TestStatus.Failed Then
            Console.WriteLine("FAILED {0}: {1}{2}{3}{4}", result.FullName, result.Message, Environment.NewLine, result.StackTrace, result.Output)
        End If
    End Sub
End Module
