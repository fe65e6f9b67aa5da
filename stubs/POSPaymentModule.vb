Namespace POSPaymentModule
    Public Class POSPayment
    End Class
End Namespace
