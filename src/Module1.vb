Imports System
Imports System.Management
Imports System.IO


Module Module1

    Public Sub Main()
        Try

            ' Create a query for WMI Win32_PrintJob objects
            Dim theQuery As ObjectQuery = New ObjectQuery("SELECT * FROM Win32_PrintJob")

            ' Create an object searcher to get that info
            Dim searcher As New ManagementObjectSearcher(theQuery)

            ' Create a collection to store the results
            Dim queryCollection As ManagementObjectCollection = searcher.Get()

            Console.WriteLine(queryCollection.Count)

            ' Relative path, so the file lands in the working directory; an existing file is
            ' overwritten.
            Dim path As String = "printJobs.txt"

            ' Create a file to write to.
            Dim sw As StreamWriter = New StreamWriter(path)
            ' One total across all local queues, or 0 when nothing is waiting.
            sw.WriteLine(queryCollection.Count)
            sw.Close()
            queryCollection.Dispose()
            searcher.Dispose()


        Catch ex As Exception
            ' Let's create a file with the error message
            Try
                
                ' Kept separate from printJobs.txt so a failure doesn't overwrite the last good
                ' count.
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
