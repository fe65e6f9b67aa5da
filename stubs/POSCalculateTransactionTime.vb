' Stand-in for the maker's POSCalculateTransactionTime library (working out, from the day's transactions,
' how long each step of a sale took), rebuilt from its callers in src/.
' This is the project's own data logic, not a device or another system: it is not written yet and throws
' NotImplementedException.

Namespace POSCalculateTransactionTime

    Public Class POSCalculateTransactionTime

        Public Shared Function CalculateAllTransactionProcessTime(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                  ByVal shopID As Integer, ByVal fromDate As Date, ByVal toDate As Date,
                                                                  ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
