Namespace ASP

    ''' <summary>The application class, the type of the page's ApplicationInstance property.</summary>
    Public Class global_asax
        Inherits HttpApplication
    End Class

End Namespace
