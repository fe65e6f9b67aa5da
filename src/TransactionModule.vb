' Copies a transaction's totals and discounts into record tables, and runs the payment flow for a
' point-of-sale front end. PayTransactionProcess and FastPayTransactionProcess are the entry
' points. Each runs ProcessBeforePayment, then CheckValidateForPayment (which calls
' IsTransactionCanCheckBill and, from there, HasNewChangeAfterLastPrintBillDetail), then collects
' payment through clsVariable.clsPayment and ends with FinalizeBill. Functions report through a
' Boolean plus a ByRef resultText, and some refusals leave resultText empty. Configuration comes
' from FrontUtil.clsUtilData, and every database call shares clsVariable.POSDBUtil and POSConn.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Partial Module TransactionModule

    ''' <summary>
    ''' Writes one record-transaction row, its order detail and one promotion-detail row per applied
    ''' discount, all inside one serializable database transaction. It returns True on commit. On
    ''' any exception it rolls back every insert, returns False and puts the full exception text in
    ''' resultText.
    ''' </summary>
    Friend Function RecordCurrentTransactionDetailIntoRecordTable(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                               ByVal frontFunctionID As Integer, ByVal noPrintBillDetail As Integer, ByVal receiptNo As String, _
                                                               ByVal recordStaffID As Integer, ByVal recordComID As Integer, ByVal recordDateTime As String, _
                                                               ByRef resultText As String) As Boolean
        ' The service-charge setting is stored as a 1/0 integer flag rather than a Boolean.
        Dim iSET As Integer
        If transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = True Then
            iSET = 1
        Else
            iSET = 0
        End If
        ' The new record ID is fetched on the connection before the database transaction begins,
        ' so this read is not part of the rollback.
        Dim iNewTransactionID As Integer = POSTransactionSQL.GetNewRecordOrderTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' Serializable isolation keeps the header, detail and promotion inserts consistent with
        ' each other until Commit or Rollback.
        Dim trans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            POSTransactionSQL.InsertNewRecordTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, _
                    transDetail.TransactionID, transDetail.ComputerID, frontFunctionID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(transDetail.SaleDate), FrontUtil.clsUtilData.POSShopID, _
                    transDetail.TableID, transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT, _
                    transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, iSET, FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.POSShopVAT, _
                    transDetail.TransactionSummary.fDiscount_OtherAmount, transDetail.TransactionSummary.fTotalProductAmount, _
                    transDetail.TransactionSummary.fGrandTotalPrice, receiptNo, noPrintBillDetail, recordStaffID, recordComID, recordDateTime)

            'Insert new record
            POSTransactionSQL.InsertNewRecordOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, _
                                transDetail.ComputerID)

            ' Promotion rows are numbered in a fixed order: vouchers, member discount, staff
            ' discount, coupons, then other discount. For example, two vouchers, a member
            ' discount, no staff discount, one coupon and an other discount give indexes 1, 2, 3,
            ' 4 and 5.
            Dim iPromotionIndex As Integer = 1

            ' Each voucher gets its own row with type code 5, carrying its voucher type, voucher
            ' ID, price group and used amount. An empty list adds no rows.
            For Each voucherDetail As POSTypeClass.VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
                POSTransactionSQL.InsertNewRecordPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, transDetail.ComputerID, _
                                                    iPromotionIndex, 5, voucherDetail.VoucherTypeID, voucherDetail.VoucherID, voucherDetail.PriceGroupID, voucherDetail.UseAmount, _
                                                    0, 0)
                iPromotionIndex += 1
            Next

            ' A member discount ID of 0 means no member discount, so no row is written and the
            ' index is not advanced.
            If transDetail.TransactionDiscountDetail.MemberDiscountID <> 0 Then
                POSTransactionSQL.InsertNewRecordPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, transDetail.ComputerID, _
                                                    iPromotionIndex, 1, transDetail.TransactionDiscountDetail.MemberDiscountID, 0, transDetail.TransactionDiscountDetail.MemberPriceGroupID, _
                                                    transDetail.TransactionSummary.fDiscount_Member, 0, 0)
                iPromotionIndex += 1
            End If

            ' A staff discount uses type code 3 with the summary's staff discount amount; an ID of
            ' 0 skips it.
            If transDetail.TransactionDiscountDetail.StaffDiscountID <> 0 Then
                POSTransactionSQL.InsertNewRecordPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, transDetail.ComputerID, _
                                                    iPromotionIndex, 3, transDetail.TransactionDiscountDetail.StaffDiscountID, 0, transDetail.TransactionDiscountDetail.StaffPriceGroupID, _
                                                    transDetail.TransactionSummary.fDiscount_Staff, 0, 0)
                iPromotionIndex += 1
            End If

            ' Coupons are written like vouchers but with type code 4, each taking the next index.
            For Each couponDetail As POSTypeClass.CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponDetailList
                POSTransactionSQL.InsertNewRecordPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, transDetail.ComputerID, _
                                    iPromotionIndex, 4, couponDetail.CouponTypeID, couponDetail.CouponID, couponDetail.PriceGroupID, couponDetail.UseAmount, 0, 0)
                iPromotionIndex += 1
            Next

            ' The other-discount row (type code 6) is written when either the amount or the
            ' percent is positive. It stores the summarised discount together with both raw inputs
            ' in the last two columns.
            If (transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Or transDetail.TransactionDiscountDetail.OtherPercentDiscount > 0) Then
                POSTransactionSQL.InsertNewRecordPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, iNewTransactionID, transDetail.TransactionID, transDetail.ComputerID, _
                                                    iPromotionIndex, 6, 0, 0, 0, transDetail.TransactionSummary.fDiscount_OtherSummary, _
                                                    transDetail.TransactionDiscountDetail.OtherPercentDiscount, transDetail.TransactionDiscountDetail.OtherAmountDiscount)
                iPromotionIndex += 1
            End If

            ' Only when frontFunctionID is 4 is the receipt number also written back into the
            ' record transaction, inside the same database transaction.
            If frontFunctionID = 4 Then
                POSTransactionSQL.UpdateReceiptNumberInRecordTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID, receiptNo)
            End If

            trans.Commit()

            ' Success clears resultText so callers can treat a non-empty text as an error message.
            resultText = ""
            Return True
        Catch ex As Exception
            ' Rollback undoes the header row as well, but the ID fetched before BeginTransaction
            ' was already read outside it.
            trans.Rollback()
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores product-set types on orders before a bill-detail print. Each non-empty string is
    ''' passed unchanged to SetProductSetTypeInOrder with its matching set type, and an empty string
    ''' skips that update. The two updates run without a database transaction.
    ''' </summary>
    Friend Sub SetProductSetTypeBackToOldProductSetForPrintBillDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, _
                                                                              ByVal flexibleOrder As String, ByVal commentWithPriceOrder As String)
        If flexibleOrder <> "" Then
            POSTransactionSQL.SetProductSetTypeInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, flexibleOrder, transID, transComID, POSTypeClass.ProductSetType.k_ProductSet_Flexible)
        End If
        If commentWithPriceOrder <> "" Then
            POSTransactionSQL.SetProductSetTypeInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, commentWithPriceOrder, transID, transComID, POSTypeClass.ProductSetType.k_ProductSet_Flexible_WithCommentPrice)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the transaction may be paid. Checks run in order and the first failure
    ''' returns False: staff permission, the computer that printed the trial bill (SyreBexT_1 only),
    ''' zero totals, deposit configuration, then IsTransactionCanCheckBill. When isFromWebService is
    ''' True, the permission check and IsTransactionCanCheckBill are skipped.
    ''' </summary>
    Friend Function CheckValidateForPayment(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                            ByVal isFromWebService As Boolean, ByVal paidStaffID As Integer, _
                                            ByVal paymentOperation As POSTypeClass.ManageOrderOperation, ByRef resultText As String) As Boolean

        If isFromWebService = False Then
            If CanUseThisFunction(clsVariable, transDetail, paymentOperation, paidStaffID, resultText) = False Then
                Return False
            End If
        End If

        ' The main-system setting picks both the closing-computer check and which zero-total rule
        ' applies below.
        Dim mainSystem As POSTypeClass.MainSystemForCompany = FrontUtil.clsUtilData.POSMainSystemCompany
        If mainSystem = POSTypeClass.MainSystemForCompany.SyreBexT_1 Then
            Dim tblInfo As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
            ' No row for the transaction skips the closing-computer check entirely.
            If tblInfo.Rows.Count > 0 Then
                ' CloseComputerID 0 means no computer has closed the bill yet. A non-zero value
                ' equal to this computer also passes.
                If tblInfo.Rows(0).Item("CloseComputerID") <> 0 And tblInfo.Rows(0).Item("CloseComputerID") <> FrontUtil.clsUtilData.POSComputerID Then
                    Select Case transDetail.SaleMode
                        ' In this sale mode a mismatch is not refused: the current receipt number
                        ' is reset and validation continues.
                        Case POSTypeClass.FrontSaleMode.k_SaleMode_SyreBexSpecial
                            POSTransactionSQL.ResetCurrentReceiptNoForSyreBexIndo(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, FrontUtil.clsUtilData.POSMainProperty("FrontSystemType"))
                        Case Else
                            ' Every other sale mode refuses payment when the bill was closed on a
                            ' different computer.
                            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 102, "ไม่สามารถเก็บเงินได้ เนื่องจากไม่ใช่เครื่องเดียวกับที่พิมพ์ใบลองบิล")
                            Return False
                    End Select
                End If
            End If
            ' Zero totals return False with an empty resultText, so the caller gets a refusal with
            ' no message. On SyreBexT_1 an empty order list is also required before refusing.
            ' Elsewhere, zero subtotal and zero product amount are enough.
            If transDetail.TransactionSummary.fSubTotalPrice = 0 And transDetail.TransactionSummary.fTotalProductAmount = 0 And transDetail.OrderList.Count = 0 Then
                resultText = ""
                Return False
            End If
        Else
            If transDetail.TransactionSummary.fSubTotalPrice = 0 And transDetail.TransactionSummary.fTotalProductAmount = 0 Then
                resultText = ""
                Return False
            End If
        End If

        ' Deposit sales need both configured product IDs. If either is 0, payment is refused with
        ' a configuration message.
        If transDetail.SaleMode = POSTypeClass.FrontSaleMode.k_SaleMode_Deposit Then
            If FrontUtil.clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID = 0 Or FrontUtil.clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID = 0 Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 109, "ไม่พบการตั้งค่ารายการมัดจำ/ ยอดที่ชำระแล้ว กรุณาตรวจสอบการตั้งค่าก่อน")
                Return False
            End If
        End If

        If isFromWebService = False Then
            If IsTransactionCanCheckBill(clsVariable, paymentOperation, transDetail, resultText) = False Then
                Return False
            End If
        End If

        ' Reaching here means every enabled check passed, so resultText is cleared.
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the bill can be checked out. In order, it rejects: unconfirmed orders,
    ''' stock-only payment after a normal receipt, a missing or outdated bill-detail print,
    ''' unfinished split bills, and a failed prepaid-card check. Most refusals set a localized
    ''' message, but the prepaid refusal leaves resultText empty.
    ''' </summary>
    Friend Function IsTransactionCanCheckBill(ByVal clsVariable As ClassGlobalVariable, ByVal paymentOperation As POSTypeClass.ManageOrderOperation, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        If transDetail.TransactionSummary.bHasUnFinishOrder = True Then
            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 59, "ยังมีรายการที่ไม่ได้ยืนยันการสั่งเหลืออยู่จึงไม่สามารถให้จ่ายเงินได้")
            Return False
        Else
            Dim mainSystem As POSTypeClass.MainSystemForCompany = FrontUtil.clsUtilData.POSMainSystemCompany
            Dim isStockOnlyOperation As Boolean
            If mainSystem = POSTypeClass.MainSystemForCompany.SyreBexT_1 Then
                ' Stock-only payment is recognised only on SyreBexT_1. On other systems it is
                ' validated like a normal payment, including the print-bill-first rule.
                If paymentOperation = POSTypeClass.ManageOrderOperation.k_PayForStockOnly Then
                    ' For stock-only payment, a non-zero ReceiptID in the stored transaction means
                    ' a normal receipt was already printed, so stock-only is refused. A missing
                    ' row lets it through.
                    Dim tblInfo As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
                    If tblInfo.Rows.Count > 0 Then
                        If tblInfo.Rows(0).Item("ReceiptID") <> 0 Then
                            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 103, "ไม่สามารถให้จ่ายเงินแบบ Stock Only ได้เนื่องจากมีการพิมพ์ใบเสร็จปกติให้ลูกค้าแล้ว")
                            Return False
                        End If
                    End If
                    ' A passing stock-only payment skips the print-bill-first rule below.
                    isStockOnlyOperation = True
                Else
                    isStockOnlyOperation = False
                End If
            Else
                isStockOnlyOperation = False
            End If

            If isStockOnlyOperation = False Then
                ' When the shop requires a bill print before checkout, zero recorded prints
                ' refuses payment.
                If FrontUtil.clsUtilData.POSShopProperty("PrintBillDetailBeforeCheckBill") = 1 Then
                    If POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True) = 0 Then
                        resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 60, "ไม่อนุญาตให้เก็บเงินได้เพราะยังไม่ได้พิมพ์บิลให้ลูกค้าดูก่อน")
                        Return False
                    Else
                        If FrontUtil.clsUtilData.POSCheckNewChangeWhenPrintBillDetail = True Then
                            ' With change checking on, an order change or submit after the last
                            ' print counts as unprinted. The same message 60 overwrites whatever
                            ' HasNewChangeAfterLastPrintBillDetail left in resultText.
                            If HasNewChangeAfterLastPrintBillDetail(clsVariable, transDetail, resultText) = True Then
                                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 60, "ไม่อนุญาตให้เก็บเงินได้เพราะยังไม่ได้พิมพ์บิลให้ลูกค้าดูก่อน")
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

            ' For split transactions, every sibling split must be in one of the four listed
            ' statuses. The first row with any other status stops the loop and refuses payment.
            If transDetail.IsSplitTransaction = True Then
                Dim tblSplitTrans As DataTable = POSTransactionSQL.ListSplitOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                Dim isOtherSplitBillPayBeforeCheckBill As Boolean = False
                For iCount As Integer = 0 To tblSplitTrans.Rows.Count - 1
                    Select Case tblSplitTrans.Rows(iCount)("SplitTransactionStatusID")
                        Case POSTypeClass.SplitTransactionStatusID.k_Split_NewOrder, POSTypeClass.SplitTransactionStatusID.k_Split_ChangeTable, POSTypeClass.SplitTransactionStatusID.k_Split_PayAfterCheckBill, POSTypeClass.SplitTransactionStatusID.k_Split_PayBeforeCheckBill
                            'No action
                        Case Else
                            isOtherSplitBillPayBeforeCheckBill = True
                            Exit For
                    End Select
                Next
                If isOtherSplitBillPayBeforeCheckBill = True Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 91, "ยังมีใบเสร็จที่แยกจากใบเสร็จนี้ยังจ่ายเงินไม่เสร็จ ไม่อนุญาตให้จ่ายเงินใบเสร็จนี้ได้")
                    Return False
                End If
            End If

            ' The prepaid check is consulted only when the feature is on. A refusal returns False
            ' with an empty resultText.
            If FrontUtil.clsUtilData.POSHasPrepaidCardFeature = True Then
                If POSRedeemPoint.POSRewardAndRedeemPoint.Prepaid_CheckCanPayTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail) = False Then
                    resultText = ""
                    Return False
                End If
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the bill has been printed and the later of the latest change-history
    ''' time and the latest order-submit time is strictly after that print. Example: printed 12:00,
    ''' last change 11:50, last submit 12:05 gives 12:05 &gt; 12:00, so True. A change at exactly
    ''' 12:00 gives False.
    ''' </summary>
    Friend Function HasNewChangeAfterLastPrintBillDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim datePrintBillDetail As DateTime = POSTransactionSQL.GetLastPrintBillDetailDateTime(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        ' Nothing for a DateTime is DateTime.MinValue, so a transaction with no recorded print is
        ' never treated as changed.
        If datePrintBillDetail = Nothing Then
            Return False
        Else
            ' tempDateTime starts at MinValue and is raised to each later timestamp, so it ends as
            ' the maximum of the two. If neither source has a value, it stays MinValue and the
            ' result is False.
            Dim tempDateTime As DateTime = Nothing
            Dim dateAlterCode As DateTime = POSTransactionSQL.GetMaxHistoryOfChangeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            If dateAlterCode > tempDateTime Then
                tempDateTime = dateAlterCode
            End If
            Dim dateSubmitOrder As DateTime = POSTransactionSQL.GetMaxSubmitOrderDateTime(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            If dateSubmitOrder > tempDateTime Then
                tempDateTime = dateSubmitOrder
            End If

            If tempDateTime = Nothing Then
                Return False
            Else
                If tempDateTime > datePrintBillDetail Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Prepares transDetail before validation and payment, in a fixed order. First it submits and
    ''' prints pending orders for this sale mode and delivery source. Then it refreshes discounts
    ''' and the summary, inserts price promotions and bonus products, applies the SCD check when the
    ''' feature is on, and adds the deposit product when the transaction came from a deposit. Any
    ''' failing step returns False with its resultText.
    ''' </summary>
    Friend Function ProcessBeforePayment(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        If transDetail.SaleMode = POSTypeClass.FrontSaleMode.k_SaleMode_SyreBexSpecial And transDetail.DeliverySourceID = POSTypeClass.ProductPOSTypeID.k_RestaurantProduct Then
            If SubmitAndPrintOrder(clsVariable, True, transDetail, resultText) = False Then
                Return False
            End If
        End If

        ' The refresh runs before promotion insertion and validation, so the steps after it work
        ' on the transDetail this call updates.
        clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)

        If clsVariable.clsManageOrder.InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(transDetail, resultText) = False Then
            Return False
        End If

        If FrontUtil.clsUtilData.POSHasSCDPromotion = True Then
            clsVariable.clsManageOrder.SCDDiscount_CheckTransactionForSCDDetail(transDetail)
        End If

        ' A FromDepositTransactionID of 0 means the transaction did not come from a deposit, so no
        ' deposit item is added.
        If transDetail.FromDepositTransactionID <> 0 Then
            If DepositTransactionModule.CheckAndInsertAddDepositToProductInTransaction(clsVariable, transDetail, resultText) = False Then
                Return False
            End If
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Asks the user to confirm ending production, then picks the shop's production payment type.
    ''' It returns True only when the user did not answer No and a payment row exists. It then sets
    ''' specificPayTypeID to the first row's TypeID and makes a new PaymentDetail_Data marked as
    ''' paid by the production program. Both parameters are ByRef, so the caller's values change.
    ''' </summary>
    Private Function PaymentProcessForProductionProgram(ByVal clsVariable As ClassGlobalVariable, ByRef specificPayTypeID As Integer, ByRef specificPayTypeData As POSTypeClass.PaymentDetail_Data) As Boolean
        Dim strConfirmEndProduction As String = FrontUtil.POSLanguageFunction.GetLanguageText(1, 116, "คุณต้องการจบการผลิตครั้งนี้ใช่หรือไม่")
        Dim resConfirmEndProduction As DialogResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(strConfirmEndProduction, FrontUtil.POSLanguageFunction.GetLanguageText(1, 117, "ยืนยันการผลิต"))
        ' Only an explicit No resets the type ID to 0. Any other dialog result carries on to the
        ' lookup.
        If resConfirmEndProduction = DialogResult.No Then
            specificPayTypeID = 0
            Return False
        End If

        Dim tblPayment As DataTable = POSDBSQLFront.POSManageTransaction.ProductionProgram_GetPayment(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID)
        ' No configured payment row returns False and leaves specificPayTypeID and
        ' specificPayTypeData unchanged.
        If tblPayment.Rows.Count = 0 Then
            Return False
        Else
            specificPayTypeID = tblPayment.Rows(0)("TypeID")
            specificPayTypeData = New POSTypeClass.PaymentDetail_Data
            specificPayTypeData.PaidBy = "ProductionProgram"
            Return True
        End If
    End Function


    ''' <summary>
    ''' Runs the full interactive payment. A False return is an error or refusal with resultText. A
    ''' True return with payComplete False means nothing was paid, for example a cancelled dialog or
    ''' a declined production confirmation. A True return with payComplete True means FinalizeBill
    ''' ran and transDetail is marked paid.
    ''' </summary>
    Friend Function PayTransactionProcess(ByVal clsVariable As ClassGlobalVariable, ByVal isPayForStockOnly As Boolean, ByVal specificPayTypeID As Integer, ByVal specificPayTypeData As POSTypeClass.PaymentDetail_Data, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef paymentResult As POSTypeClass.Data_PaymentResult, _
                                    ByRef payComplete As Boolean, ByRef resultText As String) As Boolean
        If FrontUtil.clsUtilData.POSFrontProgramFor = FrontUtil.clsUtilData.ProgramFor.k_Production_Program Then
            ' For the production program, the helper supplies the specific pay type. A decline is
            ' reported as a normal, not-completed outcome rather than an error.
            If PaymentProcessForProductionProgram(clsVariable, specificPayTypeID, specificPayTypeData) = False Then
                payComplete = False
                resultText = ""
                Return True
            End If
        End If

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("", " ")
            FrontUtil.clsUtilData.WriteDataToLogFile("Start Payment Process", "")
        End If

        ' Split and service-counter split transactions skip ProcessBeforePayment, validation and
        ' buffet timing. Every other type must pass all three.
        Select Case transDetail.TransactionAddtionalType
            Case POSTypeClass.ManualTransactionAddtionalType.k_SplitTransaction, POSTypeClass.ManualTransactionAddtionalType.k_ServiceCounterSplitTransaction
                'No action
            Case Else
                If ProcessBeforePayment(clsVariable, transDetail, resultText) = False Then
                    Return False
                End If
        End Select

        ' The operation value is used only for validation, where stock-only payment changes the
        ' receipt and print-bill rules.
        Dim paymentOperation As POSTypeClass.ManageOrderOperation
        If isPayForStockOnly = True Then
            paymentOperation = POSTypeClass.ManageOrderOperation.k_PayForStockOnly
        Else
            paymentOperation = POSTypeClass.ManageOrderOperation.k_PayTransaction
        End If

        payComplete = False

        ' Validation is done as the currently logged-in staff member.
        Dim paidStaffID As Integer = FrontUtil.clsUtilData.POSStaffData.iStaffID

        Select Case transDetail.TransactionAddtionalType
            Case POSTypeClass.ManualTransactionAddtionalType.k_SplitTransaction, POSTypeClass.ManualTransactionAddtionalType.k_ServiceCounterSplitTransaction
                'No Action
            Case Else
                If CheckValidateForPayment(clsVariable, transDetail, False, paidStaffID, paymentOperation, resultText) = False Then
                    Return False
                End If

                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Refresh Discount And Summary Before Receive Payment", "")
                End If

                ' With the buffet feature on, buffet start and end times are set here. A failure
                ' stops payment before any money is taken.
                If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    If SetStartEndBuffetTimeWhenPrintBillDetail(clsVariable, transDetail, resultText) = False Then
                        Return False
                    End If
                End If
        End Select


        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Finish Refresh Discount And Summary Before Receive Payment", "")
        End If

        'Display total price to display monitor
        FrontDisplayDevice.FrontDisplayDevice.DisplayTotalPriceToDisplayDevice(transDetail.TransactionSummary.fTotalProductAmount, transDetail.TransactionSummary.fGrandTotalPrice)

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Display Payment Dialog", "")
        End If

        Dim tblOrderPayDetail As New List(Of POSTypeClass.PaymentDetail_Data)
        Dim staffID As Integer
        Dim nMachineNo As Integer
        Dim nMachineUseCn As Integer
        ' A specificPayTypeID of 0 opens the normal or stock-only payment dialog, which reports
        ' payComplete and staffID. A non-zero ID pays directly with that type, sets neither, and
        ' leaves staffID at its default.
        If specificPayTypeID = 0 Then
            If isPayForStockOnly = False Then
                If clsVariable.clsPayment.PayTransaction(transDetail, tblOrderPayDetail, staffID, nMachineNo, nMachineUseCn, payComplete, resultText) = False Then
                    Return False
                End If
            Else
                If clsVariable.clsPayment.StockOnlyPayTransaction(transDetail, tblOrderPayDetail, staffID, nMachineNo, nMachineUseCn, payComplete, resultText) = False Then
                    Return False
                End If
            End If
        Else
            If clsVariable.clsPayment.FastPaymentBySpecificPayment(transDetail, specificPayTypeID, specificPayTypeData, tblOrderPayDetail, nMachineNo, nMachineUseCn, resultText) = False Then
                Return False
            End If
        End If

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Receive Payment Detail", "")
        End If

        ' An unfinished dialog payment returns without finalizing. A specific-type payment reaches
        ' FinalizeBill even though payComplete was not set by it.
        If payComplete = False And specificPayTypeID = 0 Then
            payComplete = False
            resultText = ""
            Return True
        Else
            'Finalize Bill
            If FinalizeBill(clsVariable, transDetail, tblOrderPayDetail, staffID, nMachineNo, nMachineUseCn, False, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSComputerID, _
                        paymentResult, resultText) = False Then
                Return False
            End If

            ' The web-service send runs only after FinalizeBill succeeded. If it fails, False
            ' reaches the caller after the bill has been finalized, and payComplete is left False.
            Select Case transDetail.TransactionAddtionalType
                Case POSTypeClass.ManualTransactionAddtionalType.k_ServiceCounterSplitTransaction
                    'No action

                Case POSTypeClass.ManualTransactionAddtionalType.k_FullTransaction
                    If POSCAsianFeature.POSCACFeature.SendCounterServiceInvoiceDetailToWebService(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, paymentResult.szReceiptNo, tblOrderPayDetail, resultText) = False Then
                        Return False
                    End If
            End Select

            ' payComplete and IsPaymentComplete are set only after finalizing and, for full
            ' transactions, the web-service send both succeed.
            payComplete = True
            transDetail.IsPaymentComplete = True

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Finish Payment Process", " ")
            End If

            resultText = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' Pays the transaction in cash for the given amount through clsPayment.FastPayTransaction,
    ''' with no payment dialog and no total sent to the display device. Here only k_SplitTransaction
    ''' skips ProcessBeforePayment. Service-counter splits still run it, but, like plain splits,
    ''' they skip validation and buffet timing.
    ''' </summary>
    Friend Function FastPayTransactionProcess(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal cashPaymentAmount As Decimal, ByRef paymentResult As POSTypeClass.Data_PaymentResult, ByRef payComplete As Boolean, ByRef resultText As String) As Boolean
        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("", " ")
            FrontUtil.clsUtilData.WriteDataToLogFile("Start Fast Payment Process", "")
        End If

        Select Case transDetail.TransactionAddtionalType
            Case POSTypeClass.ManualTransactionAddtionalType.k_SplitTransaction
                'No action

            Case Else
                If ProcessBeforePayment(clsVariable, transDetail, resultText) = False Then
                    Return False
                End If
        End Select

        Dim paidStaffID As Integer = FrontUtil.clsUtilData.POSStaffData.iStaffID
        Select Case transDetail.TransactionAddtionalType
            Case POSTypeClass.ManualTransactionAddtionalType.k_SplitTransaction, POSTypeClass.ManualTransactionAddtionalType.k_ServiceCounterSplitTransaction
                'No Action
            Case Else
                ' Validation uses the fast-pay operation, so the stock-only exceptions in
                ' IsTransactionCanCheckBill never apply here.
                If CheckValidateForPayment(clsVariable, transDetail, False, paidStaffID, POSTypeClass.ManageOrderOperation.k_FastPayTransaction, resultText) = False Then
                    Return False
                End If

                If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    If SetStartEndBuffetTimeWhenPrintBillDetail(clsVariable, transDetail, resultText) = False Then
                        Return False
                    End If
                End If
        End Select


        Dim tblOrderPayDetail As New List(Of POSTypeClass.PaymentDetail_Data)
        ' staffID is never assigned in this method, so FinalizeBill receives its default value of
        ' 0.
        Dim staffID As Integer
        Dim nMachineNo As Integer
        Dim nMachineUseCn As Integer
        ' A True result from FastPayTransaction always goes on to FinalizeBill; there is no
        ' not-completed outcome on this path.
        If clsVariable.clsPayment.FastPayTransaction(transDetail, cashPaymentAmount, tblOrderPayDetail, nMachineNo, nMachineUseCn, resultText) = False Then
            Return False
        Else
            'Finalize Bill
            If FinalizeBill(clsVariable, transDetail, tblOrderPayDetail, staffID, nMachineNo, nMachineUseCn, False, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSComputerID, _
                        paymentResult, resultText) = False Then
                Return False
            End If

            ' Full transactions send invoice detail to the web service using the receipt number
            ' from FinalizeBill. A send failure returns False after the bill is already finalized.
            Select Case transDetail.TransactionAddtionalType
                Case POSTypeClass.ManualTransactionAddtionalType.k_ServiceCounterSplitTransaction
                    'No Action
                Case POSTypeClass.ManualTransactionAddtionalType.k_FullTransaction
                    If POSCAsianFeature.POSCACFeature.SendCounterServiceInvoiceDetailToWebService(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, paymentResult.szReceiptNo, tblOrderPayDetail, resultText) = False Then
                        Return False
                    End If
            End Select

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Finish Fast Payment Process", " ")
            End If

            ' Success is marked only after finalizing and any web-service send succeed, matching
            ' PayTransactionProcess.
            payComplete = True
            transDetail.IsPaymentComplete = True

            resultText = ""
            Return True
        End If
    End Function
End Module
