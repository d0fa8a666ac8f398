' A browser on the Backup Now page, served by ./run.sh test, and the database and backup folder
' behind it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class BackupNowPage
    Public Const PagePath As String = "/admin/backups/backupnow.aspx"
    Public Const BackupFolder As String = "/var/backups/backupnow"
    Public Const BackupUserName As String = ".\backupsvc"
    Public Const BackupPassword As String = "Backup-Svc-2026"
    Private Const ConnectionString As String = "Data Source=127.0.0.1,1433;Initial Catalog=BackupNow;User ID=backupnow;Password=backupnow;Encrypt=False"

    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080")}
    Public Response As HttpResponseMessage
    Public Html As String

    ' Signs in through the sign-in stand-in, which sends the browser back to the page.
    Public Sub New(userId As String, Optional passiveNode As String = "False")
        Send(HttpMethod.Get, "/logon.aspx?UserID=" & userId & "&FirstName=Test&Surname=User&PassiveNode=" & passiveNode & "&ReturnUrl=" & PagePath)
        Assert.Equal(PagePath, Response.Headers.Location.OriginalString)
        Send(HttpMethod.Get, PagePath)
    End Sub

    ' The value of the page's input of that name, as the browser posts it.
    Public Function Field(name As String) As String
        Dim input As String = Regex.Match(Html, "<input[^>]*name=""" & name & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(input, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ' Posts the form back as the link button's __doPostBack does.
    Public Sub PostBack(target As String)
        Dim fields As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", ""}, {"BackupProgress", ""}}
        For Each name As String In {"__VIEWSTATE", "__EVENTVALIDATION", "BackupValid"}
            fields(name) = Field(name)
        Next
        Send(HttpMethod.Post, PagePath, New FormUrlEncodedContent(fields))
    End Sub

    ' Start Backup: each step posts back the hidden button whose script the step before registered.
    ' Returns the steps run and the script that ended the chain.
    Public Function StartBackup() As List(Of String)
        Dim nextStep As New Dictionary(Of String, String) From {{"startWebBackup();", "BackupWebButton"}, {"startDBBackup();", "BackupDBButton"}, {"RemoveOldFilesButton();", "RemoveOldFilesButton"}}
        Dim steps As New List(Of String) From {"RestartServicesButton"}
        PostBack(steps(0))
        Do
            Dim script As String = nextStep.Keys.Concat({"BackupComplete();", "BackupError();"}).FirstOrDefault(Function(s) Html.Contains(s))
            If script Is Nothing OrElse Not nextStep.ContainsKey(script) Then
                steps.Add(script)
                Return steps
            End If
            steps.Add(nextStep(script))
            PostBack(nextStep(script))
        Loop
    End Function

    Private Sub Send(method As HttpMethod, path As String, Optional content As HttpContent = Nothing)
        Response = Client.SendAsync(New HttpRequestMessage(method, path) With {.Content = content}).Result
        Html = Response.Content.ReadAsStringAsync().Result
    End Sub

    Public Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        Using connection As New SqlConnection(ConnectionString), command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Dim table As New DataTable
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function

    ' The seed's administrator and one settings row (none when path is Nothing); no backup runs,
    ' and an empty backup folder.
    Public Shared Sub Reset(Optional path As String = BackupFolder, Optional userName As String = BackupUserName, Optional password As String = BackupPassword, Optional excludeDBBackup As Boolean = False, Optional backupsToKeep As Integer = 3)
        Query("DELETE FROM [BackupSettings]")
        Query("DELETE FROM [BackupStatus]")
        Query("DELETE FROM [SecurityAdminRoles]")
        Query("INSERT INTO [SecurityAdminRoles] (UserID, RoleName) VALUES (@p0, @p1)", "admin", "PS Backups and Upgrades")
        If path IsNot Nothing Then
            Query("INSERT INTO [BackupSettings] (BackupsToKeep, BackupFilePath, BackupUserName, BackupPassword, ExcludeDBBackup) VALUES (@p0, @p1, @p2, @p3, @p4)", backupsToKeep, path, userName, password, excludeDBBackup)
        End If
        For Each file As String In Directory.GetFiles(BackupFolder)
            IO.File.Delete(file)
        Next
    End Sub

    ' The FastCGI host's Uid line from /proc: "Uid:", then the real, effective, saved and file-system uid.
    Public Shared Function HostUids() As String()
        Dim pid As String = File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "../../../../.run/fastcgi.pid")).Trim()
        Return File.ReadAllLines("/proc/" & pid & "/status").First(Function(line) line.StartsWith("Uid:")).Split(ControlChars.Tab)
    End Function

    Public Shared Function BackupFiles() As String()
        Return Directory.GetFiles(BackupFolder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function
End Class
