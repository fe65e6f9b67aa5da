' Stand-in for the maker's POSEVoucherModule library (e-vouchers held on the e-voucher server),
' rebuilt from its callers in src/.
' PLAIN STAND-IN: no voucher is reset or synchronised; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace POSEVoucherModule

    Public Class POSEVoucherModule

        Public Shared Sub UnuseEVoucher_CheckAndResetUnuseEVoucherToSyncDetailIntoDB(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                                      ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                                      ByVal saleDate As Date, ByVal isEndDay As Boolean)
            StandInLog.Write("POSEVoucherModule.UnuseEVoucher_CheckAndResetUnuseEVoucherToSyncDetailIntoDB", "TransactionID=" & transactionID,
                             "ComputerID=" & computerID, "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "IsEndDay=" & isEndDay)
        End Sub

    End Class

End Namespace
