' Stand-in for the maker's POSCalculateTransactionTime library (working out, from the day's transactions,
' how long each step of a sale took), rebuilt from its callers in src/.
' PLAIN STAND-IN: a calculation engine that would outgrow its caller; nothing is calculated. The call returns
' True and appends one line naming it and its key values to the stand-in log (StandInLog, stubs/POSPrintReceiptModule.vb).

Namespace POSCalculateTransactionTime

    Public Class POSCalculateTransactionTime

        Public Shared Function CalculateAllTransactionProcessTime(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                  ByVal shopID As Integer, ByVal fromDate As Date, ByVal toDate As Date,
                                                                  ByRef resultText As String) As Boolean
            StandInLog.Write("POSCalculateTransactionTime.CalculateAllTransactionProcessTime", "ShopID=" & shopID,
                             "FromDate=" & fromDate.ToString("yyyy-MM-dd"), "ToDate=" & toDate.ToString("yyyy-MM-dd"))
            resultText = ""
            Return True
        End Function

    End Class

End Namespace
