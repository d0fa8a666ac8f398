Public Class SecurityAdmin

    ' True when the signed-in user holds the security administrator role.
    Public Shared Function QueryIfSecurityAdminRole(roleName As String) As Boolean
        Using connection As New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            Dim command As New SqlCommand("SELECT * FROM [SecurityAdminRoles] WHERE UserID = @UserID AND RoleName = @RoleName", connection)
            command.Parameters.AddWithValue("@UserID", Convert.ToString(HttpContext.Current.Session("UserID")))
            command.Parameters.AddWithValue("@RoleName", roleName)
            connection.Open()
            Using reader As SqlDataReader = command.ExecuteReader()
                Return reader.HasRows
            End Using
        End Using
    End Function

End Class
