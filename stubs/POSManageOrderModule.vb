' Stand-in for the maker's POSManageOrderModule library: the order service of an open transaction
' (add, edit and delete order rows, comments, sale mode, seat and group, discounts, totals),
' rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace POSManageOrderModule

    ''' <summary>
    ''' Order service held by ClassGlobalVariable.clsManageOrder; built on the caller's CDBUtil and
    ''' open connection.
    ''' </summary>
    Public Class POSManageOrderModule

        ''' <summary>How a product may be added with a flexible amount or detail (MoveOrderModule,
        ''' frmMoveOrderToOtherTable). 0 is left for a product with no flexible add.</summary>
        Public Enum FlexibleAddProductType
            AddComanche = 1
            ExampleModifyForProduct = 2
        End Enum

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _isFromWebService As Boolean

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
            _dbUtil = dbUtil
            _conn = conn
            _isFromWebService = isFromWebService
        End Sub

#Region "Add order"

        Public Function AddNewProductProcess(ByVal splitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer,
                                             ByVal productSet As Integer, ByVal productID As Integer, ByVal productCode As String,
                                             ByVal productName As String, ByVal productName1 As String, ByVal vatType As Integer,
                                             ByVal amount As Decimal, ByVal durationTime As Integer, ByVal hasServiceCharge As Integer,
                                             ByVal printerID As String, ByVal isOutOfStock As Integer,
                                             ByVal productExpire As POSTypeClass.ProductEnableExpireForAdd_Data, ByVal isCheckProduct As Boolean,
                                             ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function AddOtherProductInTransaction(ByVal splitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer,
                                                     ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GARLARIA_AddInvoiceOrder(ByVal productID As Integer, ByVal productCode As String, ByVal productName As String,
                                                 ByVal productName1 As String, ByVal vatType As Integer, ByVal amount As Decimal,
                                                 ByVal price As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                 ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function Deposit_AddDepositProductOrder(ByVal amount As Decimal, ByVal depositPrice As Decimal,
                                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function Deposit_AddOrUpdateDepositToProductOrder(ByVal orderID As Integer, ByVal amount As Decimal, ByVal depositPrice As Decimal,
                                                                 ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function CloneOrderFromOtherTransaction(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal isBackSale As Boolean,
                                                       ByVal staffID As Integer, ByVal currentDateTime As String,
                                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function CopyOrderToNewOrderDetailFront(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal orderID As Integer,
                                                       ByVal fromTableID As Integer, ByVal toTransactionID As Integer, ByVal toComputerID As Integer,
                                                       ByVal toTableID As Integer, ByVal productID As Integer, ByVal productSet As Integer,
                                                       ByVal amount As Decimal, ByVal staffID As Integer, ByVal computerID As Integer,
                                                       ByVal moveDateTime As Date, ByVal saleDate As Date, ByVal functionID As Integer,
                                                       ByVal reasonText As String, ByVal isForSplitTransaction As Boolean,
                                                       ByVal fromSplitName As String, ByVal toSplitName As String,
                                                       ByRef newOrderIDList As String, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

#End Region

#Region "Edit and delete order"

        Public Function EditOrderDetail(ByVal editOrderID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function EditOrderAmount(ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function EditAmountOrDetailOfFlexibleProduct(ByVal editOrderID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetFlexibleAddProductType(ByVal productID As Integer) As FlexibleAddProductType
            Throw New NotImplementedException()
        End Function

        Public Function UpdateAmountOfFlexibleProductWhenMoveOrder(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer,
                                                                   ByVal orderDetail As POSTypeClass.Data_OrderDetail, ByVal fromTableID As Integer,
                                                                   ByVal saleDate As Date, ByVal moveAmount As Decimal, ByVal staffID As Integer,
                                                                   ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                 ByVal authorizeStaffID As Integer, ByVal deleteReason As POSTypeClass.Data_POSAuthorize,
                                                 ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteAmount As Decimal,
                                                           ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                           ByVal authorizeStaffID As Integer, ByVal deleteReason As POSTypeClass.Data_POSAuthorize,
                                                           ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function DeleteAllFastFoodAndRetailOrder(ByVal isClearTransaction As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                        ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function DeleteAllFastFoodAndRetailOrder(ByVal isClearTransaction As Boolean, ByVal isVoidOrder As Boolean, ByVal deleteStaffID As Integer,
                                                        ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function ReturnProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal authorizeStaffID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function ChangeOrderSaleModeInTransaction(ByVal changeOrderID() As Integer, ByVal changeToSaleMode As Integer,
                                                         ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function SetSeatNoToOrderDetail(ByVal seatID As Integer, ByVal forOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                               ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function SetOrderGroupNoToOrderDetail(ByVal orderGroupNo As Integer, ByVal forOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                     ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub SetSeatAndOrderGroupNameInOrderDataTable(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal dtOrder As DataTable)
            Throw New NotImplementedException()
        End Sub

        Public Function GetDisplayProductNameFromOrderDataTable(ByVal orderRow As DataRow) As String
            Throw New NotImplementedException()
        End Function

#End Region

#Region "Comments"

        Public Function AddCommentToOrder(ByVal orderDetail As POSTypeClass.Data_OrderDetail, ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                          ByVal commentText As String, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function AddTransactionComment(ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetCurrentCommentOrderList(ByVal orderID As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                   ByRef orderCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetCurrentCommentTransactionList(ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                         ByRef transactionCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

#End Region

#Region "Totals, discounts and promotions"

        Public Sub RefreshTransactionDiscountDetailAndSummary(ByVal isRefreshOrder As Boolean, ByVal isRecalculateDiscount As Boolean,
                                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub RefreshTransactionOrderAndDiscountDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            ' Reloads the bill's order rows and totals them; void and cancelled rows are listed but not counted.
            transDetail.OrderList = New List(Of POSTypeClass.Data_OrderDetail)()
            transDetail.TransactionSummary = New POSTypeClass.Data_TransactionSummary()
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, od.ProductSetType, od.Amount, od.Price, " & _
                                                "od.RetailPrice, od.Comment, p.ProductCode, p.ProductName From OrderDetailFront od " & _
                                                "Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 Order By od.OrderDetailID", _
                                                transDetail.TransactionID, transDetail.ComputerID)
            For Each row As DataRow In dt.Rows
                Dim order As New POSTypeClass.Data_OrderDetail()
                order.iOrderID = CInt(row("OrderDetailID"))
                order.iProductID = CInt(row("ProductID"))
                order.szProductCode = row("ProductCode").ToString()
                order.szProductName = row("ProductName").ToString()
                order.iOrderStatus = CInt(row("OrderStatusID"))
                order.iProductSetType = CInt(row("ProductSetType"))
                order.fAmount = CDec(row("Amount"))
                order.fPricePerUnit = CDec(row("Price"))
                order.fRetailPricePerUnit = CDec(row("RetailPrice"))
                order.fTotalPrice = order.fAmount * order.fPricePerUnit
                order.szOrderComment = row("Comment").ToString()
                transDetail.OrderList.Add(order)
                If order.iOrderStatus <> POSTypeClass.OrderStatus.Void And order.iOrderStatus <> POSTypeClass.OrderStatus.Cancel Then
                    transDetail.TransactionSummary.fTotalProductAmount += order.fAmount
                    transDetail.TransactionSummary.fSubTotalPrice += order.fTotalPrice
                End If
            Next
            transDetail.TransactionSummary.fGrandTotalPrice = transDetail.TransactionSummary.fSubTotalPrice
        End Sub

        Public Function RefreshDepositTransactionOrder(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal splitNo As Integer,
                                                       ByRef orderList As List(Of POSTypeClass.Data_OrderDetail)) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetDisplaySummaryPriceList(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal isFullList As Boolean) As List(Of POSTypeClass.Data_DisplayColumnAndValue)
            Throw New NotImplementedException()
        End Function

        Public Sub CheckAndReCreateOrderDetailPriceCalculateTemp(ByVal transDetail As POSTypeClass.Data_TransactionDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub ReCreateOrderDetailPriceCalculateTemp(ByVal transactionID As Integer, ByVal computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub CheckAndReInsertMissingOrderDiscountDetailData()
            Throw New NotImplementedException()
        End Sub

        Public Sub ReCheckBonusProductListInOrderDetail(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal saleDate As Date)
            Throw New NotImplementedException()
        End Sub

        Public Function Discount_ConvertNPromotionOrderToBonusProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal isConvert As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub SCDDiscount_CheckTransactionForSCDDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            Throw New NotImplementedException()
        End Sub

        Public Function DiscountDialog(ByVal discountType As POSTypeClass.DiscountType, ByVal priceGroupID As Integer,
                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function FastDiscountDialog(ByVal priceGroupID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function ManageTransactionDiscount(ByVal priceGroupID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetFastDiscountButtonAndAppliedPromotionForWebService(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                              ByRef discountButtonList As List(Of POSTypeClass.Data_DiscountButtonForMobilePOS),
                                                                              ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function AppliedDiscountForTransactionSummaryForWebService(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal promotionID() As Integer,
                                                                          ByVal referenceNo() As String, ByVal isClearPromotionAfterApplied As Boolean,
                                                                          ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetMemberPromotionPriceGroupID(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberGroupID As Integer, ByVal saleDate As Date) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function GetMemberPromotionPriceGroupID(ByVal currentDateTime As Date, ByVal memberGroupID As Integer, ByVal saleDate As Date) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function ListCurrentMemberPromotion(ByVal memberGroupID As Integer, ByRef memberPromoList As List(Of POSTypeClass.Data_PromotionInfo), ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub ResetMemberDiscount(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub CheckAndResetPromotionPackageCurrentMemberAndReCalculateDiscount(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberID As Integer)
            Throw New NotImplementedException()
        End Sub

#End Region

#Region "Other income and other receipt"

        Public Function OtherIncome_AddOtherIncomeForPayment(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function OtherIncome_AddEditManualOtherIncome(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef hasUpdateData As Boolean, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function OtherIncome_AddOrUpdateOtherIncomeFromList(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                                   ByVal addOtherIncomeList As List(Of POSTypeClass.Data_AddEditOtherIncome),
                                                                   ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function OtherReceipt_ResetExcludeVATAndServiceCharge(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal skipCalculate As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

#End Region

#Region "Buffet"

        Public Function Buffet_SetEndTimeAndCalculateExtentFee(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal buffetTime As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub Buffet_ManageOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Function Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay(ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByVal transactionID As Integer, ByVal computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            Throw New NotImplementedException()
        End Sub

#End Region

#Region "Submit, print and kitchen"

        Public Function SubmitAndPrintProduct(ByVal printOrder As Boolean, ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal isFromFinalize As Boolean,
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub ReprintOrder(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal reasonText As String, ByVal authorizeStaffID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub PrintChangeOrder(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer,
                                    ByVal functionID As Integer, ByVal orderIDList As String, ByVal staffID As Integer, ByVal staffCode As String,
                                    ByVal staffFirstName As String, ByVal staffLastName As String, ByVal reasonText As String, ByRef resultText As String)
            Throw New NotImplementedException()
        End Sub

        Public Function GetNumberOfPrintNoInPrintJobOrder(ByVal groupOfOrderFromComputerID As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function RedirectPrinter_SetKDSToTemporaryPrinter(ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function RedirectPrinter_ClearKDSTemporaryPrinter(ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function RedirectPrinter_IsKDSRedirectToPrinter(ByRef redirectToPrinter As POSTypeClass.Data_RedirectPrinterTo) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function RedirectPrinter_GetLastKDSRedirectToPrinterID() As Integer
            Throw New NotImplementedException()
        End Function

        Public Sub InsertKDSRefreshDataForDisplayQueueAndSendMessage(ByVal transactionID As Integer, ByVal computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Function GetTransactionOrderAndProcessList(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal isClosed As Boolean,
                                                          ByVal tableID As Integer, ByVal isListAllProcessDataInThisTable As Boolean,
                                                          ByRef orderAndProcessList As List(Of POSTypeClass.Data_OrderAndProcessDetail)) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function GetCurrentNoProcessOrderForTableBarCodeID(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                  ByVal tableBarCodeID As Integer, ByVal isOnlyNotProcess As Boolean) As Integer
            Throw New NotImplementedException()
        End Function

#End Region

#Region "Product search"

        Public Function SearchProductBarCode(ByVal searchBarCode As String, ByVal saleMode As Integer, ByVal displayPrice As Boolean,
                                             ByRef searchProductList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function SearchProductFromCodeAndName(ByVal searchWord As String, ByVal saleMode As Integer,
                                                     ByRef searchProductList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

#End Region

    End Class

End Namespace
