' Stand-in for the maker's POSReprintAndVoidModule library: reprint and void of paid
' transactions and deposits, cloning a closed receipt into a new sale, and the paid-order
' listings, rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace POSReprintAndVoidModule

    ''' <summary>
    ''' Reprint/void service; src/ creates one per call on the shared CDBUtil and connection.
    ''' </summary>
    Public Class POSReprintAndVoid

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub ReprintTransaction(ByVal authorizeData As POSTypeClass.Data_POSAuthorize)
            Throw New NotImplementedException()
        End Sub

        Public Sub VoidTransaction(ByVal authorizeData As POSTypeClass.Data_POSAuthorize)
            Throw New NotImplementedException()
        End Sub

        Public Sub VoidDepositTransaction(ByVal voidDeposit As POSTypeClass.Data_DepositTransactionDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub ReprintDepositTransaction(ByVal reprintDeposit As POSTypeClass.Data_DepositTransactionDetail)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Lets staff pick a closed receipt and creates the new transaction that will take
        ''' its orders; newTransactionID comes back 0 when nothing was picked.</summary>
        Public Sub CloneTransaction(ByVal saleMode As Integer, ByVal staffAuthorize As POSTypeClass.Data_POSAuthorize,
                                    ByRef newTransactionID As Integer, ByRef newComputerID As Integer,
                                    ByRef saleOrderList As String, ByRef isBackSale As Boolean)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Lets staff pick a closed receipt whose products are changed; oldTransactionID
        ''' comes back 0 when nothing was picked.</summary>
        Public Sub ChangeProductFromCloseTransaction(ByVal staffAuthorize As POSTypeClass.Data_POSAuthorize,
                                                     ByRef oldTransactionID As Integer, ByRef oldComputerID As Integer,
                                                     ByRef orderList As String)
            Throw New NotImplementedException()
        End Sub

        Public Function RetrievePaymentDetailToPaidOrderDetailList(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                   ByVal isIncludePayment As Boolean) As List(Of POSTypeClass.Data_PaidOrderDetail)
            Throw New NotImplementedException()
        End Function

        Public Function DisplayPaidOrderDetailList(ByVal transactionID As Integer, ByVal computerID As Integer) As List(Of POSTypeClass.Data_PaidOrderDetail)
            Throw New NotImplementedException()
        End Function

        Public Function SearchTransactionListFromCustomerID(ByVal customerID As Integer, ByVal noOfRowForDisplay As Integer) As List(Of POSTypeClass.Data_PaidTransactionDetail)
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSReprintVoidFunction
    End Class

    ''' <summary>Imported by src/POSMainManageTransaction.2.vb; nothing of it is called.</summary>
    Public Class POSReprintAndVoidTransactionModule
    End Class

End Namespace
