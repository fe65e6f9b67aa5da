' Stand-in for the maker's POSLinkToComanche library (the link to the Comanche hotel PMS: sending
' transactions and exporting stock usage), rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is sent or exported; each call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and leaves resultText as the caller gave it.

Namespace POSLinkToComanche

    Public Class POSLinkToComanche

        Public Shared Sub PMSComanche_ManualExportUsageStock(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            StandInLog.Write("POSLinkToComanche.PMSComanche_ManualExportUsageStock")
        End Sub

        Public Shared Sub PMSComanche_SendAllTransactionToComancheDB(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                     ByVal shopID As Integer, ByVal saleDate As Date, ByVal isEndDay As Boolean,
                                                                     ByRef resultText As String)
            StandInLog.Write("POSLinkToComanche.PMSComanche_SendAllTransactionToComancheDB", "ShopID=" & shopID,
                             "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "IsEndDay=" & isEndDay)
        End Sub

        Public Shared Sub PMSComanche_ExportUsageStockAtEndDay(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                               ByVal saleDate As Date, ByVal shopID As Integer, ByRef resultText As String)
            StandInLog.Write("POSLinkToComanche.PMSComanche_ExportUsageStockAtEndDay", "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "ShopID=" & shopID)
        End Sub

    End Class

End Namespace
