' Stand-in for the maker's POSFullTaxInvoice library (the full tax invoice dialog that issues and prints a
' full tax invoice for a receipt), rebuilt from its callers in src/.
' PLAIN STAND-IN: no dialog is shown and nothing is printed; the call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace POSFullTaxInvoice

    Public Class POSFullTaxModule

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _langID As Integer
        Private ReadOnly _isFromFront As Boolean

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal langID As Integer, ByVal isFromFront As Boolean)
            _dbUtil = dbUtil
            _conn = conn
            _langID = langID
            _isFromFront = isFromFront
        End Sub

        Public Sub FullTaxInvoice()
            StandInLog.Write("POSFullTaxModule.FullTaxInvoice", "LangID=" & _langID, "Flag=" & _isFromFront)
        End Sub

    End Class

End Namespace
