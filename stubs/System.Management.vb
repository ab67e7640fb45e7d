' Stand-in for the framework's System.Management (WMI), which Mono does not implement: only
' the members Module1 calls, answered from this machine's CUPS queues through PrintJob.

Namespace Global.System.Management

    Public Class ObjectQuery

        ''' <summary>Only "SELECT * FROM Win32_PrintJob" is asked for, and the searcher answers that.</summary>
        Public Sub New(query As String)
        End Sub

    End Class

    Public Class ManagementObjectSearcher
        Inherits Global.System.ComponentModel.Component

        Public Sub New(query As ObjectQuery)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection(Global.OblaTro.PrintJob.Waiting().Count)
        End Function

    End Class

    Public Class ManagementObjectCollection
        Implements IDisposable

        Public ReadOnly Property Count As Integer

        Friend Sub New(count As Integer)
            Me.Count = count
        End Sub

        ''' <summary>Holds only the count, so there is nothing to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
