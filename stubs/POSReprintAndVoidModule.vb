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

        ''' <summary>
        ''' The lines of a bill as shown once paid: its orders that were not voided or cancelled, then its
        ''' payments (PayDetailFront), each a Data_PaidOrderDetail.
        ''' </summary>
        Public Function DisplayPaidOrderDetailList(ByVal transactionID As Integer, ByVal computerID As Integer) As List(Of POSTypeClass.Data_PaidOrderDetail)
            Dim result As New List(Of POSTypeClass.Data_PaidOrderDetail)
            Dim orders As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, od.ProductID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, od.Amount, od.Price " & _
                                                    "From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID " & _
                                                    "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID Not In (@p2, @p3) Order By od.OrderDetailID", _
                                                    transactionID, computerID, CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            For Each row As DataRow In orders.Rows
                result.Add(New POSTypeClass.Data_PaidOrderDetail With {.iOrderDetailID = CInt(row("OrderDetailID")), .iProductID = CInt(row("ProductID")), _
                           .szProductName = row("ProductName").ToString(), .fAmount = CDec(row("Amount")), .fTotalPrice = CDec(row("Amount")) * CDec(row("Price"))})
            Next
            Dim payments As DataTable = StubSql.Query(_conn, "Select PayTypeID, PayPrice From PayDetailFront Where TransactionID = @p0 AND ComputerID = @p1 Order By PayDetailID", _
                                                      transactionID, computerID)
            For Each row As DataRow In payments.Rows
                result.Add(New POSTypeClass.Data_PaidOrderDetail With {.bIsPayment = True, .iPayTypeID = CInt(row("PayTypeID")), .fPayPrice = CDec(row("PayPrice"))})
            Next
            Return result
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
