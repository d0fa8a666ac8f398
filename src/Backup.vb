Public Class Backup

    Public Shared Function QueryBackupSettings() As DataTable
        Dim settings As New DataTable
        Using adapter As New SqlDataAdapter("SELECT * FROM [BackupSettings]", ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            adapter.Fill(settings)
        End Using
        Return settings
    End Function

End Class
