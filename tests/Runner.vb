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
        Dim result As ITestResult = runner.Run(New Progress(Console.Out), filter)
        Console.WriteLine()
        Print(result)
        Console.WriteLine()
        Console.WriteLine(result.PassCount & " passed, " & result.FailCount & " failed")
        ' Exit, not Return: a lookup thread of the program's may still hold a message box open.
        Environment.Exit(If(result.FailCount = 0 AndAlso result.PassCount > 0, 0, 1))
        Return 1
    End Function

    ''' <summary>Prints each failure with its message and stack.</summary>
    Private Sub Print(ByVal result As ITestResult)
        If result.ResultState.Status = TestStatus.Failed AndAlso result.ResultState.Site <> FailureSite.Child Then
            Console.WriteLine("Failed  " & result.FullName & vbLf & result.Message & vbLf & result.StackTrace)
        End If
        For Each child As ITestResult In result.Children
            Print(child)
        Next
    End Sub

    ''' <summary>Names each test as it ends, on the console as it was before the run took it over.</summary>
    Private Class Progress
        Implements ITestListener

        Private ReadOnly out As IO.TextWriter

        Public Sub New(ByVal out As IO.TextWriter)
            Me.out = out
        End Sub

        Public Sub TestFinished(ByVal result As ITestResult) Implements ITestListener.TestFinished
            If Not result.Test.IsSuite Then out.WriteLine(result.ResultState.Status.ToString() & "  " & result.Test.Name)
        End Sub

        Public Sub TestStarted(ByVal test As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestOutput(ByVal output As TestOutput) Implements ITestListener.TestOutput
        End Sub

        Public Sub SendMessage(ByVal message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class

End Module
