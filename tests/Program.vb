' Runs this assembly's xunit tests in-process, one at a time, and ends with "N passed, N failed".
Imports System.Threading
Imports Xunit.Runners

Module Program
    Function Main() As Integer
        Dim intPassed, intFailed As Integer
        Dim evtDone As New ManualResetEvent(False)
        Using runner = AssemblyRunner.WithoutAppDomain(GetType(Program).Assembly.Location)
            runner.OnTestPassed = Sub(info)
                                                ' Callbacks can arrive on the runner's threads, so
                                                ' the counts are raised with Interlocked.
                                                Interlocked.Increment(intPassed)
                                                Console.WriteLine("PASS " & info.TestDisplayName)
                                            End Sub
            runner.OnTestFailed = Sub(info)
                                                Interlocked.Increment(intFailed)
                                                Console.WriteLine("FAIL " & info.TestDisplayName & vbLf & info.ExceptionMessage & vbLf & info.ExceptionStackTrace)
                                            End Sub
            runner.OnExecutionComplete = Sub(info) evtDone.Set()
            ' Skip(1) drops the program path. A first argument names a single test class to run,
            ' and when it is absent every class runs.
            runner.Start(typeName:=Environment.GetCommandLineArgs().Skip(1).FirstOrDefault(), parallel:=False)
            evtDone.WaitOne()
            ' Completion can be signalled before the runner is Idle, and the Using block disposes
            ' it only after this wait.
            While runner.Status <> AssemblyRunnerStatus.Idle
                Thread.Sleep(100)
            End While
        End Using
        Console.WriteLine(intPassed & " passed, " & intFailed & " failed")
        ' A run with no passing test, such as one given an unknown class name, also returns 1.
        Return If(intFailed > 0 OrElse intPassed = 0, 1, 0)
    End Function
End Module
