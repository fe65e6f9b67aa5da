Namespace POSPrintReceiptModule
    Public Class POSReceipt
    End Class
End Namespace
