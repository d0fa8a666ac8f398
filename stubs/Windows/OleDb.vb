' Stand-in for the SQL Server OLE DB provider (System.Data.OleDb is not implemented in Mono): the
' Provider= part is dropped and the SQL goes on to System.Data.SqlClient, each ? bound by position.
Public Class OleDbConnection
    Implements IDisposable

    Friend ReadOnly Connection As SqlConnection

    Public Sub New(connectionString As String)
        Connection = New SqlConnection(Regex.Replace(connectionString, "Provider=[^;]*;?", "", RegexOptions.IgnoreCase))
    End Sub

    Public Sub Open()
        Connection.Open()
    End Sub

    Public Sub Close()
        Connection.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Connection.Dispose()
    End Sub
End Class

Public Class OleDbCommand
    Private ReadOnly Command As SqlCommand

    Public Sub New(commandText As String, connection As OleDbConnection)
        Command = New SqlCommand(commandText, connection.Connection)
    End Sub

    Public ReadOnly Property Parameters As SqlParameterCollection
        Get
            Return Command.Parameters
        End Get
    End Property

    ' The n-th ? takes the n-th parameter added, whatever its name.
    Public Function ExecuteNonQuery() As Integer
        Dim position As Integer = -1
        Command.CommandText = Regex.Replace(Command.CommandText, "\?", Function(m)
                                                                          position += 1
                                                                          Return "@p" & position
                                                                      End Function)
        For i As Integer = 0 To Command.Parameters.Count - 1
            Command.Parameters(i).ParameterName = "@p" & i
        Next
        Return Command.ExecuteNonQuery()
    End Function
End Class
