' Stand-in for the maker's POSInsertHotSpotAccount library (loading wireless hotspot accounts from a CSV
' file into the hotspot system), rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is read or inserted; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace POSInsertHotSpotAccount

    Public Class POSInsertAccountModule

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub InsertHotSpotAccountFromCSV()
            StandInLog.Write("POSInsertAccountModule.InsertHotSpotAccountFromCSV")
        End Sub

    End Class

End Namespace
