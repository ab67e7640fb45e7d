' Stand-in for the Windows print spooler and WMI's scripting moniker ("winmgmts:"), which this
' machine lacks: the print jobs come from this machine's CUPS queues, read with `lpstat -o`.

''' <summary>
''' A job not yet done in a CUPS queue, named as Win32_PrintJob names it: "printer, job id".
''' </summary>
Public Class PrintJob

    Public ReadOnly Property Name As String

    Private Sub New(name As String)
        Me.Name = name
    End Sub

    ''' <summary>
    ''' The jobs that `lpstat -o` lists; throws with lpstat's message when it fails.
    ''' </summary>
    Friend Shared Function Waiting() As List(Of PrintJob)
        Dim info As New ProcessStartInfo("lpstat", "-o")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Dim output As String
        Using lpstat As Process = Process.Start(info)
            output = lpstat.StandardOutput.ReadToEnd()
            Dim errors As String = lpstat.StandardError.ReadToEnd()
            lpstat.WaitForExit()
            If lpstat.ExitCode <> 0 Then Throw New InvalidOperationException(errors.Trim())
        End Using

        Dim jobs As New List(Of PrintJob)
        For Each line As String In output.Split(ControlChars.Lf)
            Dim fields As String() = line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If fields.Length = 0 Then Continue For
            ' The first field is "<printer>-<job id>"; a printer's name may hold a dash itself.
            Dim dash As Integer = fields(0).LastIndexOf("-"c)
            jobs.Add(New PrintJob(fields(0).Substring(0, dash) & ", " & fields(0).Substring(dash + 1)))
        Next
        Return jobs
    End Function

End Class

''' <summary>
''' What GetObject("winmgmts:...") gives: a WMI service whose ExecQuery answers the print job query.
''' </summary>
Public Class WmiService

    Public Function ExecQuery(query As String) As List(Of PrintJob)
        Return PrintJob.Waiting()
    End Function

End Class

Module Wmi

    ''' <summary>
    ''' Binds Module2's GetObject ahead of Microsoft.VisualBasic's, which needs COM.
    ''' </summary>
    Function GetObject(PathName As String) As Object
        Return New WmiService()
    End Function

End Module
