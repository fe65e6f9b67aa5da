Namespace POSCAsianFeature
    Public Class GARLARIA_InvoiceDetail
    End Class
    Public Class GARLARIA_MemberAndPrivilegeInfo
    End Class
    Public Class GARLARIA_PrivilegeOrderDetail
    End Class
End Namespace
