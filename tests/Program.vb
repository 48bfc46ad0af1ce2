' Runs the tests with xunit's in-process console runner. After the run that runner queues a watchdog
' that starts a timer; mono 6.8 aborts when it shuts down while that timer is being made, so the
' watchdog gets a moment first.
Module Program
  Function Main(ByVal args As String()) As Integer
    Dim result As Integer = Xunit.Runner.InProc.SystemConsole.ConsoleRunner.Run(args).GetAwaiter().GetResult()
    Threading.Thread.Sleep(300)
    Return result
  End Function
End Module
