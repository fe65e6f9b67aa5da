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

        ''' <summary>
        ''' Lets the staff choose a sent line of the bill and the amount to give back (frmReturnProduct),
        ''' then writes the return as a new line of the same product with the negative amount, linked
        ''' to the line it returns (OrderReturnProductLinkTemp) and not yet sent, so the next submit
        ''' tells the kitchen; then reloads the bill. Only sent lines (status 1 or 5) of ordinary
        ''' products, less what was returned of them already, can be returned.
        ''' </summary>
        Public Function ReturnProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal authorizeStaffID As Integer, ByRef resultText As String) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, " & _
                                                "od.Amount + Coalesce((Select Sum(r.Amount) From OrderReturnProductLinkTemp rl Join OrderDetailFront r " & _
                                                "On r.TransactionID = rl.TransactionID AND r.ComputerID = rl.ComputerID AND r.OrderDetailID = rl.OrderDetailID " & _
                                                "Where rl.TransactionID = od.TransactionID AND rl.ComputerID = od.ComputerID AND rl.ReturnFromOrderDetailID = od.OrderDetailID " & _
                                                "AND r.OrderStatusID Not In (3, 4)), 0) As ReturnableAmount " & _
                                                "From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID In (1, 5) AND od.Amount > 0 " & _
                                                "AND od.ProductSetType Not In (14, 15, 16) Order By od.OrderDetailID", transDetail.TransactionID, transDetail.ComputerID)
            For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                If CDec(dt.Rows(i)("ReturnableAmount")) <= 0 Then dt.Rows.RemoveAt(i)
            Next
            If dt.Rows.Count = 0 Then
                resultText = "There is no sent product to return."
                Return False
            End If
            Dim returnOrderID As Integer
            Dim returnAmount As Decimal
            Using dlg As New frmReturnProduct(dt)
                If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.ReturnAmount <= 0 Then
                    resultText = ""
                    Return False
                End If
                returnOrderID = dlg.SelectedOrderID
                returnAmount = dlg.ReturnAmount
            End Using
            Dim newOrderID As Integer = CInt(StubSql.Query(_conn, "Select Coalesce(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                           transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, OtherFoodName, ProductSetType, Amount, Price, RetailPrice, " & _
                            "OrderStatusID, SaleMode, OrderTableID, PrinterID, VATType, HasServiceCharge, OrderStaffID, OrderComputerID) " & _
                            "Select @p0, TransactionID, ComputerID, ProductID, OtherFoodName, ProductSetType, -@p3, Price, RetailPrice, 2, SaleMode, OrderTableID, PrinterID, " & _
                            "VATType, HasServiceCharge, @p4, @p5 From OrderDetailFront Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p6", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, returnAmount, authorizeStaffID, FrontUtil.clsUtilData.POSComputerID, returnOrderID)
            StubSql.Execute(_conn, "Insert Into OrderReturnProductLinkTemp(OrderDetailID, TransactionID, ComputerID, ReturnFromOrderDetailID) Values(@p0, @p1, @p2, @p3)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, returnOrderID)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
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

        ' A comment is an order line of its own (the comment product, ProductSetType 14 or 15 for an
        ' order, 16 for the bill) tied by OrderCommentLinkFront to the line it is for
        ' (CommentForOrderID; 0 for a comment on the whole bill). The free text of a line is its
        ' OrderDetailFront.Comment.

        ''' <summary>
        ''' Adds each comment of the list as a new comment line of the order and, when commentText is
        ''' given, sets it as the order's note; then reloads the bill. A comment without an amount
        ''' takes the amount of the order it is for.
        ''' </summary>
        Public Function AddCommentToOrder(ByVal orderDetail As POSTypeClass.Data_OrderDetail, ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                          ByVal commentText As String, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Dim orderRow As DataTable = StubSql.Query(_conn, "Select Amount, SaleMode, OrderTableID, PrinterID From OrderDetailFront " & _
                                                      "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                      transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID)
            If orderRow.Rows.Count = 0 Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 1, "ไม่พบรายการที่ต้องการเพิ่ม comment")
                Return False
            End If
            Dim owner As DataRow = orderRow.Rows(0)
            If addCommentList IsNot Nothing Then
                For Each comment As POSTypeClass.Data_CommentForOrder In addCommentList
                    InsertCommentLine(transDetail, orderDetail.iOrderID, comment, If(comment.fAddAmount <> 0, comment.fAddAmount, CDec(owner("Amount"))), _
                                      owner("SaleMode"), owner("OrderTableID"), owner("PrinterID"))
                Next
            End If
            If Not String.IsNullOrEmpty(commentText) Then
                StubSql.Execute(_conn, "Update OrderDetailFront Set Comment = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID, commentText)
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>Adds each comment of the list as a comment line of the whole bill, then reloads the bill.</summary>
        Public Function AddTransactionComment(ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            If addCommentList IsNot Nothing Then
                For Each comment As POSTypeClass.Data_CommentForOrder In addCommentList
                    InsertCommentLine(transDetail, 0, comment, If(comment.fAddAmount <> 0, comment.fAddAmount, 1D), transDetail.SaleMode, transDetail.TableID, DBNull.Value)
                Next
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>The comments (not void or cancelled) on the order.</summary>
        Public Function GetCurrentCommentOrderList(ByVal orderID As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                   ByRef orderCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            orderCommentList = ListCommentLines(transDetail, orderID)
            resultText = ""
            Return True
        End Function

        ''' <summary>The comments (not void or cancelled) on the whole bill.</summary>
        Public Function GetCurrentCommentTransactionList(ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                         ByRef transactionCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            transactionCommentList = ListCommentLines(transDetail, 0)
            resultText = ""
            Return True
        End Function

        ''' <summary>Writes one comment line (next OrderDetailID of the bill) and its link to the order it is for.</summary>
        Private Sub InsertCommentLine(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal forOrderID As Integer,
                                      ByVal comment As POSTypeClass.Data_CommentForOrder, ByVal amount As Decimal,
                                      ByVal saleMode As Object, ByVal tableID As Object, ByVal printerID As Object)
            Dim newOrderID As Integer = CInt(StubSql.Query(_conn, "Select Coalesce(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                           transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            ' A new comment is not yet sent (status 2) unless the caller gives its status.
            Dim orderStatus As Integer = If(comment.iOrderStatus <> 0, comment.iOrderStatus, 2)
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductSetType, Amount, Price, RetailPrice, " & _
                            "OrderStatusID, SaleMode, OrderTableID, PrinterID, OrderStaffID, OrderComputerID) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p6, @p7, @p8, @p9, @p10, @p11, @p12)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, comment.iProductID, comment.iProductSetType, amount, comment.fCommentPrice, _
                            orderStatus, saleMode, tableID, printerID, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID)
            StubSql.Execute(_conn, "Insert Into OrderCommentLinkFront(OrderDetailID, TransactionID, ComputerID, CommentForOrderID, Amount, ProductCode, ProductID, ProductSetType, ShopID) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, (Select ProductCode From Products Where ProductID = @p7), @p7, @p5, @p6)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, forOrderID, amount, comment.iProductSetType, _
                            FrontUtil.clsUtilData.POSShopID, comment.iProductID)
        End Sub

        Private Function ListCommentLines(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal forOrderID As Integer) As List(Of POSTypeClass.Data_CommentForOrder)
            Dim result As New List(Of POSTypeClass.Data_CommentForOrder)
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.ProductID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, od.Amount, od.Price, " & _
                                                "od.ProductSetType, od.OrderStatusID, Coalesce(p.RequireAddAmountForProduct, 0) As RequireAddAmountForProduct " & _
                                                "From OrderCommentLinkFront oc Join OrderDetailFront od On od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID " & _
                                                "AND od.OrderDetailID = oc.OrderDetailID Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where oc.TransactionID = @p0 AND oc.ComputerID = @p1 AND oc.CommentForOrderID = @p2 AND od.OrderStatusID Not In (@p3, @p4) " & _
                                                "Order By od.OrderDetailID", transDetail.TransactionID, transDetail.ComputerID, forOrderID, _
                                                CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            For Each row As DataRow In dt.Rows
                ' The comment type is not kept with the line, so it is left 0.
                result.Add(POSTypeClass.Data_CommentForOrder.NewCommentForOrderProduct(CInt(row("ProductID")), row("ProductName").ToString(), CDec(row("Amount")), _
                                                                                      CDec(row("Price")), CInt(row("ProductSetType")), 0, CInt(row("OrderStatusID")), _
                                                                                      CInt(row("RequireAddAmountForProduct"))))
            Next
            Return result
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

        ''' <summary>
        ''' Sends the bill's lines not yet sent (OrderStatusID 2 and 7, the unsubmitted statuses the
        ''' table list counts) to the kitchen: they become status 1 with the server time as
        ''' SubmitOrderDateTime, and, when printOrder is True, go to the kitchen printers (plain
        ''' stand-in: one log line). A bill with nothing to send is left as it is. Then reloads the bill.
        ''' </summary>
        Public Function SubmitAndPrintProduct(ByVal printOrder As Boolean, ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal isFromFinalize As Boolean,
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select OrderDetailID, PrinterID From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                                "AND OrderStatusID In (2, 7) Order By OrderDetailID", transDetail.TransactionID, transDetail.ComputerID)
            If dt.Rows.Count > 0 Then
                Dim submitTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(_dbUtil, _conn)
                Dim ids As New List(Of String)
                For Each row As DataRow In dt.Rows
                    StubSql.Execute(_conn, "Update OrderDetailFront Set OrderStatusID = @p3, SubmitOrderDateTime = @p4 " & _
                                    "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                    transDetail.TransactionID, transDetail.ComputerID, row("OrderDetailID"), CInt(POSTypeClass.OrderStatus.SendToKitchen), submitTime)
                    ids.Add(row("OrderDetailID").ToString())
                Next
                If printOrder Then
                    StandInLog.Write("POSManageOrderModule.SubmitAndPrintProduct (kitchen print)", "TransactionID=" & transDetail.TransactionID, _
                                     "ComputerID=" & transDetail.ComputerID, "OrderDetailIDs=" & String.Join(",", ids), _
                                     "StaffID=" & If(staffData Is Nothing, 0, staffData.iStaffID))
                End If
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>Prints the bill's sent lines (status 1) to the kitchen again: plain stand-in, one log line.</summary>
        Public Sub ReprintOrder(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal reasonText As String, ByVal authorizeStaffID As Integer)
            Dim dt As DataTable = StubSql.Query(_conn, "Select OrderDetailID From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                                "AND OrderStatusID = @p2 Order By OrderDetailID", transDetail.TransactionID, transDetail.ComputerID, _
                                                CInt(POSTypeClass.OrderStatus.SendToKitchen))
            Dim ids As New List(Of String)
            For Each row As DataRow In dt.Rows
                ids.Add(row("OrderDetailID").ToString())
            Next
            StandInLog.Write("POSManageOrderModule.ReprintOrder (kitchen print)", "TransactionID=" & transDetail.TransactionID, _
                             "ComputerID=" & transDetail.ComputerID, "OrderDetailIDs=" & String.Join(",", ids), _
                             "AuthorizeStaffID=" & authorizeStaffID, "Reason=" & reasonText)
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

    ''' <summary>
    ''' The return dialog of ReturnProduct: the returnable lines (lstOrder), the amount to return
    ''' (nudAmount, up to what is left of the chosen line), btnOK and btnCancel.
    ''' </summary>
    Friend Class frmReturnProduct
        Inherits Form

        Friend WithEvents lstOrder As ListBox
        Friend WithEvents nudAmount As NumericUpDown
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _orders As DataTable

        Public Sub New(ByVal returnableOrders As DataTable)
            _orders = returnableOrders
            Me.Name = "frmReturnProduct"
            Me.Text = "Return product"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 300)
            lstOrder = New ListBox() With {.Name = "lstOrder", .Location = New Point(12, 12), .Size = New Size(396, 200)}
            For Each row As DataRow In _orders.Rows
                lstOrder.Items.Add(row("ProductName").ToString() & " x " & CDec(row("ReturnableAmount")).ToString("0.##"))
            Next
            nudAmount = New NumericUpDown() With {.Name = "nudAmount", .Location = New Point(12, 222), .Size = New Size(120, 24), .DecimalPlaces = 2, .Minimum = 0, .Maximum = 0}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(222, 256), .Size = New Size(90, 32)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(318, 256), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {lstOrder, nudAmount, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Private Sub lstOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstOrder.SelectedIndexChanged
            nudAmount.Maximum = If(lstOrder.SelectedIndex < 0, 0D, CDec(_orders.Rows(lstOrder.SelectedIndex)("ReturnableAmount")))
            nudAmount.Value = nudAmount.Maximum
        End Sub

        Public ReadOnly Property SelectedOrderID As Integer
            Get
                Return If(lstOrder.SelectedIndex < 0, 0, CInt(_orders.Rows(lstOrder.SelectedIndex)("OrderDetailID")))
            End Get
        End Property

        Public ReadOnly Property ReturnAmount As Decimal
            Get
                Return If(lstOrder.SelectedIndex < 0, 0D, nudAmount.Value)
            End Get
        End Property

    End Class

End Namespace
