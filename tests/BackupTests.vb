' Jobs 7 to 9: Start Backup's step chain, and the purge of old backups.
Public Class BackupTests

    ''' <summary>
    ''' All run rows in ID order, so Rows(0) is the oldest; Reset empties the table, so after it the
    ''' rows are only those a test inserts or the page writes.
    ''' </summary>
    Private Shared Function Runs() As DataTable
        Return BackupNowPage.Query("SELECT * FROM [BackupStatus] ORDER BY BackupStatusID")
    End Function

    <Fact>
    Public Sub StartBackupZipsSiteBacksUpDatabaseAndRecordsSuccess()
        BackupNowPage.Reset()
        Dim steps As List(Of String) = New BackupNowPage("admin").StartBackup()
        Assert.Equal({"RestartServicesButton", "BackupWebButton", "BackupDBButton", "RemoveOldFilesButton", "BackupComplete();"}, steps)
        Dim run As DataRow = Runs().Rows.Cast(Of DataRow).Single()
        Assert.True(CBool(run("BackupStatus")))
        Assert.StartsWith("Successful manual backup performed by Test User (admin)", run("BackupDetail"))
        ' The archive name without its extension is the stem that both files share; \d{14} matches
        ' a yyyyMMddHHmmss stamp, the same format PurgeKeepsNewestRunsAndOtherFiles parses.
        Dim name As String = IO.Path.GetFileNameWithoutExtension(run("WebBackupName"))
        Assert.Matches("^Passwordstate\d{14}$", name)
        ' BackupFiles sorts by name, so .bak comes before .zip; nothing else can be there because
        ' Reset emptied the folder.
        Assert.Equal({name & ".bak", name & ".zip"}, BackupNowPage.BackupFiles())
        Using archive As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(IO.Path.Combine(BackupNowPage.BackupFolder, name & ".zip"))
            Assert.Contains(archive.Entries, Function(e) e.FullName = "src/bin/App.dll")
        End Using
        ' The database backup holds what was logged before it ran.
        Assert.Contains("Starting backup of database", File.ReadAllText(IO.Path.Combine(BackupNowPage.BackupFolder, name & ".bak")))
        Assert.Contains(BackupNowPage.Query("SELECT * FROM [DebugInfo]").Rows.Cast(Of DataRow), Function(r) r("Details").ToString().StartsWith("Finished Manual Backup on Web Server"))
    End Sub

    <Fact>
    Public Sub ExcludedDatabaseBackupGoesStraightToPurge()
        BackupNowPage.Reset(excludeDBBackup:=True)
        Dim steps As List(Of String) = New BackupNowPage("admin").StartBackup()
        ' With the database backup excluded, the chain goes from the web archive straight to the
        ' purge, with no BackupDBButton step.
        Assert.Equal({"RestartServicesButton", "BackupWebButton", "RemoveOldFilesButton", "BackupComplete();"}, steps)
        Assert.True(CBool(Runs().Rows(0)("BackupStatus")))
        ' One file, named exactly as the run recorded it, shows that no .bak was written.
        Assert.Equal({Runs().Rows(0)("WebBackupName").ToString()}, BackupNowPage.BackupFiles())
    End Sub

    ''' <summary>
    ''' The first two rows fail at the first step, with a wrong password and then a user name
    ''' without the .\ prefix; the third points the folder at /root, which the archive step cannot
    ''' write.
    ''' </summary>
    <Theory>
    <InlineData(BackupNowPage.BackupFolder, BackupNowPage.BackupUserName, "wrong", "RestartServicesButton", "Restarting Windows Service Failed.")>
    <InlineData(BackupNowPage.BackupFolder, "backupsvc", BackupNowPage.BackupPassword, "RestartServicesButton", "Restarting Windows Service Failed.")>
    <InlineData("/root", BackupNowPage.BackupUserName, BackupNowPage.BackupPassword, "BackupWebButton", "Access to the path")>
    Public Sub FailedStepRecordsFailureAndStopsChain(path As String, userName As String, password As String, lastStep As String, message As String)
        BackupNowPage.Reset(path, userName, password)
        Dim page As New BackupNowPage("admin")
        Dim steps As List(Of String) = page.StartBackup()
        ' Only the last two steps are compared because each row stops at a different depth; for
        ' the /root row the list is RestartServicesButton, BackupWebButton, BackupError();.
        Assert.Equal({lastStep, "BackupError();"}, steps.Skip(steps.Count - 2))
        Dim run As DataRow = Runs().Rows.Cast(Of DataRow).Single()
        Assert.False(CBool(run("BackupStatus")))
        Assert.Contains("Error = " & message, run("BackupDetail"))
        ' The error text also reaches the page through the BackupValid input, which PostBack sends
        ' back.
        Assert.StartsWith(message, page.Field("BackupValid"))
        Assert.Empty(BackupNowPage.BackupFiles())
        ' The failed step has ended the impersonation: the host is back on its own account.
        Dim uids As String() = BackupNowPage.HostUids()
        ' HostUids splits on tabs, so index 0 is "Uid:", 1 the real uid and 2 the effective; equal
        ' values mean no other account is in effect.
        Assert.Equal(uids(1), uids(2))
    End Sub

    ' A failed archive step leaves nothing behind that stops the next run.
    <Fact>
    Public Sub BackupAfterFailedArchiveStepCompletes()
        BackupNowPage.Reset("/root")
        ' This run fails at the archive step because /root is not writable.
        Assert.Equal("BackupError();", New BackupNowPage("admin").StartBackup().Last())
        BackupNowPage.Reset()
        Assert.Equal("BackupComplete();", New BackupNowPage("admin").StartBackup().Last())
        Assert.True(CBool(Runs().Rows(0)("BackupStatus")))
        ' Two files, the .bak and .zip of the second run; the failed run left nothing in the
        ' folder.
        Assert.Equal(2, BackupNowPage.BackupFiles().Length)
    End Sub

    <Fact>
    Public Sub PurgeKeepsNewestRunsAndOtherFiles()
        BackupNowPage.Reset(backupsToKeep:=2)
        For Each run As String In {"Passwordstate20200101000000", "Passwordstate20210101000000"}
            ' Substring(13) drops the 13-character prefix, so 20200101000000 parses as midnight on
            ' 1 January 2020; both seeded runs are recorded as successful with their two files on
            ' disk.
            BackupNowPage.Query("INSERT INTO [BackupStatus] (BackupDate, DBBackupName, WebBackupName, BackupDetail, BackupStatus) VALUES (@p0, @p1, @p2, @p3, @p4)", DateTime.ParseExact(run.Substring(13), "yyyyMMddHHmmss", Nothing), run & ".bak", run & ".zip", "", True)
            File.WriteAllText(IO.Path.Combine(BackupNowPage.BackupFolder, run & ".zip"), "")
            File.WriteAllText(IO.Path.Combine(BackupNowPage.BackupFolder, run & ".bak"), "")
        Next
        ' Three files that must survive the purge: a name not followed by a stamp, a file of
        ' another type, and one whose prefix differs only in case.
        For Each other As String In {"Passwordstate-copy.zip", "notes.txt", "passwordstate20190101000000.zip"}
            File.WriteAllText(IO.Path.Combine(BackupNowPage.BackupFolder, other), "")
        Next
        Assert.Equal("BackupComplete();", New BackupNowPage("admin").StartBackup().Last())
        ' Rows(2) is the run this test started, third in ID order after the two seeded runs.
        Dim current As String = IO.Path.GetFileNameWithoutExtension(Runs().Rows(2)("WebBackupName"))
        ' With two runs to keep, the current run and the 2021 run stay, and the oldest run's 2020
        ' pair is removed; every other file stays.
        Dim expected As String() = {current & ".bak", current & ".zip", "Passwordstate20210101000000.bak", "Passwordstate20210101000000.zip", "notes.txt", "passwordstate20190101000000.zip"}
        Assert.Equal(expected.OrderBy(Function(f) f), BackupNowPage.BackupFiles())
    End Sub

End Class
