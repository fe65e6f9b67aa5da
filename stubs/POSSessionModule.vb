Namespace POSSessionModule
    Public Class POSSessionModule
    End Class
End Namespace
