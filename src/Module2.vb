' Counts the print jobs on the local machine, grouped by the part of each job's name before the
' first comma, using a late-bound WMI query of Win32_PrintJob. Each group is written as
' "key=count" to printJobs.txt. On any failure, the message and stack trace go to
' printJobsError.txt instead.
Imports System
Imports System.IO
Imports System.Text.RegularExpressions

Imports System.Collections.Generic

Module Module2

    Sub Main()
        Try

            Dim jobCount As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            Dim strComputer As Object = "."
            ' The "." in the moniker selects the local computer.
            Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
            Dim colItems As Object = objWMIService.ExecQuery("SELECT * FROM Win32_PrintJob")
            Dim objItem As Object
            For Each objItem In colItems
                Dim r As Regex = New Regex(",.*")
                ' Strips the first comma and everything after it, so "Office, 12" becomes
                ' "Office". Names without a comma are kept whole.
                Dim s As String = r.Replace(objItem.Name, "")
                If jobCount.ContainsKey(s) Then

                Else
                    ' Starting a new key at 0 lets the increment below count its first job as 1.
                    jobCount.Add(s, 0)
                End If
                jobCount(s) += 1
            Next

            ' The relative path resolves against the current directory, and the StreamWriter
            ' overwrites any existing file.
            Dim path As String = "printJobs.txt"

            '' Create a file to write to.
            Dim sw As StreamWriter = New StreamWriter(path)
            Console.WriteLine(jobCount)
            For Each entry As KeyValuePair(Of String, Integer) In jobCount
                sw.WriteLine("{0}={1}", entry.Key, entry.Value)
            Next
            sw.Close()


        Catch ex As Exception
            ' Let's create a file with the error message
            Try

                Dim path As String = "printJobsError.txt"

                ' Create a file to write to.
                Dim sw As StreamWriter = New StreamWriter(path)
                sw.WriteLine(ex.Message)
                sw.WriteLine(ex.StackTrace)


                sw.Close()
            Catch ex2 As Exception
                ' Nice Try
            End Try

        End Try
    End Sub
End Module
