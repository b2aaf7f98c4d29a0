Namespace ASP
    ''' <summary>
    ''' Declares no members, so everything it does at run time comes from Global.Global.
    ''' </summary>
    Public Class global_asax
        Inherits Global.Global
    End Class
End Namespace
