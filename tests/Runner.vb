' The tests' runner. The program finds its data beside its own start (Application.StartupPath, the
' folder of the process's first argument), so the tests run in a process started from this folder,
' where the build puts that data, and not in a test host started elsewhere.
Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

Public Module Runner

    ''' <summary>Runs the tests, or those whose full name matches the pattern given.</summary>
    Public Function Main(ByVal args() As String) As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        runner.Load(GetType(Runner).Assembly, New Dictionary(Of String, Object))
        Dim filter As ITestFilter = TestFilter.Empty
        If args.Length > 0 Then filter = TestFilter.FromXml("<filter><test re=""1"">" & Security.SecurityElement.Escape(args(0)) & "</test></filter>")
        Dim result As ITestResult = runner.Run(TestListener.NULL, filter)
        Print(result)
        Console.WriteLine()
        Console.WriteLine(result.PassCount & " passed, " & result.FailCount & " failed")
        Return If(result.FailCount = 0 AndAlso result.PassCount > 0, 0, 1)
    End Function

    Private Sub Print(ByVal result As ITestResult)
        If Not result.Test.IsSuite OrElse result.ResultState.Site <> FailureSite.Child AndAlso result.ResultState.Status = TestStatus.Failed Then
            Console.WriteLine(result.ResultState.Status.ToString() & "  " & result.FullName & "  (" & result.Duration.ToString("0.0") & " s)")
            If result.ResultState.Status = TestStatus.Failed Then Console.WriteLine(result.Message & vbLf & result.StackTrace)
        End If
        For Each child As ITestResult In result.Children
            Print(child)
        Next
    End Sub

End Module
