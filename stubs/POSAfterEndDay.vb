' Stand-in for the maker's POSAfterEndDay library (the extra jobs a shop runs after its end of day, such as
' backups and hand-overs to other systems), rebuilt from its callers in src/.
' PLAIN STAND-IN: no job runs; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and leaves resultText as the caller gave it.

Namespace POSAfterEndDay

    Public Class POSAfterEndDay

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub AfterEndDayFunction(ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal saleDate As Date, ByVal closedSessionID As Integer, ByRef resultText As String)
            StandInLog.Write("POSAfterEndDay.AfterEndDayFunction", StandInLog.Fields(staffData, "iStaffID"),
                             "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "ClosedSessionID=" & closedSessionID)
        End Sub

    End Class

End Namespace
