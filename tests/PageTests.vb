' Jobs 1 to 6: opening the page, and Cancel.
Public Class PageTests

    ''' <summary>
    ''' Only the opening tag of the Start Backup link, so the class and onclick checks can't match
    ''' text elsewhere on the page.
    ''' </summary>
    Private Shared Function StartBackupButton(html As String) As String
        Return Regex.Match(html, "<a[^>]*id=""BackupNowButton""[^>]*>").Value
    End Function

    <Fact>
    Public Sub AdministratorSeesStartBackupEnabled()
        BackupNowPage.Reset()
        Dim page As New BackupNowPage("admin")
        Assert.Equal(HttpStatusCode.OK, page.Response.StatusCode)
        Assert.Equal("utf-8", page.Response.Content.Headers.ContentType.CharSet)
        Assert.Contains("class=""stLink2""", StartBackupButton(page.Html))
        ' An enabled link has the plain class and runs the client script; the disabled style is
        ' still defined on the page, ready for the script to switch to.
        Assert.Contains("startBackup(); return false;", StartBackupButton(page.Html))
        Assert.Contains(".stLink2_Disabled", page.Html)
    End Sub

    <Fact>
    Public Sub VisitorWithoutSessionIsSentToSignIn()
        ' A new client with no cookie container carries no session, and redirects are not
        ' followed, so the Location header can be read.
        Dim response As HttpResponseMessage = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}).GetAsync("http://127.0.0.1:8080" & BackupNowPage.PagePath).Result
        ' The return path arrives URL-encoded with lowercase hex, %2f for each slash.
        Assert.Equal("/logon.aspx?ReturnUrl=%2fadmin%2fbackups%2fbackupnow.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub UserWithoutRoleIsSentToNonSecurityAdminPage()
        BackupNowPage.Reset()
        ' This user has no SecurityAdminRoles row, because Reset seeds a role only for admin.
        Dim page As New BackupNowPage("someone")
        Assert.Equal("/error/nonsecurityadmin.aspx", page.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub MissingSettingsRowIsSentToRecordNotFound()
        ' Passing Nothing makes Reset skip the settings insert, which leaves the table empty.
        BackupNowPage.Reset(path:=Nothing)
        Dim page As New BackupNowPage("admin")
        Assert.Equal("/error/recordnotfound.aspx", page.Response.Headers.Location.OriginalString)
    End Sub

    <Theory>
    <InlineData("", BackupNowPage.BackupUserName, BackupNowPage.BackupPassword)>
    <InlineData(BackupNowPage.BackupFolder, "", BackupNowPage.BackupPassword)>
    <InlineData(BackupNowPage.BackupFolder, BackupNowPage.BackupUserName, "")>
    Public Sub BlankSettingAlertsAndDisablesStartBackup(path As String, userName As String, password As String)
        BackupNowPage.Reset(path, userName, password)
        Dim page As New BackupNowPage("admin")
        Assert.Contains("Please note that either the Backup File Path, UserName or Password is blank in the database.", page.Html)
        Assert.Contains("stLink2_Disabled", StartBackupButton(page.Html))
        Assert.DoesNotContain("startBackup()", StartBackupButton(page.Html))
    End Sub

    <Fact>
    Public Sub PassiveNodeDisablesStartBackup()
        BackupNowPage.Reset()
        Dim page As New BackupNowPage("admin", passiveNode:="True")
        Assert.Contains("stLink2_Disabled", StartBackupButton(page.Html))
        ' A passive node disables the link without the blank-settings alert, so no alert script
        ' appears at all.
        Assert.DoesNotContain("alert(", page.Html)
    End Sub

    <Fact>
    Public Sub CancelDropsSettingsAndGoesToDefault()
        BackupNowPage.Reset()
        Dim page As New BackupNowPage("admin")
        ' Kept so a later postback can reuse the form state from before Cancel.
        Dim openedHtml As String = page.Html
        page.PostBack("CancelButton")
        Assert.Equal("default.aspx", IO.Path.GetFileName(page.Response.Headers.Location.OriginalString))
        ' A step posted from the page left open finds no backup name or account in the session.
        page.Html = openedHtml
        page.PostBack("BackupWebButton")
        Dim failed As DataRow = BackupNowPage.Query("SELECT * FROM [BackupStatus]").Rows(0)
        ' The failed run is still recorded, with ".zip" alone as its name, so the step added the
        ' extension to an empty name.
        Assert.Equal(".zip", failed("WebBackupName").ToString())
        Assert.False(CBool(failed("BackupStatus")))
        Assert.Empty(BackupNowPage.BackupFiles())
    End Sub

End Class
