' Stand-in for the framework's System.Management (WMI), which Mono does not implement: only
' the members Module1 calls, answered from this machine's CUPS queues through PrintJob.

Namespace Global.System.Management

    Public Class ObjectQuery

        ''' <summary>Only "SELECT * FROM Win32_PrintJob" is asked for, and the searcher answers that.</summary>
        Public Sub New(query As String)
        End Sub

    End Class

    Public Class ManagementObjectSearcher

        Public Sub New(query As ObjectQuery)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection(Global.OblaTro.PrintJob.Waiting().Count)
        End Function

    End Class

    Public Class ManagementObjectCollection

        Public ReadOnly Property Count As Integer

        Friend Sub New(count As Integer)
            Me.Count = count
        End Sub

    End Class

End Namespace
