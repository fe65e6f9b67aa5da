' Stand-in for the maker's POSCashInOutModule library: cash-in, cash-out and shop-expense
' entries of a session, and the cash-in rows written for other receipts, rebuilt from its
' callers in src/. Only the members src/ calls are declared.
Namespace POSCashInOutModule

    Public Class POSCashInOutModule

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _staffID As Integer

        ''' <summary>staffID is the staff the cash entries are recorded under (the authorising
        ''' staff in TransactionModule.ManageCashInOutAndShopExpense).</summary>
        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, Optional ByVal staffID As Integer = 0)
            _dbUtil = dbUtil
            _conn = conn
            _staffID = staffID
        End Sub

        Public Sub ManageCashInTransaction()
            Throw New NotImplementedException()
        End Sub

        Public Sub ManageCashOutTransaction()
            Throw New NotImplementedException()
        End Sub

        Public Sub ManageExpenseTransaction()
            Throw New NotImplementedException()
        End Sub

        Public Sub DeleteCashInCashOutDataFromTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub InsertCashInCashOutDataFromTransaction(ByVal productIDList() As Integer, ByVal sessionID As Integer, ByVal computerID As Integer,
                                                          ByVal priceList() As Decimal, ByVal saleDate As Date, ByVal note As String,
                                                          ByVal cashType As Integer, ByVal isFromTransaction As Boolean,
                                                          ByVal transactionID As Integer, ByVal transactionComputerID As Integer)
            Throw New NotImplementedException()
        End Sub

    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class ClassCashInOutData
    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class ClassCashInOut
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class CashInOut
    End Class

End Namespace
