Namespace POSMySQL.POSControl
    Public Class CDBUtil
    End Class
End Namespace
