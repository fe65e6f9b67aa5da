' Runs transaction requests that arrive through the web service: it adds orders by product code,
' reloads a transaction with its table data, lists discount buttons and order or process lines,
' applies promotions, and takes a one-step payment that also closes tables. State is shared
' through the global FrontUtil.clsUtilData settings and through clsVariable.clsManageOrder, which
' RefreshAllFrontUtilForWebService rebuilds. Adding an order runs in this order: reload settings,
' validate codes, create or reuse a transaction, then add lines. The validation builds
' dtProductData and addCommentList, and AddOrderFromAddProductCodeList reads them by the same
' index as the request list. Payment runs in this order: resolve the cashier session, run checks,
' pay, finalize, close tables, then complete the transaction.
Imports POSPaymentModule.Payment
Imports POSPrintReceiptModule.ReceiptPrinting
Imports POSTypeClass.POSTypeClass
Imports POSSessionModule.POSSessionFunction
Imports POSInventoryStockCardModule.pRoMiSeInventoryStockCard
Imports FrontCenterObjectLib.ModWebSerView
Imports POSDBSQLFront.POSDBSQLFront
Imports pRoMiSeProgramProperty.pRoMiSeProgramProperty
Imports POSLinkToComanche.POSLinkToComanche
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSAuthorizeAndMessageModule
Imports POSCAsianFeature.POSCACFeature
Imports POSCashInOutModule.CashInOut
Imports POSExportDataToOtherSystem.POSExportDataToOtherSystem
Imports POSLinkToOtherSystem.POSLinkOtherSystemControl
Imports POSEVoucherModule.POSEVoucher
Imports FrontDisplayDevice.DeviceControl
Imports POSOrderProcessSQL.pRoMiSe
Imports POSRedeemPoint.POSRedeemPoint
Imports POSReprintAndVoidModule.POSReprintVoidFunction
Imports POSFullTaxInvoice.POSFullTaxInvoice
Imports POSFrontReport
Imports POSInventoryAtFront.POSInventoryAtFront
Imports POSInsertHotSpotAccount.POSInsertHotspotAccountControl
Imports POSOtherUtility.POSOtherUtility
Imports POSManagePTTFeature.POSPTTFeature
Imports POSCalculateGPOrderModule.POSCalcGPOrder
Imports POSBitSlot
Imports POSAfterEndDay.POSAfterEndDayModule
Imports POSCalculateTransactionTime.POSCalculateTime
Imports POSPickTransSyncData.PickTransSyncData
Module ManageTransactionForWebServiceModule

    ''' <summary>
    ''' Loads the main, computer and payment, shop and VAT, and staff settings for the requested
    ''' shop, computer and staff into the shared FrontUtil.clsUtilData. It then sets the current
    ''' date to saleDate, so every later step in AddOrderToTransaction reads the settings for this
    ''' request and not those of a previous call.
    ''' </summary>
    Private Sub RefreshAllFrontUtilForWebService(ByVal clsVariable As ClassGlobalVariable, ByVal shopID As Integer, ByVal comID As Integer, ByVal staffID As Integer, ByVal saleDate As Date)
        FrontUtil.clsUtilData.SetPOSMainProperty(clsVariable.POSDBUtil, clsVariable.POSConn)
        FrontUtil.clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(clsVariable.POSDBUtil, clsVariable.POSConn, comID, staffID)
        FrontUtil.clsUtilData.SetShopPropertyAndOperateTimeVAT(clsVariable.POSDBUtil, clsVariable.POSConn, shopID, comID)
        FrontUtil.clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffID)
        FrontUtil.clsUtilData.POSCurrentDate = saleDate

        ' The order manager is rebuilt after the settings reload, so any state held by an earlier
        ' instance is dropped and the new one starts from the refreshed settings.
        clsVariable.clsManageOrder = New POSManageOrderModule.POSManageOrderModule(clsVariable.POSDBUtil, clsVariable.POSConn, True)
    End Sub

    ''' <summary>
    ''' Runs a full add-order request: refresh the settings, validate every product and comment
    ''' code, resolve the member, get or create the transaction, then add the lines. A validation
    ''' failure returns before any transaction is touched. A failure while adding lines leaves the
    ''' transaction already created or fetched, with resultText prefixed by the step name.
    ''' </summary>
    Friend Function AddOrderToTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal shopID As Integer, ByVal comID As Integer, ByVal tableID As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal staffID As Integer, ByVal noOfCustomer As Integer, ByVal memberCode As String, ByVal customerName As String, ByVal saleDate As Date, ByVal saleMode As Integer, ByVal addOrderFromProductCodeList As List(Of POSTypeClass.Data_AddProductCodeToTransaction), ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        RefreshAllFrontUtilForWebService(clsVariable, shopID, comID, staffID, saleDate)

        ' Allowed ProductSet values for this request. They match the default that
        ' CheckValidProductInAddOrderFromCodeList uses when it receives an empty array.
        Dim validProductType(2) As Integer
        validProductType(0) = 0
        validProductType(1) = 5
        validProductType(2) = 1
        Dim dtProductData As New DataTable
        ' Starts as an empty array; the check replaces it ByRef with one comment list per
        ' requested product.
        Dim addCommentList() As List(Of POSTypeClass.Data_CommentForOrder) = {}
        If CheckValidProductInAddOrderFromCodeList(clsVariable, validProductType, saleDate, addOrderFromProductCodeList, dtProductData, addCommentList, resultText) = False Then
            Return False
        End If

        ' memberID stays 0 when memberCode is empty or no member row matches, so an unknown member
        ' code does not fail the request; the transaction is then created with member 0.
        Dim memberID As Integer
        If memberCode <> "" Then
            Dim member As DataTable = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberCode)
            If member.Rows.Count <> 0 Then
                memberID = CInt(member.Rows(0)("MemberID"))
            End If
        End If
        ' A non-zero tableID reuses or opens the table's transaction; tableID 0 always creates a
        ' new fast-food transaction. Both paths fill transDetail, which the add step needs.
        If tableID <> 0 Then
            If ManageTableModule.GetOrCreateNewTransactionFromTableID(clsVariable, tableID, saleMode, noOfCustomer, memberID, customerName, transDetail, resultText) = False Then
                Return False
            End If
        Else
            If TransactionModule.CreateNewTransactionForFastFood(clsVariable, noOfCustomer, customerName, memberID, saleMode, transDetail, resultText) = False Then
                Return False
            End If
        End If

        If AddOrderFromAddProductCodeList(clsVariable, seatID, orderGroupNo, addOrderFromProductCodeList, addCommentList, dtProductData, transDetail, resultText) = False Then
            resultText = "Error At AddOrderFromAddProductCodeList" & vbLf & resultText
            Return False
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Validates the whole request before anything is added. It loads all product rows in one query
    ''' and rejects the first code that is missing or whose ProductSet is not allowed. It then
    ''' resolves each product's comment codes into Data_CommentForOrder lists. On success,
    ''' addCommentList(i) belongs to addOrderList(i). On the first failure it returns False, and
    ''' resultText names the offending code.
    ''' </summary>
    Public Function CheckValidProductInAddOrderFromCodeList(ByVal clsVariable As ClassGlobalVariable, ByVal validProductType() As Integer, ByVal saleDate As Date, ByVal addOrderList As List(Of POSTypeClass.Data_AddProductCodeToTransaction), ByRef dtProductData As DataTable, ByRef addCommentList() As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
        Dim isIncludeFreeItem As Boolean
        ' Program property 52, read with default 0, decides whether free items are included when
        ' comments are listed; only the value 1 includes them.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 52, 0) = 1 Then
            isIncludeFreeItem = True
        Else
            isIncludeFreeItem = False
        End If

        ' An empty array is replaced by {0, 5, 1}. The ReDim reassigns only this ByVal parameter,
        ' not the caller's variable.
        If validProductType.Length = 0 Then
            ReDim validProductType(2)
            validProductType(0) = 0
            validProductType(1) = 5
            validProductType(2) = 1
        End If

        ' An empty request succeeds with an empty DataTable and leaves addCommentList as the
        ' caller passed it. The add step then loops zero times and only refreshes the summary.
        If addOrderList.Count = 0 Then
            dtProductData = New DataTable
            Return True
        End If

        ' Declared with upper bound -1, so it starts empty and grows by one slot per request item.
        ' Duplicate codes are passed to the query as they are.
        Dim productCodeList(-1) As String
        For Each objAddProduct As POSTypeClass.Data_AddProductCodeToTransaction In addOrderList
            ReDim Preserve productCodeList(productCodeList.Length)
            productCodeList(productCodeList.Length - 1) = objAddProduct.szProductCode
        Next
        dtProductData = POSDBSQLFront.POSProductSQL.GetGroupOfProductDetailByCode(clsVariable.POSDBUtil, clsVariable.POSConn, productCodeList)

        For i As Integer = 0 To addOrderList.Count - 1
            Dim objAddProduct As POSTypeClass.Data_AddProductCodeToTransaction = addOrderList.Item(i)
            ' The code is escaped with ReplaceSuitableStringForSQL before it goes into the
            ' DataTable filter, and only the first matching row is checked.
            Dim row() As DataRow = dtProductData.Select("ProductCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(objAddProduct.szProductCode) & "'")
            If row.Length = 0 Then
                resultText = "ProductCode = " & objAddProduct.szProductCode & " does not exist."
                Return False
            Else
                Dim isValidProductTypeForAdding As Boolean = False
                For j As Integer = 0 To validProductType.Length - 1
                    ' Example with the default {0, 5, 1}: a row with ProductSet 5 matches the
                    ' second entry and passes, while a row with ProductSet 2 matches none and
                    ' fails the whole request.
                    If row(0)("ProductSet") = validProductType(j) Then
                        isValidProductTypeForAdding = True
                        Exit For
                    End If
                Next
                If isValidProductTypeForAdding = False Then
                    resultText = "Invalid ProductType For Adding For ProductCode = " & objAddProduct.szProductCode
                    Return False
                End If
            End If
        Next

        ' Sized to the request count so indexes line up with addOrderList. Every slot gets a list,
        ' even an empty one, so AddOrderFromAddProductCodeList can read Count without a null
        ' check.
        ReDim addCommentList(addOrderList.Count - 1)
        For i As Integer = 0 To addOrderList.Count - 1
            addCommentList(i) = New List(Of POSTypeClass.Data_CommentForOrder)

            Dim objAddProduct As POSTypeClass.Data_AddProductCodeToTransaction = addOrderList.Item(i)
            If objAddProduct.CommentList.Count > 0 Then
                ' Valid comments are fetched per product for saleDate, so a comment code accepted
                ' for one product can still be rejected for another.
                Dim dtAllValidComment As DataTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, -1, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(saleDate), isIncludeFreeItem, objAddProduct.szProductCode, False)
                For Each objAddComment As POSTypeClass.Data_AddCommentCodeToTransaction In objAddProduct.CommentList
                    Dim row() As DataRow = dtAllValidComment.Select("ProductCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(objAddComment.szCommentCode) & "'")
                    If row.Length > 0 Then
                        Dim commentSetType As Object = row(0)("ProductSet")
                        Dim commentPrice As Decimal = 0
                        ' Only ProductSet 15 comments carry a price, taken from ProductPrice when
                        ' it is not null. For example, set 15 with price 20 gives 20, set 15 with
                        ' a null price gives 0, and any other set gives 0 whatever its price.
                        If commentSetType = 15 Then
                            If IsDBNull(row(0)("ProductPrice")) = False Then
                                commentPrice = CDec(row(0)("ProductPrice"))
                            Else
                                commentPrice = 0
                            End If
                        Else
                            commentPrice = 0
                        End If
                        addCommentList(i).Add(POSTypeClass.Data_CommentForOrder.NewCommentForOrderProduct(CInt(row(0)("ProductID")), CStr(row(0)("ProductName")), objAddComment.iAddAmount, commentPrice, CInt(row(0)("ProductSet")), 1, 2, CInt(row(0)("RequireAddAmountForProduct"))))
                    Else
                        ' An unknown comment code fails the whole request before any order line is
                        ' added.
                        resultText = "CommentCode = " & objAddComment.szCommentCode & " does not exist."
                        Return False
                    End If
                Next
            End If
        Next

        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' For each request item, adds one order line through clsManageOrder using the product row from
    ''' dtProductData and the item's fAddAmount. It then attaches that item's comment list to a
    ''' matching order line. After the loop, it recalculates discounts and the summary once.
    ''' </summary>
    Public Function AddOrderFromAddProductCodeList(ByVal clsVariable As ClassGlobalVariable, ByVal addSeatID As Integer, ByVal addOrderGroupNo As Integer, ByVal addOrderList As List(Of POSTypeClass.Data_AddProductCodeToTransaction), ByVal addCommentList() As List(Of POSTypeClass.Data_CommentForOrder), ByVal dtProductData As DataTable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' Products missing from dtProductData are skipped without an error, because
        ' CheckValidProductInAddOrderFromCodeList rejects them beforehand. The first
        ' AddNewProductProcess or AddCommentToOrder failure stops the loop, and items added
        ' before it stay in transDetail.
        For i As Integer = 0 To addOrderList.Count - 1
            Dim objAddProduct As POSTypeClass.Data_AddProductCodeToTransaction = addOrderList.Item(i)
            Dim row() As DataRow = dtProductData.Select("ProductCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(objAddProduct.szProductCode) & "'")
            If row.Length <> 0 Then
                ' The enable and expire data is built from the row before ProductSet is rewritten
                ' below.
                Dim newEnableProductObj As POSTypeClass.ProductEnableExpireForAdd_Data = POSTypeClass.ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(row(0))

                ' ProductSet 5 is rewritten to 0 in the DataTable row itself, so the order is
                ' added as set 0. A repeated code in the same request finds the row already
                ' rewritten.
                If row(0)("ProductSet") = 5 Then
                    row(0)("ProductSet") = 0
                End If
                ' A null secondary name is filled from ProductName, because CStr on DBNull throws
                ' InvalidCastException in the call below.
                If IsDBNull(row(0)("ProductName1")) Then
                    row(0)("ProductName1") = row(0)("ProductName")
                End If
                If clsVariable.clsManageOrder.AddNewProductProcess(0, addSeatID, addOrderGroupNo, 1, CInt(row(0)("ProductSet")), CInt(row(0)("ProductID")), CStr(row(0)("ProductCode")), CStr(row(0)("ProductName")), CStr(row(0)("ProductName1")), CInt(row(0)("VATType")), objAddProduct.fAddAmount, CInt(row(0)("DurationTime")), CInt(row(0)("HasServiceCharge")), CStr(row(0)("PrinterID")), CInt(row(0)("IsOutOfStock")), newEnableProductObj, False, transDetail, resultText) = False Then
                    Return False
                End If

                If addCommentList(i).Count > 0 Then
                    Dim isValidProductForAddComment As Boolean = False
                    ' The search runs over every line in transDetail.OrderList, including lines
                    ' that existed before this call, and takes the first line with the same
                    ' product code whose status allows comments. If no line qualifies, the
                    ' comments are dropped and the method still returns True.
                    For Each objOrder As POSTypeClass.Data_OrderDetail In transDetail.OrderList
                        If objOrder.szProductCode = objAddProduct.szProductCode Then
                            Select Case objOrder.iOrderStatus
                                Case 1
                                    ' For status 1, comments are blocked only when
                                    ' AllowEditPrintedOrder is 0 and PrintToKitchen is 1. For
                                    ' example, 0 and 0 allows them, and 0 and 1 blocks them.
                                    ' Statuses 2 and 6 always allow them, and any other status
                                    ' never does.
                                    If Not (FrontUtil.clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 0 And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1) Then
                                        isValidProductForAddComment = True
                                    End If
                                Case 2, 6
                                    isValidProductForAddComment = True
                            End Select

                            If isValidProductForAddComment Then
                                If clsVariable.clsManageOrder.AddCommentToOrder(objOrder, addCommentList(i), "", transDetail, resultText) = False Then
                                    Return False
                                End If
                                ' Stops after the first qualifying line, so each comment list is
                                ' attached once.
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' Runs only when every line was added; any failure above returns before discounts and the
        ' summary are recalculated.
        clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)

        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Reloads a transaction by table. It optionally recalculates discounts, deletes temporary
    ''' price rows for orders that no longer exist, and returns the table data. If the reload fails,
    ''' tableInfo is an empty detail and resultID keeps whatever RefreshTransactionDetail set.
    ''' </summary>
    Public Function WebService_RefreshTransactionDetail(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByVal isCalculateDiscount As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        If TransactionModule.RefreshTransactionDetail(clsVariable, tableID, transDetail, resultID, resultText) = False Then
            tableInfo = New POSTypeClass.Data_TableDetail
            Return False
        End If

        If isCalculateDiscount Then
            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)
        End If

        ' The temporary price cleanup runs whether or not discounts were recalculated, keyed on
        ' the transaction and its computer ID.
        POSTransactionSQL.DeleteOrderInPriceCalculateTempForOrderNotInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        ' Transactions without a table (TableID 0) get an empty table detail instead of a lookup.
        If transDetail.TableID <> 0 Then
            If ManageTableModule.GetTableDataFromTableID(clsVariable, transDetail.TableID, tableInfo, resultText) = False Then
                Return False
            End If
        Else
            tableInfo = New POSTypeClass.Data_TableDetail
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Same steps as the table overload, but the transaction is found by transaction ID and
    ''' computer ID. The two overloads differ in their parameter lists.
    ''' </summary>
    Public Function WebService_RefreshTransactionDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal isCalculateDiscount As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        If TransactionModule.RefreshTransactionDetail(clsVariable, transID, transComID, transDetail, resultID, resultText) = False Then
            tableInfo = New POSTypeClass.Data_TableDetail
            Return False
        End If

        If isCalculateDiscount Then
            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)
        End If

        POSTransactionSQL.DeleteOrderInPriceCalculateTempForOrderNotInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        If transDetail.TableID <> 0 Then
            If ManageTableModule.GetTableDataFromTableID(clsVariable, transDetail.TableID, tableInfo, resultText) = False Then
                Return False
            End If
        Else
            tableInfo = New POSTypeClass.Data_TableDetail
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Delegates to the order manager and maps the outcome to resultID 0 or 99; resultText is
    ''' written only by the delegate.
    ''' </summary>
    Public Function GetDiscountButtonListForMobileMPOS(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef discountButtonList As List(Of POSTypeClass.Data_DiscountButtonForMobilePOS), ByRef resultID As Integer, ByRef resultText As String) As Boolean
        If clsVariable.clsManageOrder.GetFastDiscountButtonAndAppliedPromotionForWebService(transID, transComID, discountButtonList, resultText) = False Then
            resultID = 99
            Return False
        End If

        resultID = 0
        Return True
    End Function

    ''' <summary>
    ''' Finds the latest transaction for a table on the shared POSCurrentDate, then lists its order
    ''' and process lines. The result therefore depends on whichever date was last stored in
    ''' FrontUtil.clsUtilData.
    ''' </summary>
    Public Function GetLastTransactionOrderAndProcessListFromTableID(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByVal isListAllProcessDataInThisTable As Boolean, ByRef orderAndProcessList As List(Of POSTypeClass.Data_OrderAndProcessDetail), ByRef resultID As Integer, ByRef resultText As String) As Boolean
        orderAndProcessList = New List(Of POSTypeClass.Data_OrderAndProcessDetail)

        Dim isInFrontTable As Boolean
        Dim saleDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate)
        Dim transID, transComID As Integer
        POSTransactionSQL.GetLastTransactionFromTableID(clsVariable.POSDBUtil, clsVariable.POSConn, saleDate, tableID, transID, transComID, isInFrontTable)
        ' Only the pair 0 and 0 counts as not found; the front-table flag from the same query is
        ' passed on to the list call.
        If transID = 0 And transComID = 0 Then
            resultText = "Transaction Not Found For This Table"
            resultID = 99
            Return False
        End If

        If clsVariable.clsManageOrder.GetTransactionOrderAndProcessList(transID, transComID, isInFrontTable, tableID, isListAllProcessDataInThisTable, orderAndProcessList) = False Then
            resultID = 99
            Return False
        End If

        resultID = 0
        Return True
    End Function

    ''' <summary>
    ''' Lists the lines for a known transaction. Table 0 and False are passed, so there is no
    ''' per-table filter and no listing of all process data.
    ''' </summary>
    Public Function GetLastTransactionOrderAndProcessListFromTransactionID(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef orderAndProcessList As List(Of POSTypeClass.Data_OrderAndProcessDetail), ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' The transaction is still in the front tables when this query returns any row.
        Dim dtTransDetail As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        Dim isInFrontTable As Boolean
        If dtTransDetail.Rows.Count <> 0 Then
            isInFrontTable = True
        Else
            isInFrontTable = False
        End If

        orderAndProcessList = New List(Of POSTypeClass.Data_OrderAndProcessDetail)
        ' An empty list is created before the call, so the caller gets an empty list even when the
        ' call fails.
        If clsVariable.clsManageOrder.GetTransactionOrderAndProcessList(transID, transComID, isInFrontTable, 0, False, orderAndProcessList) = False Then
            resultID = 99
            Return False
        End If

        resultID = 0
        Return True
    End Function

    ''' <summary>
    ''' Reloads the transaction without recalculating discounts, then applies the promotions in
    ''' promotionID with their matching referenceNo entries. Any failure, including a failed reload,
    ''' reports resultID 99.
    ''' </summary>
    Public Function AppliedPromotionToTransactionForMobileMPOS(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal promotionID() As Integer, ByVal referenceNo() As String, ByVal isClearPromotionAfterApplied As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        If WebService_RefreshTransactionDetail(clsVariable, transID, transComID, False, transDetail, tableInfo, resultID, resultText) = False Then
            resultID = 99
            Return False
        End If

        If clsVariable.clsManageOrder.AppliedDiscountForTransactionSummaryForWebService(transDetail, promotionID, referenceNo, isClearPromotionAfterApplied, resultText) = False Then
            resultID = 99
            Return False
        End If

        resultID = 0
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Pays the whole transaction with one payment type. It resolves the cashier computer and
    ''' session, runs the pre-payment checks, builds the payment record, pays, and finalizes the
    ''' bill. It then handles the additional type, closes the tables and completes the transaction.
    ''' Failures return False with resultText; resultID is set to 99 only when a session cannot be
    ''' opened.
    ''' </summary>
    Friend Function WebServiceFastPaymentProcess(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal payFromComID As Integer, ByVal payTypeID As Integer, ByVal creditCardNoOrPaymentNote As String, ByVal creditCardTypeID As Integer, ByVal creditCardBankID As Integer, ByVal creditCardExpireMonth As Integer, ByVal creditCardExpireTear As Integer, ByVal creditCardHolderName As String, ByVal creditCardApprovalCode As String, ByRef paymentResult As POSTypeClass.Data_PaymentResult, ByRef payComplete As Boolean, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' A tablet may pay on behalf of a cashier computer. When the two IDs differ, the shared
        ' POSComputerID is switched and the session reset to 0, so the session below is resolved
        ' for the cashier computer; this change persists in FrontUtil.clsUtilData.
        Dim computerIDForCashier As Integer = POSTransactionSQL.GetCashierComputerIDFromTablet(clsVariable.POSDBUtil, clsVariable.POSConn, payFromComID)

        If computerIDForCashier <> payFromComID Then
            FrontUtil.clsUtilData.POSComputerID = computerIDForCashier
            FrontUtil.clsUtilData.POSCurrentSessionID = 0
        End If

        ' When no session is current, one is looked up and, if none exists, a new one is opened.
        If FrontUtil.clsUtilData.POSCurrentSessionID = 0 Then
            Dim isCurrentSession As Boolean = True
            clsVariable.clsManageSession.SetCurrentSession(isCurrentSession)
            If isCurrentSession = False Then
                If clsVariable.clsManageSession.OpenNewSession(False) = False Then
                    resultText = "Can not open new session"
                    resultID = 99
                    Return False
                End If
            End If
        End If

        ' Read after the session handling so FinalizeBill gets the session just resolved.
        Dim currentSessionID As Integer = FrontUtil.clsUtilData.POSCurrentSessionID

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("", " ")
            FrontUtil.clsUtilData.WriteDataToLogFile("Start WebSerivce PayByCreditCard Payment Process", "")
        End If

        ' The payment type is looked up by its ID as a string; when no row is found, the call
        ' fails before any transaction check runs.
        Dim dtPayType As DataTable = FrontUtil.clsUtilData.ListSpecificPaymentDataTable(clsVariable.POSDBUtil, clsVariable.POSConn, CStr(payTypeID))
        If dtPayType.Rows.Count = 0 Then
            resultText = "Payment Not Found"
            Return False
        End If

        ' Additional type 1 skips ProcessBeforePayment; every other type runs it.
        Select Case transDetail.TransactionAddtionalType
            Case 1
            Case Else
                If TransactionModule.ProcessBeforePayment(clsVariable, transDetail, resultText) = False Then
                    Return False
                End If
        End Select

        Dim staffID As Integer = FrontUtil.clsUtilData.POSStaffData.iStaffID

        ' Additional types 1 and 2 skip validation and buffet timing. Validation always uses the
        ' PayByCash operation, whatever payTypeID is.
        Select Case transDetail.TransactionAddtionalType
            Case 1, 2
            Case Else
                If TransactionModule.CheckValidateForPayment(clsVariable, transDetail, True, staffID, POSTypeClass.ManageOrderOperation.PayByCash, resultText) = False Then
                    Return False
                End If
                If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    If TransactionModule.SetStartEndBuffetTimeWhenPrintBillDetail(clsVariable, transDetail, resultText) = False Then
                        Return False
                    End If
                End If
        End Select

        Dim isBalancePayment As Boolean
        Dim roundOffAdjustment As Integer
        Dim payDetail As New List(Of POSTypeClass.PaymentDetail_Data)
        Dim objPay As New POSTypeClass.PaymentDetail_Data
        ' Card fields are filled when PayTypeID is 2, ConvertPayTypeTo is 2, or EDCType is
        ' non-zero. Otherwise the same string is stored as the PaidBy note. VB Or evaluates all
        ' three tests, so the row must contain all three columns.
        If dtPayType.Rows(0)("PayTypeID") = 2 _
            Or dtPayType.Rows(0)("ConvertPayTypeTo") = 2 _
            Or dtPayType.Rows(0)("EDCType") <> 0 Then
            objPay.CreditCardNumber = creditCardNoOrPaymentNote
            objPay.CreditCardTypeID = creditCardTypeID
            objPay.CreditCardBankID = creditCardBankID
            objPay.CreditCardExpireMonth = creditCardExpireMonth
            objPay.CreditCardExpireYear = creditCardExpireTear
            objPay.CreditCardHolderName = creditCardHolderName
            objPay.CreditCardApprovalCode = creditCardApprovalCode
        Else
            objPay.PaidBy = creditCardNoOrPaymentNote
        End If

        ' Produces payDetail, isBalancePayment and roundOffAdjustment, which FinalizeBill consumes
        ' next.
        If clsVariable.clsPayment.FastPaymentBySpecificPayment(transDetail, payTypeID, objPay, payDetail, isBalancePayment, roundOffAdjustment, resultText) = False Then
            Return False
        End If

        ' Receives both the cashier computer and the paying tablet, and fills paymentResult, whose
        ' receipt number is used for additional type 1.
        If TransactionModule.FinalizeBill(clsVariable, transDetail, payDetail, staffID, isBalancePayment, roundOffAdjustment, True, computerIDForCashier, currentSessionID, payFromComID, paymentResult, resultText) = False Then
            Return False
        End If

        ' The tablet-to-cashier payment link is recorded only when the two computers differ.
        If computerIDForCashier <> payFromComID Then
            POSTransactionSQL.InsertPayDetailFromTabletLink(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, payFromComID, computerIDForCashier)
        End If

        ' Type 1 sends the counter-service invoice with the receipt number; type 2 and any other
        ' type do nothing here. A failure here returns False after the bill is already finalized.
        Select Case transDetail.TransactionAddtionalType
            Case 2

            Case 1
                If POSCAsianFeature.POSCACFeature.SendCounterServiceInvoiceDetailToWebService(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, paymentResult.szReceiptNo, payDetail, resultText) = False Then
                    Return False
                End If

        End Select

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Finish WebSerivce CreditCard Payment Process", " ")
        End If

        payComplete = True
        transDetail.IsPaymentComplete = True
        ' The close time comes from the database server clock, so the closed order and the
        ' completed transaction carry the same timestamp.
        Dim PrintTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        If transDetail.TableID <> 0 Then
            Dim tableData As DataTable = POSDBSQLFront.POSManageTransaction.GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            For i As Integer = 0 To tableData.Rows.Count - 1
                ' With AutoCloseTransactionAfterPaid set to 1, each linked table is marked closed,
                ' and a dummy table is flagged deleted; exceptions from that step are ignored.
                ' Otherwise each table becomes available and its access computer is cleared. In
                ' both cases the table is closed for this order.
                If FrontUtil.clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 1 Then
                    POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tableData.Rows(i)("TableID")), POSTypeClass.TableStatus.ClosedTable, "", 0)

                    Try
                        If tableData.Rows(i)("IsDummy") = 1 Then
                            POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tableData.Rows(i)("TableID")), 1)
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tableData.Rows(i)("TableID")), POSTypeClass.TableStatus.Available)
                    POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tableData.Rows(i)("TableID")), 0, False)
                End If

                POSTransactionSQL.CloseTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CInt(tableData.Rows(i)("TableID")))

            Next

            ' For a split transaction with no linked table rows, only the access computer on
            ' transDetail.TableID is cleared.
            If tableData.Rows.Count = 0 And transDetail.IsSplitTransaction Then
                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID, 0, True)
            End If

            ' With auto-close, the order transaction records its table, is removed from the
            ' table-for-order links, and is closed with status 2 at PrintTime.
            If FrontUtil.clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 1 Then
                POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID)
                POSTransactionSQL.RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                POSTransactionSQL.CloseTransactionOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 2, PrintTime)
            End If
        End If

        ' Runs for table and non-table transactions alike, after all table updates.
        TransactionModule.CompleteTransaction(clsVariable, transDetail, PrintTime)

        resultText = ""
        Return True
    End Function

End Module
