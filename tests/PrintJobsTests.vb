''' <summary>
''' Runs both starts as the program does, in a temporary working directory, against CUPS queues
''' made here; the printers stay disabled, so their jobs wait.
''' </summary>
Public Class PrintJobsTests
    Implements IDisposable

    ''' <summary>
    ''' The second name holds a dash, so it checks that PrintJob.Waiting splits a first field such
    ''' as "OblaTro-Test-12" at its last dash, giving "OblaTro-Test, 12".
    ''' </summary>
    Private ReadOnly queues As String() = {"OblaTroTest", "OblaTro-Test"}
    ''' <summary>
    ''' Kept so Dispose can step back out before it deletes the work directory.
    ''' </summary>
    Private ReadOnly startDirectory As String = Directory.GetCurrentDirectory()
    Private ReadOnly workDirectory As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(workDirectory)
        Directory.SetCurrentDirectory(workDirectory)
        File.WriteAllText("job.txt", "job")
        For Each queue As String In queues
            Run("lpadmin", "-p " & queue & " -v file:///dev/null")
            ' The queue must accept jobs, or the lp calls in the tests fail.
            Run("cupsaccept", queue)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Cleared first, so lpadmin -x reaches the scheduler even after the test that points CUPS
        ' at a missing socket.
        Environment.SetEnvironmentVariable("CUPS_SERVER", Nothing)
        For Each queue As String In queues
            Run("lpadmin", "-x " & queue)
        Next
        ' The current directory has to move off the work directory before that directory is
        ' deleted.
        Directory.SetCurrentDirectory(startDirectory)
        Directory.Delete(workDirectory, True)
    End Sub

    Private Shared Sub Run(command As String, arguments As String)
        Using process As Process = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False})
            process.WaitForExit()
            ' A nonzero exit fails the test, whether in setup, in cleanup or in a test's own lp
            ' call.
            Assert.Equal(0, process.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub Module2WritesOneLinePerPrinter()
        Run("lp", "-d OblaTroTest job.txt")
        Run("lp", "-d OblaTro-Test job.txt")
        Run("lp", "-d OblaTro-Test job.txt")

        Module2.Main()

        Dim lines As String() = File.ReadAllLines("printJobs.txt")
        Assert.Contains("OblaTroTest=1", lines)
        Assert.Contains("OblaTro-Test=2", lines)
        Assert.False(File.Exists("printJobsError.txt"))
    End Sub

    <Fact>
    Public Sub Module1WritesTheTotal()
        Module1.Main()
        ' The first run sets a baseline that includes jobs already waiting in other queues.
        Dim before As Integer = CInt(File.ReadAllText("printJobs.txt"))
        Run("lp", "-d OblaTroTest job.txt")
        Run("lp", "-d OblaTro-Test job.txt")

        Module1.Main()

        Assert.Equal(before + 2, CInt(File.ReadAllText("printJobs.txt")))
    End Sub

    <Fact>
    Public Sub UnreachableCupsIsReportedAndKeepsTheLastCount()
        File.WriteAllText("printJobs.txt", "last count")
        ' No scheduler listens there, so lpstat exits nonzero and Waiting throws with its message.
        Environment.SetEnvironmentVariable("CUPS_SERVER", Path.Combine(workDirectory, "missing.sock"))

        Module2.Main()
        Assert.StartsWith("lpstat: Scheduler is not running.", File.ReadAllText("printJobsError.txt"))
        ' Deleted so the next assertion shows that Module1 writes its own report.
        File.Delete("printJobsError.txt")
        Module1.Main()

        Assert.StartsWith("lpstat: Scheduler is not running.", File.ReadAllText("printJobsError.txt"))
        Assert.Equal("last count", File.ReadAllText("printJobs.txt"))
    End Sub

End Class
