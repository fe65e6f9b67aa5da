Namespace POSManageOrderModule
    Public Class POSManageOrderModule
    End Class
End Namespace
