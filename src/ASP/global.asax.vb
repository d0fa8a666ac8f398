Namespace ASP
    Public Class global_asax
        Inherits HttpApplication
    End Class
End Namespace
