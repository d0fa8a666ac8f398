' Runs a manual backup as a chain of postback handlers: a restart of the application's Windows
' service, a zip of the web root, an optional SQL Server database backup, then a success record
' and a purge of old backup files. Page_Load fixes one timestamped base file name in Session, and
' PopulateHiddenFields copies the stored backup settings into Session, where every later step
' reads them. Each step checks the BackupValid label, which RestartServicesButton_Click sets to
' "OK" and RecordFailedBackup overwrites with the error text. On success, each step registers a
' client script call so the browser continues the chain. Service and file work runs while
' impersonating the configured domain account obtained through LogonUser.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Principal
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.IO.Compression
Imports System.Text
Imports Telerik.Web.UI
Imports System.ServiceProcess
Imports Passwordstate

Partial Class admin_backups_backupnow
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Win32 logon call; it returns nonzero on success and fills phToken with a token that the
    ''' caller must release with CloseHandle.
    ''' </summary>
    <DllImport("advapi32.DLL", SetLastError:=True)>
    Public Shared Function LogonUser(lpszUserName As String,
    lpszDomain As String, lpszPassword As String,
    dwLogonType As Integer, dwLogonProvider As Integer,
    ByRef phToken As System.IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Releases the logon token; each impersonating method calls this in its Finally block,
    ''' including when the token is still IntPtr.Zero because the logon failed.
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)>
    Public Shared Function CloseHandle(handle As System.IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Win32 logon types; RestartWindowsService uses NETWORK (3), and CreateArchive and
    ''' RemoveOldBackups use BATCH (4).
    ''' </summary>
    Public Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Public Const LOGON32_LOGON_NETWORK As Integer = 3
    Public Const LOGON32_LOGON_BATCH As Integer = 4
    Public Const LOGON32_LOGON_SERVICE As Integer = 5
    Public Const LOGON32_LOGON_UNLOCK As Integer = 7
    Public Const LOGON32_LOGON_NETWORK_CLEARTEXT As Integer = 8
    Public Const LOGON32_LOGON_NEW_CREDENTIALS As Integer = 9

    ''' <summary>
    ''' Logon providers; every LogonUser call here passes PROVIDER_DEFAULT (0).
    ''' </summary>
    Public Const LOGON32_PROVIDER_DEFAULT As Integer = 0
    Public Const LOGON32_PROVIDER_WINNT35 As Integer = 1
    Public Const LOGON32_PROVIDER_WINNT40 As Integer = 2
    Public Const LOGON32_PROVIDER_WINNT50 As Integer = 3


    ''' <summary>
    ''' Does its setup only on the first GET, so postbacks from the backup chain keep the Session
    ''' values set here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine + Common.ReturnCSSStyling()

            ' A failed role check redirects with endResponse True, which ends the request before
            ' any backup settings reach Session.
            If SecurityAdmin.QueryIfSecurityAdminRole("PS Backups and Upgrades") = False Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            ' Set once per page visit, so the zip, the .bak and both BackupStatus rows share one
            ' base name: the fixed prefix plus a 14-digit yyyyMMddHHmmss timestamp.
            Session("BackupFileName") = "Passwordstate" & Common.GetCurrentDateTime.ToString("yyyyMMddHHmmss")

            PopulateHiddenFields()

            ' On a passive node the backup button is disabled and its client handler removed, so
            ' no chain can start from this server.
            If Session("PassiveNode") = True Then
                BackupNowButton.Enabled = False
                BackupNowButton.OnClientClick = Nothing
                BackupNowButton.CssClass = "stLink2_Disabled"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the backup settings table into Session keys that the later handlers read; nothing is
    ''' written to hidden form fields.
    ''' </summary>
    Sub PopulateHiddenFields()
        Dim BackupDT As DataTable = Backup.QueryBackupSettings()
        If BackupDT.Rows.Count = 0 Then
            HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & MethodInfo.GetCurrentMethod.Name
            ' Redirects with endResponse False, so execution continues and BackupDT.Dispose still
            ' runs.
            Response.Redirect("/error/recordnotfound.aspx", False)
        Else
            ' If the table has several rows, each one overwrites the same keys, so the last row's
            ' settings win.
            For Each r As DataRow In BackupDT.Rows
                Session("BackupsToKeep") = r("BackupsToKeep").ToString()
                Session("BackupFilePath") = r("BackupFilePath").ToString()
                Session("BackupUserName") = r("BackupUserName").ToString()
                Session("BackupPassword") = r("BackupPassword").ToString()
                Session("ExcludeDBBackup") = r("ExcludeDBBackup").ToString()

                ' A blank path, account or password would make every later step fail, so the
                ' button is disabled here and an alert explains why.
                If r("BackupFilePath").ToString() = "" Or r("BackupUserName").ToString() = "" Or r("BackupPassword").ToString() = "" Then
                    RadAjaxManager1.Alert("Please note that either the Backup File Path, UserName or Password is blank in the database. Please go back to the 'Backup Settings' and specify valid settings for these fields.")
                    BackupNowButton.Enabled = False
                    BackupNowButton.OnClientClick = Nothing
                    BackupNowButton.CssClass = "stLink2_Disabled"
                End If
            Next
        End If
        BackupDT.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the six settings keys so the account password does not stay in Session after leaving
    ''' the page.
    ''' </summary>
    Protected Sub CancelButton_Click(sender As Object, e As System.EventArgs) Handles CancelButton.Click
        Session.Remove("BackupFileName")
        Session.Remove("BackupsToKeep")
        Session.Remove("BackupFilePath")
        Session.Remove("BackupUserName")
        Session.Remove("BackupPassword")
        Session.Remove("ExcludeDBBackup")

        Response.Redirect("default.aspx")
    End Sub

    Protected Sub RestartServicesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestartServicesButton.Click
        ' Resets the shared status before the chain starts; any step that calls RecordFailedBackup
        ' replaces "OK" with its error message.
        BackupValid.Text = "OK"

        Dim VarServerName As String = Dns.GetHostName()

        Try
            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Starting Manual Backup on Web Server '" & VarServerName & "'.", "Information")
            ' First, we need to stop the Windows Services (this will then trigger the web backup)
            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Stopping Passwordstate Windows Service", "Information")
            ' Failures inside are caught there and recorded through RecordFailedBackup, so the
            ' check below is what stops the chain.
            RestartWindowsService()

            If BackupValid.Text = "OK" Then
                Common.AddDebugInfoDataNoRedirect("Manual Backup", "Starting Passwordstate Windows Service", "Information")
                Dim _sb As New StringBuilder()
                _sb.Append("startWebBackup();")
                ' Every step registers under the same type and key, so within one request only the
                ' first script registered under "myJavascript" is emitted.
                ScriptManager.RegisterStartupScript(Page, [GetType](), "myJavascript", _sb.ToString(), True)
            End If

        Catch ex As Exception
            RecordFailedBackup(ex.Message)
        End Try
    End Sub

    Protected Sub BackupWebButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackupWebButton.Click
        Dim folderPath As String = Server.MapPath("~")
        Dim archiveName As String

        Try
            ' Example: a BackupFilePath of D:\Backups and a base name X give D:\Backups\X.zip.
            archiveName = Session("BackupFilePath") & "\" & Session("BackupFileName") & ".zip"

            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Starting zipping Of all web files from path " & folderPath, "Information")
            ' Zips the whole application root returned by Server.MapPath("~").
            CreateArchive(folderPath, archiveName)

            If BackupValid.Text = "OK" Then
                Common.AddDebugInfoDataNoRedirect("Manual Backup", "Finished zipping Of all web files", "Information")
                Dim _sb As New StringBuilder()

                ' The flag is compared case-insensitively to "true"; any other value, including an
                ' empty one, leads to the database backup step.
                If LCase(Session("ExcludeDBBackup")) = "true" Then
                    _sb.Append("RemoveOldFilesButton();")
                Else
                    _sb.Append("startDBBackup();")
                End If
                ScriptManager.RegisterStartupScript(Page, [GetType](), "myJavascript", _sb.ToString(), True)
            End If
        Catch ex As Exception
            RecordFailedBackup(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops and then starts the named service while impersonating the backup account with a
    ''' network logon. A failed logon or any exception becomes a recorded failure instead of
    ''' propagating.
    ''' </summary>
    Sub RestartWindowsService()
        Dim funcReturn As Integer
        Dim phToken As IntPtr
        Dim DomainServerUserName() As String
        Dim BackupServiceDomain As String
        Dim BackupServiceUsername As String
        Dim newId As WindowsIdentity = Nothing
        Dim impersonatedUser As WindowsImpersonationContext = Nothing

        Try
            DomainServerUserName = Session("BackupUserName").Split(New Char() {"\"c})
            BackupServiceDomain = DomainServerUserName(0)
            BackupServiceUsername = DomainServerUserName(1)

            phToken = IntPtr.Zero
            Dim PasswordstateServiceName As String = "Passwordstate Service"

            funcReturn = LogonUser(BackupServiceUsername, BackupServiceDomain, Session("BackupPassword"), LOGON32_LOGON_NETWORK, LOGON32_PROVIDER_DEFAULT, phToken)
            If funcReturn <> 0 Then
                newId = New WindowsIdentity(phToken)
                impersonatedUser = newId.Impersonate()
                'new identity assigned 
                StopWindowService(PasswordstateServiceName)
                ' Runs only after StopWindowService returns, which waits up to 10 seconds for the
                ' Stopped state.
                StartWindowService(PasswordstateServiceName)
            Else
                RecordFailedBackup("Restarting Windows Service Failed. Please check the account you've specified has appropriate access rights to restart the Passwordstate Windows Service.")
            End If

            ' Reverts to the process identity before the Finally block disposes the identity and
            ' closes the token.
            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Undo()
            End If
        Catch ex As Exception
            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Undo()
            End If
            RecordFailedBackup("Restarting Windows Service Failed. Please check the account you've specified has appropriate access rights to restart the Passwordstate Windows Service.")
        Finally
            If newId IsNot Nothing Then
                newId.Dispose()
            End If
            CloseHandle(phToken)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a zip of folder to archiveName under a batch logon of the backup account, so the
    ''' account's rights, not the application pool's, decide whether the target can be written.
    ''' </summary>
    Sub CreateArchive(ByVal folder As String, ByVal archiveName As String)
        Dim funcReturn As Integer
        Dim phToken As IntPtr
        Dim DomainServerUserName() As String
        Dim BackupServiceDomain As String
        Dim BackupServiceUsername As String
        Dim newId As WindowsIdentity = Nothing
        Dim impersonatedUser As WindowsImpersonationContext = Nothing

        Try
            Dim baseFolder As String = Path.GetFullPath(folder)
            ' Path.Combine returns the second argument unchanged when it is rooted, so a full
            ' archive path such as D:\Backups\X.zip is used as is, and only a relative name is
            ' placed under the web root.
            Dim fullName As String = Path.Combine(baseFolder, archiveName)

            phToken = IntPtr.Zero

            DomainServerUserName = Session("BackupUserName").Split(New Char() {"\"c})
            BackupServiceDomain = DomainServerUserName(0)
            BackupServiceUsername = DomainServerUserName(1)

            funcReturn = LogonUser(BackupServiceUsername, BackupServiceDomain, Session("BackupPassword"), LOGON32_LOGON_BATCH, LOGON32_PROVIDER_DEFAULT, phToken)
            If funcReturn <> 0 Then
                newId = New WindowsIdentity(phToken)
                impersonatedUser = newId.Impersonate()
                'new identity assigned
                ZipHelper.CreateFromDirectory(folder, fullName, CompressionLevel.Fastest, True, System.Text.Encoding.UTF8)
            Else
                ' A rejected logon only records the failure; RecordFailedBackup then clears
                ' Session and changes BackupValid, so BackupWebButton_Click stops the chain.
                RecordFailedBackup("File copy failed - please check If the Backup Path, UserName And Password are correct, And that the account you specified has permissions To write To this directory.")
            End If

            If newId IsNot Nothing Then
                newId.Dispose()
            End If
            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Dispose()
            End If

        Catch ex As Exception
            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Undo()
            End If
            RecordFailedBackup(ex.Message)
        Finally
            If newId IsNot Nothing Then
                newId.Dispose()
            End If
            CloseHandle(phToken)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a file matches an exclusion list. Entries are treated as exact extensions,
    ''' or as directory fragments when they start with a slash.
    ''' </summary>
    Private Shared Function Excluded(ByVal file As String, ByVal exceptions As IList(Of String)) As Boolean
        Dim wildcards As List(Of String) = exceptions.Where(Function(folder) folder.StartsWith("\") OrElse folder.StartsWith("/")).ToList()

        ' The extension includes its dot, so the list entry must be ".log" rather than "log".
        If exceptions.Contains(Path.GetExtension(file)) Then
            Return True
        End If

        For Each wildcard As String In wildcards
            ' A substring test on the file's directory; for example, the entry "\temp" matches
            ' C:\site\temp\a.txt and also C:\site\tempfiles\b.txt.
            If Path.GetDirectoryName(file).Contains(wildcard) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Backs up the database named in the connection string to a .bak file beside the zip, then
    ''' continues to the record-and-purge step.
    ''' </summary>
    Protected Sub BackupDBButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackupDBButton.Click
        Dim BackupFile As String
        BackupFile = Session("BackupFilePath") & "\" & Session("BackupFileName") & ".bak"

        Dim SqlQuery As String = ""
        SqlQuery = "DECLARE @DatabaseName nvarchar(400) "
        SqlQuery = SqlQuery & "SET @DatabaseName = db_name() "
        ' db_name() picks whichever database the connection opens. The target path is resolved by
        ' the SQL Server service, so it must be reachable from the database server. WITH FORMAT
        ' overwrites any existing media in that file.
        SqlQuery = SqlQuery & "BACKUP DATABASE @DatabaseName TO DISK = @DBFileName WITH FORMAT"

        Try
            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Starting backup of database", "Information")

            Dim SQLConnection As New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            Dim commandDB As New SqlCommand(SqlQuery, SQLConnection)
            commandDB.Parameters.AddWithValue("@DBFileName", BackupFile)
            ' A timeout of 0 removes the command time limit, because large databases can take
            ' longer than the default.
            commandDB.CommandTimeout = 0

            Using SQLConnection
                SQLConnection.Open()
                commandDB.ExecuteNonQuery()
            End Using

            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Finished backup of database", "Information")

            If BackupValid.Text = "OK" Then
                Dim _sb As New StringBuilder()
                _sb.Append("RemoveOldFilesButton();")
                ScriptManager.RegisterStartupScript(Page, [GetType](), "myJavascript", _sb.ToString(), True)
            End If

        Catch ex As Exception
            RecordFailedBackup(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the error, inserts a failed BackupStatus row, stores the message in BackupValid, clears
    ''' the settings from Session and registers BackupError() for the browser.
    ''' </summary>
    Sub RecordFailedBackup(ByVal ErrorMessage As String)
        Dim strSQL As String = ""

        ' OleDB command to insert a record into backups table
        Dim VarServerName As String = Dns.GetHostName()
        Common.AddDebugInfoDataNoRedirect("Manual Backup", "Error executing Manual Backup. Error data = " & ErrorMessage, "Error")

        ' OleDb uses positional "?" markers, so the parameters below must be added in the same
        ' order as the column list; their names are ignored.
        Using myConnection As New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            strSQL = "INSERT INTO [BackupStatus] (BackupDate, DBBackupName, WebBackupName, BackupDetail, BackupStatus) "
            strSQL = strSQL & "VALUES (?, ?, ?, ?, ?)"

            Dim myCmd As New OleDbCommand(strSQL, myConnection)
            myCmd.Parameters.AddWithValue("BackupDate", Common.GetCurrentDateTime())
            myCmd.Parameters.AddWithValue("DBBackupName", Session("BackupFileName") & ".bak")
            myCmd.Parameters.AddWithValue("WebBackupName", Session("BackupFileName") & ".zip")
            myCmd.Parameters.AddWithValue("BackupDetail", "Failed manual backup performed by " & Session("FirstName") & " " & Session("Surname") & " (" & Session("UserID") & ") on Web Server  '" & VarServerName & "'. Error = " & ErrorMessage)
            myCmd.Parameters.AddWithValue("BackupStatus", False)

            myConnection.Open()
            myCmd.ExecuteNonQuery()
            myConnection.Close()
        End Using

        ' Later steps compare this label to "OK", so writing the message here stops the chain.
        BackupValid.Text = ErrorMessage

        ' The removal happens after the insert above, because that insert still reads
        ' BackupFileName.
        Session.Remove("BackupFileName")
        Session.Remove("BackupsToKeep")
        Session.Remove("BackupFilePath")
        Session.Remove("BackupUserName")
        Session.Remove("BackupPassword")
        Session.Remove("ExcludeDBBackup")
        Dim _sb As New StringBuilder()
        _sb.Append("BackupError();")
        ScriptManager.RegisterStartupScript(Page, [GetType](), "myJavascript", _sb.ToString(), True)
    End Sub

    ''' <summary>
    ''' Records the success row before purging. The new backup is then among the newest successful
    ''' rows, so RemoveOldBackups keeps its files.
    ''' </summary>
    Protected Sub RemoveOldFilesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveOldFilesButton.Click
        Dim strSQL As String = ""

        Common.AddDebugInfoDataNoRedirect("Manual Backup", "Starting removing Of old backups", "Information")

        ' OleDB command to insert a record into backups table
        Dim VarServerName As String = Dns.GetHostName()

        ' The column order matches the failure insert in RecordFailedBackup; BackupStatus True
        ' marks this row for the retention query.
        Using myConnection As New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            strSQL = "INSERT INTO [BackupStatus] (BackupDate, DBBackupName, WebBackupName, BackupDetail, BackupStatus) "
            strSQL = strSQL & "VALUES (?, ?, ?, ?, ?)"

            Dim myCmd As New OleDbCommand(strSQL, myConnection)
            myCmd.Parameters.AddWithValue("BackupDate", Common.GetCurrentDateTime())
            myCmd.Parameters.AddWithValue("DBBackupName", Session("BackupFileName") & ".bak")
            myCmd.Parameters.AddWithValue("WebBackupName", Session("BackupFileName") & ".zip")
            myCmd.Parameters.AddWithValue("BackupDetail", "Successful manual backup performed by " & Session("FirstName") & " " & Session("Surname") & " (" & Session("UserID") & ") To path " & Session("BackupFilePath") & " on Web Server  '" & VarServerName & "'.")
            myCmd.Parameters.AddWithValue("BackupStatus", True)

            myConnection.Open()
            myCmd.ExecuteNonQuery()
            myConnection.Close()
        End Using

        ' Now we need to remove/purge old backups
        RemoveOldBackups()

    End Sub

    ''' <summary>
    ''' Keeps the files of the newest BackupsToKeep successful backups. It deletes every other file
    ''' in the backup folder whose first 13 characters match the prefix used for BackupFileName.
    ''' </summary>
    Sub RemoveOldBackups()
        Dim DomainServerUserName() As String = Session("BackupUserName").Split(New Char() {"\"c})
        Dim BackupServiceDomain As String = DomainServerUserName(0)
        Dim BackupServiceUsername As String = DomainServerUserName(1)
        Dim strSQLSelect As String
        Dim funcReturn As Integer
        Dim impersonationToken As IntPtr
        Dim newId As WindowsIdentity = Nothing
        Dim impersonatedUser As WindowsImpersonationContext = Nothing

        Try
            strSQLSelect = ""
            Dim myDataSourceArguments As New DataSourceSelectArguments(Nothing)
            Dim HostsView As DataView = Nothing
            Dim SqlDataSource1 As New SqlDataSource

            SqlDataSource1.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString

            Dim UserCollection As DataTable
            ' Need to figure out how many backups to actually keep for

            strSQLSelect = "SELECT TOP (@BackupsToKeep) * FROM [BackupStatus] WHERE BackupStatus = 1 ORDER BY BackupDate DESC"

            SqlDataSource1.SelectCommand = strSQLSelect
            ' BackupsToKeep is bound as Int32, so TOP receives a number. A value of 0 returns no
            ' rows, and every prefixed file in the folder is then deleted, including the one just
            ' made.
            SqlDataSource1.SelectParameters.Add("BackupsToKeep", TypeCode.Int32, CStr(Session("BackupsToKeep")))
            ' Example: with BackupsToKeep 3 and successful rows A, B and C newest, the files A/B/C
            ' .zip and .bak are kept, and an older D.zip is deleted.
            HostsView = SqlDataSource1.Select(myDataSourceArguments)

            UserCollection = New DataTable
            UserCollection.Columns.Add("BackupStatusID").DataType = GetType(Integer)
            UserCollection.Columns.Add("DBBackupName")
            UserCollection.Columns.Add("WebBackupName")

            For Each UserListRow As DataRowView In HostsView
                UserCollection.Rows.Add(UserListRow("BackupStatusID"), UserListRow("DBBackupName"), UserListRow("WebBackupName"))
            Next

            impersonationToken = IntPtr.Zero
            ' If this logon fails, no files are touched, but the Session keys are still cleared
            ' and BackupComplete() is still registered below.
            funcReturn = LogonUser(BackupServiceUsername, BackupServiceDomain, Session("BackupPassword"), LOGON32_LOGON_BATCH, LOGON32_PROVIDER_DEFAULT, impersonationToken)
            If funcReturn <> 0 Then
                newId = New WindowsIdentity(impersonationToken)
                impersonatedUser = newId.Impersonate()
                'new identity assigned 
                Dim dir As New DirectoryInfo(Session("BackupFilePath") & "\")
                ' Get all files that exist in the directory
                For Each fi As FileInfo In dir.GetFiles
                    ' Files without the backup prefix are left alone, even when they sit in the
                    ' same folder.
                    If Left(fi.Name, 13) = "Passwordstate" Then
                        If BackupExists(UserCollection, fi.Name) = True Then
                        Else
                            Dim strFullFileName As String = Session("BackupFilePath") & "\" & fi.Name

                            If File.Exists(strFullFileName) Then
                                File.Delete(strFullFileName)
                            End If
                        End If
                    End If
                Next fi

            End If

            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Undo()
            End If

            ' Remove the session variables for the path
            Session.Remove("BackupFileName")
            Session.Remove("BackupsToKeep")
            Session.Remove("BackupFilePath")
            Session.Remove("BackupUserName")
            Session.Remove("BackupPassword")
            Session.Remove("ExcludeDBBackup")

            Dim VarServerName As String = ""
            Dim _sb As New StringBuilder()
            VarServerName = Dns.GetHostName()

            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Finished removing of old backups", "Information")
            Common.AddDebugInfoDataNoRedirect("Manual Backup", "Finished Manual Backup on Web Server '" & VarServerName & "'.", "Information")
            _sb.Append("BackupComplete();")
            ScriptManager.RegisterStartupScript(Page, [GetType](), "myJavascript", _sb.ToString(), True)

        Catch ex As Exception
            If impersonatedUser IsNot Nothing Then
                impersonatedUser.Undo()
            End If
            Common.AddDebugInfoDataNoRedirect("Manual Backup", "An error has occurred removing old backups. Error data = " & ex.Message, "Error")
            ' Errors here are shown as an alert and logged, without calling RecordFailedBackup,
            ' because the success row has already been written.
            RadAjaxManager1.Alert(LCase(ex.Message))
        Finally
            If newId IsNot Nothing Then
                newId.Dispose()
            End If
            CloseHandle(impersonationToken)
        End Try

    End Sub

    ''' <summary>
    ''' Scans every row without stopping early and returns True if the file name equals either the
    ''' web or the database backup name in any row.
    ''' </summary>
    Function BackupExists(ByVal dataTable As DataTable, BackupFileName As String) As Boolean
        Dim BackupFound As Boolean = False

        For Each row As DataRow In dataTable.Rows
            If BackupFileName = row("WebBackupName").ToString Or BackupFileName = row("DBBackupName").ToString Then
                BackupFound = True
            End If
        Next

        Return BackupFound
    End Function

    ''' <summary>
    ''' Starts the service only when it is neither Running nor StartPending, and returns without
    ''' waiting for it to reach Running.
    ''' </summary>
    Private Sub StartWindowService(nameOfService As String)
        Dim serv As ServiceController = New ServiceController(nameOfService)
        If serv IsNot Nothing Then
            Try
                If serv.Status <> ServiceControllerStatus.Running AndAlso serv.Status <> ServiceControllerStatus.StartPending Then
                    serv.Start()
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    Private Sub StopWindowService(nameOfService As String)
        Dim serv As ServiceController = New ServiceController(nameOfService)
        If serv IsNot Nothing Then
            Try
                ' A service that is already stopped, or that cannot be stopped, is skipped, so
                ' StartWindowService is still called afterwards.
                If serv.Status = ServiceControllerStatus.Running AndAlso serv.CanStop Then
                    serv.[Stop]()
                    ' WaitForStatus throws if the service has not stopped within 10 seconds. The
                    ' rethrow reaches RestartWindowsService, which records a failed restart.
                    serv.WaitForStatus(ServiceControllerStatus.[Stopped], TimeSpan.FromSeconds(10))
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

End Class
