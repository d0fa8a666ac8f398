' Stand-in for the Windows service control manager, which Mono's ServiceController does not reach
' on Linux: each service's status is kept in memory, Running until it is stopped.
Public Class ServiceController
    Private Shared ReadOnly Statuses As New Dictionary(Of String, ServiceControllerStatus)
    Private ReadOnly ServiceName As String

    Public Sub New(name As String)
        ServiceName = name
    End Sub

    ''' <summary>
    ''' Read live on every call, whereas the .NET ServiceController caches Status until Refresh is
    ''' called; any name counts here as an existing service.
    ''' </summary>
    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            SyncLock Statuses
                If Statuses.ContainsKey(ServiceName) Then Return Statuses(ServiceName)
            End SyncLock
            Return ServiceControllerStatus.Running
        End Get
    End Property

    Public ReadOnly Property CanStop As Boolean
        Get
            Return Status = ServiceControllerStatus.Running
        End Get
    End Property

    Public Sub [Stop]()
        SetStatus(ServiceControllerStatus.Stopped)
    End Sub

    Public Sub Start()
        SetStatus(ServiceControllerStatus.Running)
    End Sub

    Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
        Dim deadline As DateTime = DateTime.Now + timeout
        While Status <> desiredStatus
            If DateTime.Now > deadline Then Throw New System.ServiceProcess.TimeoutException("Time out has expired and the operation has not been completed.")
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Private Sub SetStatus(newStatus As ServiceControllerStatus)
        SyncLock Statuses
            Statuses(ServiceName) = newStatus
        End SyncLock
    End Sub
End Class
