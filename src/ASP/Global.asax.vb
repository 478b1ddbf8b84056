Namespace ASP
    ''' <summary>
    ''' The application class of the precompiled site, mapped as its global.asax (bin/App_global.asax.compiled).
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
