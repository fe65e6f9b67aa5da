' Stand-in for the maker's TransferTransAndGenSaleDoc library: moves closed transactions and
' their order-process, KDS, e-voucher and delivery rows from the front tables to the real
' tables, rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace TransferTransAndGenSaleDoc

    Public Class POSTransferTransactionAndGenerateSaleDocument

        ''' <summary>Moves one closed transaction from the front tables to the real tables.
        ''' updateDateTime is a MySQL date-time string.</summary>
        Public Shared Function TransferTransactionFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                       ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                       ByVal programPropertyList As DataTable, ByVal mainProperty As DataRow,
                                                                       ByVal shopProperty As DataRow, ByVal computerProperty As DataRow,
                                                                       ByVal isFromBackOffice As Boolean, ByVal staffID As Integer,
                                                                       ByVal transferComputerID As Integer, ByVal useLockTableFunction As Boolean,
                                                                       ByVal updateDateTime As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Sub TransferNormalTranactionToDepositTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                 ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                                 ByVal computerID As Integer, ByVal updateDateTime As String, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub TransferDeliveryTransferOutFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                          ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                                          ByVal computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub TransferOrderProcessFromOneDayFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                             ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                             ByVal shopID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub TransferKDSOrderProcessHeaderAndDetailFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                                     ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                                     ByVal shopID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub TransferEVoucherUseInfoFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                      ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                      ByVal shopID As Integer)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
