' Stand-in for the maker's POSFrontReport library (the front-end report viewer forms), rebuilt from its
' callers in src/.
' PLAIN STAND-IN: no report form is shown. Each call appends one line naming the report and the staff
' to the stand-in log (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace POSFrontReport

    ''' <summary>Opens the front-end reports for the staff it is created with.</summary>
    Public Class POSDisplayFrontReport

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _staffData As POSTypeClass.Data_StaffDetail

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal staffData As POSTypeClass.Data_StaffDetail)
            _dbUtil = dbUtil
            _conn = conn
            _staffData = staffData
        End Sub

        Private Sub LogReport(ByVal reportName As String, ByVal ParamArray keyValues() As String)
            Dim values As New List(Of String)
            values.Add(StandInLog.Fields(_staffData, "iStaffID"))
            If keyValues IsNot Nothing Then values.AddRange(keyValues)
            StandInLog.Write("POSDisplayFrontReport." & reportName, values.ToArray())
        End Sub

        Public Sub DisplayFrontReportForm()
            LogReport("DisplayFrontReportForm")
        End Sub

        Public Sub DisplayHistoryOfOrderReport()
            LogReport("DisplayHistoryOfOrderReport")
        End Sub

        Public Sub DisplayPrintBillDetailReport()
            LogReport("DisplayPrintBillDetailReport")
        End Sub

        Public Sub DisplayFrontStockReport()
            LogReport("DisplayFrontStockReport")
        End Sub

        Public Sub DisplayTelralixFrontStockReport()
            LogReport("DisplayTelralixFrontStockReport")
        End Sub

        Public Sub DisplayCompleteSession()
            LogReport("DisplayCompleteSession")
        End Sub

        Public Sub DisplayAllSessionInOneDay()
            LogReport("DisplayAllSessionInOneDay")
        End Sub

        Public Sub DisplayOrderBookRecordReport()
            LogReport("DisplayOrderBookRecordReport")
        End Sub

        Public Sub DisplayReturnProductReport()
            LogReport("DisplayReturnProductReport")
        End Sub

        Public Sub DisplaySaleReportByTimeRange()
            LogReport("DisplaySaleReportByTimeRange")
        End Sub

        Public Sub DisplaySaleByProductReport()
            LogReport("DisplaySaleByProductReport")
        End Sub

        Public Sub DisplaySaleStatic_XReadingReport()
            LogReport("DisplaySaleStatic_XReadingReport")
        End Sub

        Public Sub DisplaySaleStatic_ZReadingReport()
            LogReport("DisplaySaleStatic_ZReadingReport")
        End Sub

        Public Sub DisplayProductFromDepositTransaction()
            LogReport("DisplayProductFromDepositTransaction")
        End Sub

        Public Sub DisplayOrderDetailForCompleteTransaction()
            LogReport("DisplayOrderDetailForCompleteTransaction")
        End Sub

        Public Sub DisplayCurrentOrderDetail(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal tableName As String)
            LogReport("DisplayCurrentOrderDetail", "TransactionID=" & transactionID, "ComputerID=" & computerID, "TableName=" & tableName)
        End Sub

    End Class

End Namespace
