' Stand-in for the maker's POSPickTransSyncData library (copying new transactions to a second database),
' rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is copied; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb), returns True and leaves resultText as the caller gave it.

Namespace POSPickTransSyncData

    Public Class POSPickTransactionSyncData

        Public Shared Function SyncData_PickTransactionToSecondDB_OnlyNewTransaction(ByVal conn As MySqlConnection, ByVal secondConn As MySqlConnection,
                                                                                     ByVal shopID As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSPickTransactionSyncData.SyncData_PickTransactionToSecondDB_OnlyNewTransaction", "ShopID=" & shopID,
                             "SecondDB=" & If(secondConn Is Nothing, "", secondConn.DataSource & "/" & secondConn.Database))
            Return True
        End Function

    End Class

End Namespace
