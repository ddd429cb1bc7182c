Namespace ASP
    ' The application class of the site; Global.asax hands it to the runtime.
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
