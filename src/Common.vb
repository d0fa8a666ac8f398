Public Class Common

    ' Sends a visitor with no signed-in session to the sign-in page, which brings them back to path.
    Public Shared Sub QuerySessionStatus(path As String)
        Dim context As HttpContext = HttpContext.Current
        If Convert.ToString(context.Session("UserID")) = "" Then
            context.Response.Redirect("/logon.aspx?ReturnUrl=" & HttpUtility.UrlEncode(path), True)
        End If
    End Sub

    Public Shared Function ReturnCSSStyling() As String
        Return "<style type=""text/css"">" & Environment.NewLine &
            "    .stLink2 { padding: 4px 12px; border: 1px solid #2a6ebb; background: #2a6ebb; color: #fff; text-decoration: none; }" & Environment.NewLine &
            "    .stLink2_Disabled { padding: 4px 12px; border: 1px solid #aaa; background: #ddd; color: #888; text-decoration: none; cursor: default; }" & Environment.NewLine &
            "</style>"
    End Function

    Public Shared Function GetCurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    Public Shared Sub AddDebugInfoDataNoRedirect(category As String, details As String, debugType As String)
        Using connection As New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            Dim command As New SqlCommand("INSERT INTO [DebugInfo] (DebugDate, Category, Details, DebugType) VALUES (@DebugDate, @Category, @Details, @DebugType)", connection)
            command.Parameters.AddWithValue("@DebugDate", GetCurrentDateTime())
            command.Parameters.AddWithValue("@Category", category)
            command.Parameters.AddWithValue("@Details", details)
            command.Parameters.AddWithValue("@DebugType", debugType)
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

End Class
