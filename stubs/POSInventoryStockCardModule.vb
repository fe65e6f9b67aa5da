Namespace POSInventoryStockCardModule
    Public Class MaterialForDisplayMinimumStock_Data
    End Class
End Namespace
