' Forwards point-of-sale transaction work to shared helpers: listing comments, opening tables,
' editing and deleting orders, paying, printing bills and receipts, full tax invoices, moving
' finished transactions, and session handling. Most methods are thin wrappers around
' TransactionModule, ManageTableModule, the SQL helpers, or the clsManageOrder and
' clsManageSession objects on the shared clsVariable, which also carries the database utility and
' connection. Results come back as a Boolean plus a ByRef resultText; the WebService_ variants
' also return a resultID. Guarded operations call TransactionModule.CanUseThisFunction before
' changing data, and many steps read global state from FrontUtil.clsUtilData, such as the current
' staff, computer, session and POS date.
Imports POSMySQL.POSControl
Imports POSMySQL.POSSQL
Imports POSMySQL.POSFunction
Imports POSTypeClass
Imports POSDBSQLFront
Imports FrontUtil
Imports FrontCenterObjectLib
Imports TransferTransAndGenSaleDoc

Imports pRoMiSeUtil
Imports pRoMiSeIDAndCode
Partial Public Class POSMainManageTransaction

    ''' <summary>
    ''' Builds the comment choices for one product. The product code, not productID, is the lookup
    ''' key. The comment table is read for the current POS date and comment department, relabelled
    ''' for the alternate language, and then copied into commentList. Returns False with the
    ''' exception text in resultText if loading or relabelling throws.
    ''' </summary>
    Public Function ListCommentForProduct(ByVal productID As Integer, ByVal productCode As String, _
                                        ByVal commentDeptID As Integer, ByRef commentList As List(Of Data_CommentProduct), _
                                        ByRef resultText As String) As Boolean
        Dim tmpCommentTable As DataTable
        Try
            Dim tmpGetCommentType As Integer

            ' The comment-product type chooses the fifth argument of ListComment. Type 1 always
            ' passes True, type 2 passes True only for a fixed-comment product, and any other
            ' value passes False.
            tmpGetCommentType = TransactionModule.GetCommentProductType(clsVariable)
            Dim findCode As String = productCode
            Select Case tmpGetCommentType
                ' Type 1: every product is queried with the flag set to True, so no per-product
                ' check is made.
                Case 1
                    tmpCommentTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, commentDeptID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), True, findCode, False)
                Case 2
                    ' Type 2 asks the database whether this product code is a fixed-comment
                    ' product, so two products under the same setting can get different comment
                    ' lists.
                    If POSTransactionSQL.IsThisProductFixComment(clsVariable.POSDBUtil, clsVariable.POSConn, findCode) Then
                        tmpCommentTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, commentDeptID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), True, findCode, False)
                    Else
                        tmpCommentTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, commentDeptID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), False, findCode, False)
                    End If
                ' Any other type value, including 0, behaves like type 2 with a product that is
                ' not fixed-comment.
                Case Else
                    tmpCommentTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, commentDeptID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), False, findCode, False)
            End Select

            'update product name follow languageID
            FrontUtil.clsUtilData.SetProductNameBaseOnCurrentLanguageID(clsUtilData.CurrentLangIDFor.AlternateLanguage, tmpCommentTable)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        ' The conversion into commentList runs outside the Try. Its failures are reported through
        ' its own return value and resultText, not by the catch above.
        Return TransactionModule.InsertCommentDataFromDataTableToList(clsVariable, commentList, tmpCommentTable, resultText)
    End Function

    ''' <summary>
    ''' Lists transaction-level comments. It queries the same ListComment helper with an empty
    ''' product code, the fifth flag False and the last flag True, where product comments always
    ''' pass False. The conversion to the list works the same way as in ListCommentForProduct.
    ''' </summary>
    Public Function ListCommentForTransaction(ByVal commentTransactionDeptID As Integer, ByRef commentList As List(Of Data_CommentProduct), _
                                         ByRef resultText As String) As Boolean
        Dim tmpCommentTable As DataTable

        Try

            tmpCommentTable = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, commentTransactionDeptID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), False, "", True)

            'update product name follow languageID
            FrontUtil.clsUtilData.SetProductNameBaseOnCurrentLanguageID(clsUtilData.CurrentLangIDFor.AlternateLanguage, tmpCommentTable)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        Return TransactionModule.InsertCommentDataFromDataTableToList(clsVariable, commentList, tmpCommentTable, resultText)
    End Function

    ''' <summary>
    ''' Returns the comments already attached to one order of the transaction. The whole lookup is
    ''' delegated to the shared order manager.
    ''' </summary>
    Public Function ListCurrentOrderComment(ByVal orderID As Integer, ByVal transDetail As Data_TransactionDetail, _
                                            ByRef orderCommentList As List(Of Data_CommentForOrder), _
                                            ByRef resultText As String) As Boolean

        Return clsVariable.clsManageOrder.GetCurrentCommentOrderList(orderID, transDetail, orderCommentList, resultText)
    End Function

    ''' <summary>
    ''' Returns the comments attached to the transaction as a whole, also delegated to the shared
    ''' order manager.
    ''' </summary>
    Public Function ListCurrentTransactionComment(ByVal transDetail As Data_TransactionDetail, _
                                                  ByRef transactionCommentList As List(Of Data_CommentForOrder), _
                                                  ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.GetCurrentCommentTransactionList(transDetail, transactionCommentList, resultText)
    End Function

    ''' <summary>
    ''' Opens a transaction on an empty table without an explicit sale mode. The sale mode is
    ''' derived from the table's zone property and passed in the position the other overload uses
    ''' for saleMode.
    ''' </summary>
    Public Function OpenNewTransactionFromEmptyTable(ByVal tableID As Integer, ByVal noOfCustomer As Integer, _
                                                     ByVal customerName As String, ByVal memberID As Integer, _
                                                     ByRef transactionID As Integer, ByRef computerID As Integer, _
                                                     ByRef returnTableStatus As TableStatus, ByRef resultText As String) As Boolean

        Dim tmpZoneProperty As Integer

        tmpZoneProperty = POSTransactionSQL.GetZonePropertyFromTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
        ' A zone property of 0 is replaced by 1. For example, a table whose zone returns 0 opens
        ' with 1, while a zone returning 2 opens with 2 unchanged.
        If tmpZoneProperty = 0 Then
            tmpZoneProperty = 1
        End If

        Return ManageTableModule.OpenNewTransactionFromEmptyTable(clsVariable, tableID, tmpZoneProperty, noOfCustomer, customerName, _
                                                              memberID, transactionID, computerID, returnTableStatus, _
                                                              resultText)
    End Function

    ''' <summary>
    ''' Same as the overload above, but the caller supplies the sale mode directly, so no zone
    ''' lookup happens.
    ''' </summary>
    Public Function OpenNewTransactionFromEmptyTable(ByVal tableID As Integer, ByVal saleMode As Integer, _
                                                     ByVal noOfCustomer As Integer, ByVal customerName As String, _
                                                     ByVal memberID As Integer, _
                                                     ByRef transactionID As Integer, ByRef computerID As Integer, _
                                                     ByRef returnTableStatus As TableStatus, ByRef resultText As String) As Boolean

        Return ManageTableModule.OpenNewTransactionFromEmptyTable(clsVariable, tableID, saleMode, noOfCustomer, customerName, _
                                                              memberID, transactionID, computerID, returnTableStatus, _
                                                              resultText)
    End Function

    ''' <summary>
    ''' Moves the listed orders to another sale mode, but only if the current staff may use the
    ''' change-sale-mode operation on this transaction.
    ''' </summary>
    Public Function ChangeOrderSaleModeInTransaction(ByVal changeOrderID() As Integer, ByVal changeToSaleMode As Integer, _
                                          ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim tmpCanUse As Integer

        ' The ID returned through tmpCanUse is not used further. On refusal resultText keeps
        ' whatever the permission check wrote.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.ChangeOrderSaleMode, tmpCanUse, resultText) = False Then
            Return False
        End If

        Return clsVariable.clsManageOrder.ChangeOrderSaleModeInTransaction(changeOrderID, changeToSaleMode, transDetail, resultText)

    End Function

    ''' <summary>
    ''' Assigns a seat to the listed orders. It passes a literal 0 as the result ID because the
    ''' non-web caller has no use for it.
    ''' </summary>
    Public Function SetSeatNoToOrderData(ByVal seatID As Integer, ByVal forOrderID() As Integer, _
                                         ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SetSeatNoToOrderDetail(seatID, forOrderID, transDetail, 0, resultText)
    End Function

    ''' <summary>
    ''' Same pattern as SetSeatNoToOrderData, but assigns an order group number.
    ''' </summary>
    Public Function SetOrderGroupNoToOrderData(ByVal orderGroupNo As Integer, ByVal forOrderID() As Integer, _
                                         ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SetOrderGroupNoToOrderDetail(orderGroupNo, forOrderID, transDetail, 0, resultText)
    End Function

    ''' <summary>
    ''' Web-service form of the seat assignment. The result ID is returned to the caller instead of
    ''' being discarded.
    ''' </summary>
    Public Function WebService_SetSeatNoToOrderData(ByVal seatID As Integer, ByVal forOrderID() As Integer, _
                                                    ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, _
                                                    ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SetSeatNoToOrderDetail(seatID, forOrderID, transDetail, resultID, resultText)
    End Function

    ''' <summary>
    ''' Web-service form of the order group assignment, with the result ID returned to the caller.
    ''' </summary>
    Public Function WebService_SetOrderGroupNoToOrderData(ByVal orderGroupNo As Integer, ByVal forOrderID() As Integer, _
                                                    ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, _
                                                    ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SetOrderGroupNoToOrderDetail(orderGroupNo, forOrderID, transDetail, resultID, resultText)
    End Function

    ''' <summary>
    ''' Deletes whole orders. An amount of 0 selects full deletion in
    ''' DeleteOrderInTransactionProcess, and a fresh empty Data_POSAuthorize stands in for a
    ''' web-supplied reason.
    ''' </summary>
    Public Function DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByRef transDetail As Data_TransactionDetail, _
                                             ByRef resultText As String) As Boolean
        Return DeleteOrderInTransactionProcess(deleteOrderID, 0, transDetail, New Data_POSAuthorize, 0, resultText)
    End Function

    ''' <summary>
    ''' Deletes part of a single order. A nonzero deleteOrderAmount selects the amount path in
    ''' DeleteOrderInTransactionProcess.
    ''' </summary>
    Public Function DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteOrderAmount As Decimal, _
                                                       ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' The shared process takes an array, so the single ID is wrapped in a one-element array
        ' whose element 0 is the one read on the amount path.
        Dim deleteOrderIDArray(0) As Integer
        deleteOrderIDArray(0) = deleteOrderID
        Return DeleteOrderInTransactionProcess(deleteOrderIDArray, deleteOrderAmount, transDetail, New Data_POSAuthorize, 0, resultText)
    End Function

    ''' <summary>
    ''' Runs the fast payment path for web-service callers with the given pay type and card or note
    ''' details.
    ''' </summary>
    Public Function WebService_Payment(ByVal transDetail As Data_TransactionDetail, ByVal payFromComputerID As Integer, _
                                       ByVal payTypeID As Integer, _
                                       ByVal creditCardNoOrPaymentNote As String, ByVal creditCardTypeID As Integer, _
                                       ByVal creditCardBankID As Integer, ByVal creditCardExpireMonth As Integer, _
                                       ByVal creditCardExpireYear As Integer, ByVal creditCardHolderName As String, _
                                       ByVal creditCardApproveCode As String, _
                                       ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' The payment result and completion flag are local and dropped after the call. Only the
        ' Boolean, resultID and resultText reach the web caller.
        Dim tmpPaymentResult As New Data_PaymentResult
        Dim tmpPayComplete As Boolean

        Return ManageTransactionForWebServiceModule.WebServiceFastPaymentProcess(clsVariable, transDetail, payFromComputerID, _
                                                                                 payTypeID, _
                                                                                 creditCardNoOrPaymentNote, creditCardTypeID, _
                                                                                 creditCardBankID, creditCardExpireMonth, creditCardExpireYear, _
                                                                                 creditCardHolderName, creditCardApproveCode, _
                                                                                 tmpPaymentResult, tmpPayComplete, resultID, resultText)

    End Function

    ''' <summary>
    ''' Prints the bill detail on behalf of a web-service caller. The seventh argument False,
    ''' together with a throwaway local list, means the caller gets only success and result codes.
    ''' </summary>
    Public Function WebService_PrintBillDetail(ByVal transDetail As Data_TransactionDetail, ByVal printBillReason As Data_POSAuthorize, _
                                         ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim tmpPrintReceiptOrderList As New List(Of PrintReceiptOrder_Data)

        Return TransactionModule.PrintBillDetailProcess(clsVariable, transDetail, False, printBillReason, PrintBillFrom.WebService, _
                                                              False, False, tmpPrintReceiptOrderList, resultID, resultText)
    End Function

    ''' <summary>
    ''' Same call as WebService_PrintBillDetail except the seventh argument is True and the caller's
    ''' list is passed, so the print data is handed back through printBillDetailList.
    ''' </summary>
    Public Function WebService_GetPrintBillDetailList(ByVal transDetail As Data_TransactionDetail, ByVal printBillReason As Data_POSAuthorize, _
                                         ByRef printBillDetailList As List(Of PrintReceiptOrder_Data), _
                                         ByRef resultID As Integer, ByRef resultText As String) As Boolean

        Return TransactionModule.PrintBillDetailProcess(clsVariable, transDetail, False, printBillReason, PrintBillFrom.WebService, _
                                                              False, True, printBillDetailList, resultID, resultText)
    End Function

    ''' <summary>
    ''' Web-service whole-order delete. The caller's authorization data is passed through as the
    ''' delete reason, and resultID reports the outcome.
    ''' </summary>
    Public Function WebService_DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByVal deleteReason As Data_POSAuthorize, ByRef transDetail As Data_TransactionDetail, _
                                         ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Return DeleteOrderInTransactionProcess(deleteOrderID, 0, transDetail, deleteReason, resultID, resultText)
    End Function

    ''' <summary>
    ''' Web-service partial delete of one order. The ID is wrapped in a one-element array as in the
    ''' non-web version.
    ''' </summary>
    Public Function WebService_DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteOrderAmount As Decimal, _
                                                       ByVal deleteReason As Data_POSAuthorize, ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean

        Dim deleteOrderIDArray(0) As Integer
        deleteOrderIDArray(0) = deleteOrderID
        Return DeleteOrderInTransactionProcess(deleteOrderIDArray, deleteOrderAmount, transDetail, deleteReason, resultID, resultText)
    End Function

    ''' <summary>
    ''' Shared delete path. It checks permission, refuses locked orders, deletes either whole orders
    ''' or an amount from one order, and may start the buffet timer. On any refusal or failure it
    ''' sets resultID to 99 and returns False; on success it clears resultText and sets resultID to
    ''' 0.
    ''' </summary>
    Private Function DeleteOrderInTransactionProcess(ByVal deleteOrderID() As Integer, ByVal deleteOrderAmount As Decimal, _
                                                     ByRef transDetail As Data_TransactionDetail, fromWebDelteReason As Data_POSAuthorize, _
                                                       ByRef resultID As Integer, ByRef resultText As String) As Boolean

        Dim tmpPOSAuthorizeID As Integer

        ' The permission check also yields the authorizing staff ID, which is passed on to the
        ' delete call below.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.DeleteOrderInTransaction, tmpPOSAuthorizeID, resultText) = False Then
            resultID = 99
            Return False
        End If

        ' The lock check applies only when the shop property has the value 3 and the bill detail
        ' has been printed at least once. Otherwise orders can be deleted regardless of status.
        If FrontUtil.clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") = 3 Then
            If transDetail.NoPrintBillDetail > 0 Then
                Dim hasLockedOrder As Boolean = False
                ' Scans each requested ID against the transaction's orders and stops at the first
                ' match whose status is 1 or 5. The inner Exit For leaves only the For Each, so
                ' the flag is tested again to leave the outer loop.
                For deleteRow As Integer = 0 To deleteOrderID.Length - 1
                    For Each transRow As Data_OrderDetail In transDetail.OrderList
                        If deleteOrderID(deleteRow) = transRow.iOrderID AndAlso _
                            (transRow.iOrderStatus = 1 OrElse transRow.iOrderStatus = 5) Then
                            hasLockedOrder = True
                            Exit For
                        End If
                    Next
                    If hasLockedOrder = True Then Exit For
                Next
                ' One locked order blocks the whole request, so no order in the array is deleted,
                ' even ones that would pass on their own.
                If hasLockedOrder = True Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                    resultID = 99
                    Return False
                End If
            End If
        End If

        ' A nonzero amount means a partial delete, and only deleteOrderID(0) is used; any further
        ' IDs in the array are ignored. An amount of 0 deletes every listed order outright.
        If deleteOrderAmount <> 0 Then
            If clsVariable.clsManageOrder.DeleteOrderWithAmountInTransaction(deleteOrderID(0), deleteOrderAmount, transDetail, _
                                                        tmpPOSAuthorizeID, fromWebDelteReason, resultID, resultText) = False Then
                resultID = 99
                Return False
            End If
        Else
            If clsVariable.clsManageOrder.DeleteOrderInTransaction(deleteOrderID, transDetail, tmpPOSAuthorizeID, fromWebDelteReason, _
                                                                   resultID, resultText) = False Then
                resultID = 99
                Return False
            End If
        End If

        'check and set buffet time to current time
        If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") = 3 And _
        transDetail.BeginTime = Date.MinValue Then 'has buffet and it is buffet mode now
            ' Builds the literal list "1, 5, 2, 7" that is handed to the buffet query. This runs
            ' only when the shop property is 3 and the transaction has no begin time yet.
            Dim queryString As String = 1 & ", " & 5 & ", " & _
                2 & ", " & 7
            ' If the buffet amount remaining after the delete is nonzero, the buffet clock starts
            ' now. For example, with BeginTime still Date.MinValue and a result of 2, the begin
            ' time is set; with 0 it stays unset.
            If POSManageTransaction.GetAllBuffetProductAmountInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                               transDetail.TransactionID, transDetail.ComputerID, _
                                                               queryString) <> 0 Then
                ' The server clock is used, not the local one, and the value is stored both in
                ' transDetail and in the database so the two agree.
                transDetail.BeginTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                POSManageTransaction.SetBeginTimeInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                transDetail.TransactionID, transDetail.ComputerID, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(transDetail.BeginTime))


            End If
        End If

        ' Reached only after the delete succeeded, so a delete that needed no buffet update still
        ' returns a cleared resultText and resultID 0.
        resultText = ""
        resultID = 0
        Return True
    End Function

    ''' <summary>
    ''' Fast payment with no cash amount given. It passes -1 as the cash payment amount to the
    ''' overload below.
    ''' </summary>
    Public Function FastPayTransaction(ByRef transDetail As Data_TransactionDetail, ByRef paymentResult As Data_PaymentResult, _
                                       ByRef payComplete As Boolean, ByRef resultText As String) As Boolean

        Return FastPayTransaction(transDetail, -1, paymentResult, payComplete, resultText)

    End Function

    ''' <summary>
    ''' Fast payment with an explicit cash amount. The payment result and completion flag come back
    ''' through the ByRef parameters.
    ''' </summary>
    Public Function FastPayTransaction(ByRef transDetail As Data_TransactionDetail, _
                                       ByVal cashPaymentAmount As Decimal, ByRef paymentResult As Data_PaymentResult, _
                                       ByRef payComplete As Boolean, ByRef resultText As String) As Boolean

        Return TransactionModule.FastPayTransactionProcess(clsVariable, transDetail, cashPaymentAmount, paymentResult, payComplete, resultText)

    End Function

    ''' <summary>
    ''' Prints the receipt for a finalized payment. It returns False with the helper's resultText if
    ''' printing fails, and clears resultText on success.
    ''' </summary>
    Public Function PrintReceiptAfterPayment(ByVal transDetail As Data_TransactionDetail, ByVal payResult As Data_PaymentResult, _
                                             ByRef resultText As String) As Boolean

        Dim printOK As Boolean

        printOK = TransactionModule.PrintReceiptAfterFinalizeTransaction(clsVariable, transDetail, payResult, False, resultText)
        If printOK = False Then Return False

        resultText = ""

        Return True
    End Function

    ''' <summary>
    ''' Issues a full tax invoice. If the logged-in staff lacks the permission, another staff member
    ''' can authorize it. That staff member is made the current staff for the invoice run, and the
    ''' original staff is restored afterwards.
    ''' </summary>
    Public Function FullTaxInvoice(ByRef resultText As String) As Boolean
        Dim tmpAuthorizeData As Data_POSAuthorize
        Dim originalStaffID As Integer
        Dim fullTaxPermissionName As String = "FullTaxInvoice_System"

        ' The original staff ID is saved before any switch so it can be restored on both the
        ' success path and the exception path.
        originalStaffID = clsUtilData.POSStaffData.iStaffID

        ' A staff member who already holds the permission skips authorization entirely, and the
        ' current staff is never switched.
        If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, fullTaxPermissionName, _
                                                                       "", "", False) = False Then
            tmpAuthorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, originalStaffID, fullTaxPermissionName, False, False, 0)
            ' An authorize result of -1 ends the method with True and an untouched resultText, so
            ' a cancelled authorization is not reported as a failure.
            If tmpAuthorizeData.AuthorizeStaffID = -1 Then Return True
            ' The switch happens only when a different staff member authorized, so the invoice
            ' module runs under that staff member's details.
            If originalStaffID <> tmpAuthorizeData.AuthorizeStaffID Then
                clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tmpAuthorizeData.AuthorizeStaffID)
            End If
        End If

        ' The invoice module is built on the shared connection with the current POS language.
        Dim fullTax As New POSFullTaxInvoice.POSFullTaxModule(clsVariable.POSDBUtil, clsVariable.POSConn, POSLanguageFunction.POSLangID, True)
        Try
            fullTax.FullTaxInvoice()
        Catch ex As Exception
            resultText = ex.ToString
            ' On exception the original staff is restored before returning False, so a failed
            ' invoice does not leave the authorizer logged in.
            If originalStaffID <> clsUtilData.POSStaffData.iStaffID Then
                clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, originalStaffID)
            End If
            Return False
        End Try
        ' The same restore runs on success. It compares against the live current staff, so it does
        ' nothing when no switch took place.
        If originalStaffID <> clsUtilData.POSStaffData.iStaffID Then
            clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, originalStaffID)
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Normal payment where the caller does not need the payment result. A fresh result object is
    ''' created and discarded.
    ''' </summary>
    Public Function PayTransaction(ByRef transDetail As Data_TransactionDetail, ByRef payComplete As Boolean, _
                                   ByRef resultText As String) As Boolean
        Dim tmpPaymentResult As New Data_PaymentResult

        Return PayTransaction(transDetail, tmpPaymentResult, payComplete, resultText)
    End Function

    ''' <summary>
    ''' Normal payment: the first argument False and pay type 0 with an empty PaymentDetail_Data
    ''' mark the ordinary, non-stock-only path.
    ''' </summary>
    Public Function PayTransaction(ByRef transDetail As Data_TransactionDetail, ByRef paymentResult As Data_PaymentResult, _
                                   ByRef payComplete As Boolean, ByRef resultText As String) As Boolean

        Return TransactionModule.PayTransactionProcess(clsVariable, False, 0, New PaymentDetail_Data(), transDetail, paymentResult, payComplete, resultText)

    End Function

    ''' <summary>
    ''' Stock-only payment through the same process. It differs from PayTransaction only in passing
    ''' True as the first flag.
    ''' </summary>
    Public Function StockOnlyPayTransaction(ByRef transDetail As Data_TransactionDetail, ByRef paymentResult As Data_PaymentResult, _
                                   ByRef payComplete As Boolean, ByRef resultText As String) As Boolean

        Return TransactionModule.PayTransactionProcess(clsVariable, True, 0, New PaymentDetail_Data(), transDetail, paymentResult, payComplete, resultText)

    End Function

    ''' <summary>
    ''' Stock-only payment with a caller-chosen pay type. The payment note is carried in PaidBy of
    ''' the payment detail.
    ''' </summary>
    Public Function FastStockOnlyPayTransaction(ByVal transDetail As Data_TransactionDetail, ByVal stockOnlyPayTypeID As Integer, _
                                                ByVal paymentNote As String, _
                                                ByRef paymentResult As Data_PaymentResult, _
                                                ByRef payComplete As Boolean, ByRef resultText As String) As Boolean
        Dim pmd As New PaymentDetail_Data
        pmd.PaidBy = paymentNote
        Return TransactionModule.PayTransactionProcess(clsVariable, True, stockOnlyPayTypeID, pmd, transDetail, paymentResult, payComplete, resultText)
    End Function

    ''' <summary>
    ''' Transfers a finished transaction from the front tables to the real tables.
    ''' </summary>
    Public Function MoveCompleteTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        Dim timeString As String

        ' First moves any transactions still left over in the current session, then transfers the
        ' requested one.
        TransactionModule.MoveStillRemainTransactionToRealTableInCurrentSession(clsVariable)

        ' The timestamp comes from the database server and is formatted for MySQL before being
        ' handed to the transfer routine.
        Dim tmpDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        timeString = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(tmpDateTime)

        ' Passes the program, main, shop and computer property sets plus the current staff and
        ' computer. The transfer routine's result is returned as is, and resultText is not set
        ' here.
        Return POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, _
                                                                                    clsVariable.POSConn, transactionID, computerID, _
                                                                                    clsUtilData.POSProgramPropertyList, _
                                                                                    clsUtilData.POSMainProperty, clsUtilData.POSShopProperty, _
                                                                                    clsUtilData.POSComputerProperty, _
                                                                                    False, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, _
                                                                                    clsUtilData.POSUseLockTableFunction, timeString)
    End Function

    ''' <summary>
    ''' Lists the promotions available to a member group, delegated to the shared order manager.
    ''' </summary>
    Public Function ListPromotion_MemberPromotion(ByVal memberGroupID As Integer, ByRef memberPromoList As List(Of Data_PromotionInfo), _
                                                  ByRef resultText As String) As Boolean

        Return clsVariable.clsManageOrder.ListCurrentMemberPromotion(memberGroupID, memberPromoList, resultText)
    End Function

    ''' <summary>
    ''' Makes sure a session is open for this computer. Returns False only when opening a new
    ''' session fails; reusing an existing session returns True.
    ''' </summary>
    Public Function Session_OpenOrGetCurrentSession() As Boolean
        Dim canOpenNewSession As Boolean = True
        Dim openCashDrawer As Boolean

        'check other upper application
        clsVariable.clsManageSession.SetCurrentSession(canOpenNewSession)

        ' The flag is read after SetCurrentSession. When it is False, a new session is opened
        ' here.
        If canOpenNewSession = False Then
            ' A view-only front never opens the cash drawer, and the same choice is passed to
            ' OpenNewSession.
            If clsUtilData.POSFunction = ProgramFunction.FrontViewOnly Then
                openCashDrawer = False
            Else
                openCashDrawer = True
                clsUtilData.OpenCashDrawer()
            End If
            'close yesterday session
            Try
                ' When the computer property is 1, yesterday's session is closed and the day ended
                ' first. Any exception from that step is caught and ignored, so opening the new
                ' session still proceeds.
                If clsUtilData.POSComputerProperty("CloseYesterdaySession") = 1 Then
                    TransactionModule.Session_CloseYesterdaySessionAndEndDay(clsVariable)
                End If
            Catch ex As Exception

            End Try

            If clsVariable.clsManageSession.OpenNewSession(openCashDrawer) = False Then Return False
        End If

        '============ refresh after cash up for current session ================
        If clsUtilData.POSDepositCashSetting.CalculateOnlyInCurrentSession = True Then
            ' When deposit cash is counted only within the current session, the amount is reloaded
            ' after the session is set or opened so it reflects this session.
            clsUtilData.RefreshCurrentDepositCashAmount(clsVariable.POSDBUtil, clsVariable.POSConn)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Closes the current session without ending the day. This is the same helper as
    ''' Session_EndCurrentDay with the flag False.
    ''' </summary>
    Public Function Session_CloseCurrentSession(ByRef resultText As String) As Boolean
        Return TransactionModule.Session_CloseCurrentSessionAndEndDay(clsVariable, False, resultText)
    End Function

    ''' <summary>
    ''' Edits the opening amount of the current session for this computer.
    ''' </summary>
    Public Sub Session_EditSessionAmount()
        clsVariable.clsManageSession.EditOpenSessionAmount(clsUtilData.POSCurrentSessionID, clsUtilData.POSComputerID)
    End Sub

    ''' <summary>
    ''' Closes the current session and also ends the day by passing True to the shared close helper.
    ''' </summary>
    Public Function Session_EndCurrentDay(ByRef resultText As String) As Boolean

        Return TransactionModule.Session_CloseCurrentSessionAndEndDay(clsVariable, True, resultText)

    End Function

    ''' <summary>
    ''' Creates a session for the given date and ends its day automatically, delegated to
    ''' TransactionModule.
    ''' </summary>
    Public Function Session_AutoCloseEndDay(ByVal closeSessionDate As Date, ByRef resultText As String) As Boolean

        Return TransactionModule.Session_AutoCreateAndEndDaySession(clsVariable, closeSessionDate, resultText)

    End Function

    ''' <summary>
    ''' Shows current session sales only after the staff member authorizes the view-current-sale
    ''' permission. Returns False when authorization yields -1, leaving resultText unchanged.
    ''' </summary>
    Public Function Session_DisplayCurrentSale(ByRef resultText As String) As Boolean
        Dim authorizeData As New Data_POSAuthorize

        'ask authorize
        authorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "POS_ViewCurrentSaleAndSession", _
                                                                         POSLanguageFunction.GetLanguageText(1, 19, "ไม่อนุญาตให้ดูยอดขายปัจจุบัน"), _
                                                                         POSLanguageFunction.GetLanguageText(1, 20, "ไม่สามารถให้ดูยอดขายของรอบการขายปัจจุบันได้"), _
                                                                         False, False, False, -1)
        ' An authorize ID of -1 stops the method before anything is displayed.
        If authorizeData.AuthorizeStaffID = -1 Then Return False

        clsVariable.clsManageSession.DisplayCurrentSaleInSession(clsUtilData.POSCurrentSessionID, clsUtilData.POSComputerID, _
                                                                 clsUtilData.POSStaffData, clsUtilData.POSCurrentSessionDate)

        Return True
    End Function

    ''' <summary>
    ''' Opens the search-and-reprint view for completed sessions on this computer. It always returns
    ''' True and never sets resultText.
    ''' </summary>
    Private Function Session_SearchAndReprintCompleteSession(ByRef resultText As String) As Boolean
        clsVariable.clsManageSession.SearchAndReprintCompleteSession(clsUtilData.POSComputerID, clsUtilData.POSStaffData)
        Return True
    End Function

    ''' <summary>
    ''' Same pattern for reprinting every session of one day. It always returns True.
    ''' </summary>
    Private Function Session_SearchAndReprintAllSessionInOneDay(ByRef resultText As String) As Boolean
        clsVariable.clsManageSession.SearchAndReprintAllSessionInOneDay(clsUtilData.POSComputerID, clsUtilData.POSStaffData)
        Return True
    End Function

    ''' <summary>
    ''' Searches session bank-account records in the date range and status, always within the
    ''' current shop.
    ''' </summary>
    Public Function Session_SearchSessionBankAccountInfoList(ByVal startDate As Date, ByVal endDate As Date, _
                                                             ByVal accountStatus As String) As List(Of Data_SessionAccountInfo)

        Return clsVariable.clsManageSession.SearchSessionBankAccountInfo(startDate, endDate, clsUtilData.POSShopID, accountStatus)
    End Function

    ''' <summary>
    ''' Loads one session bank-account record by account and shop ID.
    ''' </summary>
    Public Function Session_GetSessionBankAccountInfo(ByVal accountID As Integer, ByVal accountShopID As Integer) As Data_SessionAccountInfo
        Return clsVariable.clsManageSession.GetSessionBankAccountInfo(accountID, accountShopID)
    End Function

    ''' <summary>
    ''' Prints a session account record looked up by ID, returning the loaded record through
    ''' sessionInfo.
    ''' </summary>
    Public Function Session_PrintSessionAccountInformation(ByVal accountID As Integer, ByVal accountShopID As Integer, ByVal printStaffID As Integer, _
                                                            ByRef sessionInfo As Data_SessionAccountInfo, ByRef resultText As String) As Boolean

        Return clsVariable.clsManageSession.PrintSessionAccountInformation(accountID, accountShopID, printStaffID, sessionInfo, resultText)
    End Function

    ''' <summary>
    ''' Prints a session account record the caller already holds, with no lookup by ID.
    ''' </summary>
    Public Function Session_PrintSessionAccountInformation(ByVal printStaffID As Integer, ByVal sessionInfo As Data_SessionAccountInfo, _
                                                            ByRef resultText As String) As Boolean

        Return clsVariable.clsManageSession.PrintSessionAccountInformation(printStaffID, sessionInfo, resultText)
    End Function

    ''' <summary>
    ''' Adds or edits manual other-income for the transaction after the manage-other-income
    ''' permission check passes. hasUpdateData reports whether anything changed.
    ''' </summary>
    Public Function OtherIncome_AddEditOtherIncome(ByRef transDetail As Data_TransactionDetail, _
                                             ByRef hasUpdateData As Boolean, _
                                             ByRef resultText As String) As Boolean

        Dim authorizeStaffID As Integer
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.ManageOtherIncome, _
                                                authorizeStaffID, resultText) = False Then
            Return False
        End If

        Return clsVariable.clsManageOrder.OtherIncome_AddEditManualOtherIncome(transDetail, hasUpdateData, resultText)

    End Function

    ''' <summary>
    ''' Creates a transaction and its orders for a queued customer by calling the overload that
    ''' takes an extra integer, with that argument fixed at 1.
    ''' </summary>
    Public Function QueueCustomer_AddTransactionAndOrder(ByVal queueID As Integer, ByVal shopID As Integer, _
                                                         ByVal addProductList As List(Of Data_AddProductInTransaction), _
                                                         ByRef transactionID As Integer, ByRef computerID As Integer, _
                                                         ByRef resultText As String) As Boolean
        Return QueueCustomer_AddTransactionAndOrder(queueID, shopID, 1, addProductList, _
                                               transactionID, computerID, resultText)
    End Function
End Class
