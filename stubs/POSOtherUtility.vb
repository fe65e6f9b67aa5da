' Stand-in for the maker's POSOtherUtility library (the front end's dialog of miscellaneous utilities),
' rebuilt from its callers in src/.
' PLAIN STAND-IN: no dialog is shown; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace POSOtherUtility

    Public Class POSOtherUtility

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub FrontOtherUtilityFunction()
            StandInLog.Write("POSOtherUtility.FrontOtherUtilityFunction")
        End Sub

    End Class

End Namespace
