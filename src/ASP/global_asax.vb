Namespace ASP
    ' The web application's own class, as the page's ApplicationInstance property names it.
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
