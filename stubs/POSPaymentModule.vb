' Stand-in for the maker's POSPaymentModule library: records the payment of what a transaction
' owes and closes it (payment dialog, fast and specific pay types, prepaid, finalize), rebuilt
' from its callers in src/. Only the members src/ calls are declared.
Namespace POSPaymentModule

    ''' <summary>
    ''' Payment service held by ClassGlobalVariable.clsPayment; built on the caller's CDBUtil and
    ''' open connection.
    ''' </summary>
    Public Class POSPayment

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _isFromWebService As Boolean

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
            _dbUtil = dbUtil
            _conn = conn
            _isFromWebService = isFromWebService
        End Sub

        ''' <summary>Payment dialog. Fills the payment list, the paying staff, and the receipt
        ''' options that FinalizeBill takes next (print receipt, number of internet-account slips).</summary>
        Public Function PayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                       ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                       ByRef paidStaffID As Integer, ByRef isPrintReceipt As Boolean,
                                       ByRef noPrintInternetAccount As Integer, ByRef payComplete As Boolean,
                                       ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function StockOnlyPayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                ByRef paidStaffID As Integer, ByRef isPrintReceipt As Boolean,
                                                ByRef noPrintInternetAccount As Integer, ByRef payComplete As Boolean,
                                                ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function FastPaymentBySpecificPayment(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal payTypeID As Integer,
                                                     ByVal payTypeData As POSTypeClass.PaymentDetail_Data,
                                                     ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                     ByRef isPrintReceipt As Boolean, ByRef noPrintInternetAccount As Integer,
                                                     ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function FastPayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal cashPaymentAmount As Decimal,
                                           ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                           ByRef isPrintReceipt As Boolean, ByRef noPrintInternetAccount As Integer,
                                           ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function PayByPreapaidTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberID As Integer,
                                                 ByVal payOption As Boolean, ByRef prepaidPreviousAmount As Decimal,
                                                 ByRef prepaidCurrentAmount As Decimal,
                                                 ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                 ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function FinalizeTransaction(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal closeSessionID As Integer,
                                            ByVal cashierComputerID As Integer, ByVal payFromComputerID As Integer, ByVal paidStaffID As Integer,
                                            ByVal paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                            ByRef payResult As POSTypeClass.Data_PaymentResult, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub InsertOrderDiscountDetailForPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Function OrderWebAPI_CalculateAllDataForCloseTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class Payment
    End Class

End Namespace
