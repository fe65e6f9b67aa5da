' Completes payment of a bill. FinalizeBill first runs pre-payment adjustments: deposits,
' promotion conversion and loyalty cards. It then totals the payments, opens the cash drawer and
' updates the customer display, and records other-income and cash-in data before handing the
' transaction to clsPayment.FinalizeTransaction. After that call succeeds it runs the follow-up
' steps: the Aot export codes, kitchen printing, KDS, delivery time, clone totals, loyalty upload,
' buffet, split, the GP calculation, the CRM log and deposit cash. Failures return False, usually
' with resultText set. Exceptions inside the Try block and Aot code failures also call
' UpdateTransactionStatus. The kitchen-print branch calls CheckAndCreateQueueNameAtPayment, which
' adds a queue name only when the transaction has none.
Partial Module TransactionModule

    ''' <summary>
    ''' Returns True only if every checked step succeeds. payResult is assigned only once the early
    ''' checks and pre-finalize steps pass, so a failure before that point leaves the caller's value
    ''' untouched. When fromWebService is True, these steps are skipped: the loyalty-card check, the
    ''' drawer, the display, the loyalty upload and the deposit-cash update. Some follow-up calls
    ''' have their results ignored, so their failures do not change the return value.
    ''' </summary>
    Friend Function FinalizeBill(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal arrayPaymentDetail As List(Of POSTypeClass.PaymentDetail_Data), ByVal paidStaffID As Integer, ByVal isPrintReceipt As Boolean, ByVal noPrintInternetAccount As Integer, ByVal fromWebService As Boolean, ByVal cashierComID As Integer, ByVal closeSessionID As Integer, ByVal payFromComID As Integer, ByRef payResult As POSTypeClass.Data_PaymentResult, ByRef resultText As String) As Boolean
        ' Sale mode 4 needs a deposit transaction written first. If that fails, the method stops
        ' before any payment data is touched.
        If (transDetail.SaleMode = 4) Then
            If (DepositTransactionModule.AddDepositTransactionWhenPaymentTransaction(clsVariable, paidStaffID, arrayPaymentDetail, transDetail, resultText) = False) Then
                Return False
            End If
        End If

        ' Converts N-promotion orders into bonus products when the conversion setting is on. A
        ' failure aborts the whole payment.
        If (FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True) Then
            If (clsVariable.clsManageOrder.Discount_ConvertNPromotionOrderToBonusProduct(transDetail, True) = False) Then
                Return False
            End If
        End If

        ' The loyalty card is attached to the transaction only for local payments, never for
        ' web-service calls.
        If (fromWebService = False) Then
            If (FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True) Then
                FrontUtil.clsUtilData.POSPTTProperty.TELROMEXLoyalty_CheckAndInsertLoyaltyCardForTransaction(transDetail, arrayPaymentDetail)
            End If
        End If
        ' A nonzero value triggers OtherReceipt_ResetExcludeVATAndServiceCharge after the loop. It
        ' holds the first nonzero skip code from an other-receipt payment, but a non-VAT PMS
        ' payment sets it to 3 whatever came before. For example, other receipts with codes 0 then
        ' 2 give 2, while code 1 plus a non-VAT PMS payment gives 3.
        Dim skipCalOTRData As Integer = 0
        Try
            Dim hasOpenDrawer As Boolean = False
            ' Cleared so the flag reflects only the payments in this call; the loop sets it again
            ' if any payment is an other receipt.
            transDetail.IsOtherReceipt = False
            Dim totalPayPrice As Decimal = 0
            Dim totalCashChange As Decimal = 0
            ' Both arrays start empty (upper bound -1) and grow together, so index i pairs a
            ' cash-in product ID with the PayPrice of the same payment.
            Dim otherReceiptHasCashInProductIDArray(-1) As Integer
            Dim otherReceiptHasCashInPriceArray(-1) As Decimal

            For Each paymentDetail As POSTypeClass.PaymentDetail_Data In arrayPaymentDetail
                'edit isOpenDrawer by property
                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 132, 0) = 1 And paymentDetail.IsOpenDrawer = True Then
                    If paymentDetail.PayPrice <= 0 Then
                        paymentDetail.IsOpenDrawer = False
                    End If
                End If

                ' A single payment flagged for the drawer is enough to open it once after the
                ' loop.
                If paymentDetail.IsOpenDrawer = True Then
                    hasOpenDrawer = True
                End If

                If paymentDetail.IsOtherReceipt = True Then
                    transDetail.IsOtherReceipt = True
                    If skipCalOTRData = 0 Then
                        skipCalOTRData = paymentDetail.OtherReceiptSkipCalculateExcludeVATAndServicecharge
                    End If

                    If paymentDetail.OtherReceiptHasCashInProductID <> 0 Then
                        ' Using Length as the new upper bound adds exactly one slot. For example,
                        ' length 2 becomes upper bound 2, so length 3, and the value goes into
                        ' index 2.
                        ReDim Preserve otherReceiptHasCashInProductIDArray(otherReceiptHasCashInProductIDArray.Length)
                        otherReceiptHasCashInProductIDArray(otherReceiptHasCashInProductIDArray.Length - 1) = paymentDetail.OtherReceiptHasCashInProductID
                        ReDim Preserve otherReceiptHasCashInPriceArray(otherReceiptHasCashInPriceArray.Length)
                        otherReceiptHasCashInPriceArray(otherReceiptHasCashInPriceArray.Length - 1) = paymentDetail.PayPrice
                    End If
                Else
                    ' PMS payments only matter for payments that are not other receipts, and only
                    ' when the hotel system is on.
                    If FrontUtil.clsUtilData.POSHasPMSHotelSystem = True Then
                        If paymentDetail.IsPMSPayment = True And paymentDetail.IsVAT = False Then
                            'สินค้าที่มาจาก PMS รวมภาษีค่าบริการจาก PMS ไปด้วยแล้ว
                            skipCalOTRData = 3
                        End If
                    End If
                End If

                ' Cash payments (PayTypeID 1) always add their change. Other pay types add it only
                ' when IsDisplayCashChange is set.
                totalPayPrice = totalPayPrice + paymentDetail.PayPrice
                If paymentDetail.PayTypeID = 1 Then
                    'Cash
                    totalCashChange = totalCashChange + paymentDetail.CashChange
                Else
                    If paymentDetail.IsDisplayCashChange = True Then
                        totalCashChange = totalCashChange + paymentDetail.CashChange
                    End If
                End If
            Next
            ' The display figure is the paid prices plus the change. For example, PayPrice 80 with
            ' CashChange 20 shows 100.
            totalPayPrice += totalCashChange

            ' The drawer opens before FinalizeTransaction runs, and only for local calls.
            If hasOpenDrawer = True And fromWebService = False Then
                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Open Cash Drawer", "")
                End If

                FrontUtil.clsUtilData.OpenCashDrawer()
            End If

            If fromWebService = False Then
                ' Sends the product amount, grand total, tendered amount and change to the
                ' customer display.
                FrontDisplayDevice.FrontDisplayDevice.DisplayPaymentToDisplayDevice(transDetail.TransactionSummary.fTotalProductAmount, transDetail.TransactionSummary.fGrandTotalPrice, totalPayPrice, totalCashChange)
            End If

            'ALTERPOS-727
            clsVariable.clsManageOrder.CheckAndReCreateOrderDetailPriceCalculateTemp(transDetail)

            'Check is has create other income
            Dim hasCreateOtherIncome As Boolean = False
            ' One entry with IncomeID -1 is enough to trigger
            ' OtherIncome_AddOtherIncomeForPayment, so the scan stops at the first match.
            For Each dtOtherIncome As POSTypeClass.Data_OtherIncome In transDetail.OtherIncomeList
                If dtOtherIncome.IncomeID = -1 Then
                    hasCreateOtherIncome = True
                    Exit For
                End If
            Next
            If hasCreateOtherIncome = True Then
                If clsVariable.clsManageOrder.OtherIncome_AddOtherIncomeForPayment(transDetail, resultText) = False Then
                    Return False
                End If
            End If

            'Reset Other Receipt Exclude VAT Service Charge
            If skipCalOTRData <> 0 Then
                ' Passes the chosen skip code, for example 3 for non-VAT PMS payments. A failure
                ' aborts before finalizing.
                If clsVariable.clsManageOrder.OtherReceipt_ResetExcludeVATAndServiceCharge(transDetail, skipCalOTRData, resultText) = False Then
                    Return False
                End If
            End If

            ' Runs only when the buffet feature and the save-customer-by-buffet-product setting
            ' are both nonzero.
            If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And FrontUtil.clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
                clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(transDetail)
            End If

            ' Existing cash-in rows for this transaction are deleted before inserting, so
            ' finalizing again does not duplicate them. One row is written per collected product
            ' ID with its price, tagged with the current session, computer and date. The insert
            ' result is not checked.
            If otherReceiptHasCashInProductIDArray.Length > 0 Then
                Dim clsCashInCashOut As New POSCashInOutModule.POSCashInOutModule(clsVariable.POSDBUtil, clsVariable.POSConn)
                clsCashInCashOut.DeleteCashInCashOutDataFromTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
                clsCashInCashOut.InsertCashInCashOutDataFromTransaction(otherReceiptHasCashInProductIDArray, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSComputerID, otherReceiptHasCashInPriceArray, FrontUtil.clsUtilData.POSCurrentDate, "From Other Receipt ", 0, True, transDetail.TransactionID, transDetail.ComputerID)
            End If

            ' A fresh result object is created here, so FinalizeTransaction and the steps below
            ' fill an empty one.
            payResult = New POSTypeClass.Data_PaymentResult
            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Start Finalize Transaction", "")
            End If

            ' This is the central commit step. Everything below it assumes the transaction was
            ' finalized.
            If clsVariable.clsPayment.FinalizeTransaction(transDetail,
                                                          closeSessionID,
                                                          cashierComID,
                                                          payFromComID,
                                                          paidStaffID,
                                                          arrayPaymentDetail,
                                                          payResult,
                                                          resultText) = False Then
                ' The cash-in rows inserted above are removed again, so a failed finalize leaves
                ' none behind.
                If otherReceiptHasCashInProductIDArray.Length > 0 Then
                    Dim clsCashInCashOut As New POSCashInOutModule.POSCashInOutModule(clsVariable.POSDBUtil, clsVariable.POSConn)
                    clsCashInCashOut.DeleteCashInCashOutDataFromTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
                End If
                Return False
            End If
            ' The receipt-print flag is passed straight through from the caller.
            payResult.bIsPrintReceipt = isPrintReceipt
            ' A count of zero or less disables printing of the wireless account. For example, 2
            ' turns it on and prints 2 copies.
            If noPrintInternetAccount <= 0 Then
                payResult.bIsPrintWirelessAccount = False
                payResult.iNoPrintWirelessAccount = 0
            Else
                payResult.bIsPrintWirelessAccount = True
                payResult.iNoPrintWirelessAccount = noPrintInternetAccount
            End If

            ' This stores the same List object the caller passed, not a copy.
            payResult.arrayTransactionPayment = arrayPaymentDetail

            If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                FrontUtil.clsUtilData.WriteDataToLogFile("End Finalize Transaction", "")
            End If
            ' For the Aot export type a code is requested and then confirmed. If either step
            ' fails, the already-finalized transaction goes through UpdateTransactionStatus, the
            ' error is shown in a dialog, and the method returns False.
            If FrontUtil.clsUtilData.POSExportToOtherSystem.ExportForSystemType = POSTypeClass.ExportDataToOtherSystemType.Aot Then
                Dim newRCCode As String = ""
                If FrontUtil.clsUtilData.POSExportToOtherSystem.AOT_RequestRCCode(transDetail.TransactionID,
                                                                                  transDetail.ComputerID,
                                                                                  True,
                                                                                  2,
                                                                                  transDetail.IsOtherReceipt,
                                                                                  paidStaffID,
                                                                                  "",
                                                                                  newRCCode,
                                                                                  resultText) = False Then

                    POSDBSQLFront.POSManageTransaction.UpdateTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, 1)
                    ' Builds the message from localized text 71/3 plus the step name and the text
                    ' returned by the request.
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(71, 3, "ไม่อนุญาตให้ทำการจ่ายเงินใบเสร็จนี้ได้เนื่องจากไม่สามารถขอค่า RCCode จากทาง AOT ได้") & " : RequestROCode : " & resultText
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(resultText,
                                                                                           FrontUtil.POSLanguageFunction.GetLanguageText(71, 2, "ผิดพลาด"),
                                                                                           MessageBoxIcon.Exclamation)
                    ' Emptied because the message was already shown here.
                    resultText = ""
                    Return False
                End If

                ' The confirm step runs only after a successful request, and its failure handling
                ' is the same, with a different step label.
                If FrontUtil.clsUtilData.POSExportToOtherSystem.AOT_ConfirmRCCode(transDetail.TransactionID, transDetail.ComputerID, 2, resultText) = False Then
                    POSDBSQLFront.POSManageTransaction.UpdateTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, 1)
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(71, 3, "ไม่อนุญาตให้ทำการจ่ายเงินใบเสร็จนี้ได้เนื่องจากไม่สามารถขอค่า RCCode จากทาง AOT ได้") & " : ConfirmRCCode : " & resultText
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(resultText,
                                                                                           FrontUtil.POSLanguageFunction.GetLanguageText(71, 2, "ผิดพลาด"),
                                                                                           MessageBoxIcon.Exclamation)
                    resultText = ""
                    Return False
                End If
            End If

            'edit 22/4/2557
            If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 2 Then
                ' For web-service calls the global POSComputerID is switched to payFromComID
                ' before the queue name and the kitchen printing. Those steps therefore use the
                ' paying computer's ID.
                If fromWebService = True Then
                    If FrontUtil.clsUtilData.POSComputerID <> payFromComID Then
                        FrontUtil.clsUtilData.POSComputerID = payFromComID
                    End If
                End If
                'เติม Queue name หลัง จัดการเรื่อง computer id ให้เรียบร้อย
                'edit 23/5/2557
                CheckAndCreateQueueNameAtPayment(clsVariable, transDetail)

                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Start Print Order To Kitchen At Payment", "")
                End If

                ' The product set type is switched to normal before SubmitAndPrintProduct and back
                ' afterwards, bracketing the print. The print's result is not checked, so a print
                ' failure does not fail the payment.
                POSTransactionSQL.ResetSetNormalProductSetTypeBackToCommentWithPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                clsVariable.clsManageOrder.SubmitAndPrintProduct(True,
                                                                 FrontUtil.clsUtilData.POSStaffData,
                                                                 False,
                                                                 transDetail,
                                                                 resultText)
                POSTransactionSQL.ResetSetProductSetTypeForCommentWithPrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

                ' When the job-order-to-database feature is on, the print manager is also notified
                ' with the paying staff and table.
                If FrontUtil.clsUtilData.POSJobOrderToDBFeature <> 0 Then
                    FrontUtil.clsUtilData.SendMessageToPrintManager(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, FrontUtil.clsUtilData.POSComputerID, paidStaffID, transDetail.TableID, "")
                End If

                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Finish Print Order To Kitchen At Payment", "")
                End If
            End If

            ' Checker system type 3 uses KDS. The first sale-mode row that matches this
            ' transaction and has InsertDataToKDSTransactionAfterPaid = 1 inserts the KDS
            ' transaction and a refresh, then the loop exits, so at most one insert happens.
            If FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem") = 3 Then
                For i As Integer = 0 To FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                    If transDetail.SaleMode = FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows(i)("SaleMode") And FrontUtil.clsUtilData.POSKDSSaleModeProperty.Rows(i)("InsertDataToKDSTransactionAfterPaid") = 1 Then
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_InsertNewKDSTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                        clsVariable.clsManageOrder.InsertKDSRefreshDataForDisplayQueueAndSendMessage(transDetail.TransactionID, transDetail.ComputerID)
                        Exit For
                    End If
                Next

                ' Runs only if the header table has a TransactionReferenceNo column. The reference
                ' string is built from the receipt fields of the first transaction row, and the
                ' header is marked paid with 1.
                If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(clsVariable.POSDBUtil, clsVariable.POSConn, "KDS_OrderProcessHeaderFront", "TransactionReferenceNo") = True Then
                    Dim dtOrg As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
                    If dtOrg.Rows.Count > 0 Then
                        Dim refNo As String = pRoMiSeUtil.pRoMiSeUtil.CreateStringForPrintDepositDeliveryBarCode(CInt(dtOrg.Rows(0)("CloseComputerID")), CInt(dtOrg.Rows(0)("DocType")), CStr(dtOrg.Rows(0)("ReceiptYear")), CInt(dtOrg.Rows(0)("ReceiptMonth")), CInt(dtOrg.Rows(0)("ReceiptID")))
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateTransactionReferenceNoAndIsPaidInHeader(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, refNo, 1)
                    End If
                End If
            End If

            ' Sale mode 3 stamps the delivery complete time using the database server's clock,
            ' formatted for MySQL, rather than the local clock.
            If transDetail.SaleMode = 3 Then
                Dim newTimeComplete As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
                DeliverySQL.UpdateCompleteTimeInDelivery(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, newTimeComplete)
            End If

            ' A copied transaction from another sale date needs that day's session totals
            ' recalculated for the source shop. A source row with the current date is left alone.
            If transDetail.IsFromOtherTransaction = 1 And FrontUtil.clsUtilData.POSCloneTransactionType = POSTypeClass.CloneTransactionType.Copy Then
                Dim dtFromTransactionData As DataTable = POSDBSQLFront.POSManageTransaction.GetCloneFromTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                If dtFromTransactionData.Rows.Count <> 0 Then
                    If dtFromTransactionData.Rows(0)("SaleDate") <> FrontUtil.clsUtilData.POSCurrentDate Then
                        clsVariable.clsManageSession.ReCalculateTotalReceiptAndSalePriceInSessionEndDay(CDate(dtFromTransactionData.Rows(0)("SaleDate")), CInt(dtFromTransactionData.Rows(0)("ShopID")), True)
                    End If
                End If
            End If

            ' A failed loyalty upload shows its message only when it is not blank, then returns
            ' False even though the transaction is already finalized. resultText is not set on
            ' this path.
            If FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True And fromWebService = False Then
                Dim resultMsg As String = ""
                If FrontUtil.clsUtilData.POSPTTProperty.TELROMEXLoyalty_SendLoyaltyDataToWebservice(transDetail.TransactionID, transDetail.ComputerID, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSComputerID, resultMsg) = False Then
                    If Trim(resultMsg) <> "" Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(resultMsg, "Error", MessageBoxIcon.Warning)
                    End If
                    Return False
                End If
            End If

        Catch ex As Exception
            ' The full exception text goes to resultText, the error table and the log, and the
            ' transaction status is updated. Steps after End Try are outside this handler.
            resultText = ex.ToString
            Dim strError As String = "Error In FinalizeBill For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & " : " & ex.ToString
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)
            FrontUtil.clsUtilData.WriteDataToLogFile(strError, " ")

            POSDBSQLFront.POSManageTransaction.UpdateTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, 1)
            Return False
        End Try

        ' Buffet orders are handled after payment only when auto-close after paid is off. The call
        ' may write to resultText, but its result is ignored.
        If FrontUtil.clsUtilData.POSBuffet_AddOrderAfterPaidTransaction <> 0 And FrontUtil.clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            clsVariable.clsManageOrder.Buffet_ManageOrderDataAfterPaidTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
        End If

        ' Only a split transaction with a nonzero source ID updates the split state of its source
        ' transaction.
        If transDetail.IsSplitTransaction = True And transDetail.SplitFromTransactionID <> 0 Then
            CheckAndUpdateIsSplitTransaction(clsVariable, transDetail.SplitFromTransactionID, transDetail.SplitFromComputerID, transDetail.TransactionID, transDetail.ComputerID, True)
        End If

        ' The GP order calculation runs after the Try block, so an exception here is not caught by
        ' the handler above. A False result aborts with resultText from the calculation.
        If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.GP Then
            If POSCalculateGPOrderModule.POSCalculateGPOrder.CalculateOrderDetailForGP(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, FrontUtil.clsUtilData.POSCurrentDate, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.POSServiceCharge, FrontUtil.clsUtilData.POSServiceChargeType, True, resultText) = False Then
                Return False
            End If
        End If

        ' With the CRM feature on, a sync log row of type 1 is queued for this transaction.
        If FrontUtil.clsUtilData.POSCRMFeature = True Then
            POSTransactionSQL.InsertLog_SynTrans(clsVariable.POSDBUtil, clsVariable.POSConn, 1, transDetail.TransactionID, transDetail.ComputerID, 0, "")
        End If

        'ALTERPOS-327
        If FrontUtil.clsUtilData.POSDepositCashSetting.HasDepositCashFeature = True And fromWebService = False Then
            ' Deposit cash amounts are updated from the payment list, for local calls only.
            DepositCashModule.UpdateCashAmountWhenFinishPayment(clsVariable, arrayPaymentDetail)
        End If

        ' Cleared because earlier steps such as the buffet call may have left text in it even
        ' though they succeeded.
        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Does nothing if the transaction already has a queue name or PrintToKitchen is not 2. Sale
    ''' mode 1 gets a queue name only on the FastFood interface with FastFoodType 2; every other
    ''' sale mode gets one. transDetail is passed ByRef so CreateQueueNameInTransaction can update
    ''' the caller's copy.
    ''' </summary>
    Friend Sub CheckAndCreateQueueNameAtPayment(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail)
        If transDetail.QueueName <> "" Then
            Exit Sub
        End If

        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") <> 2 Then
            Exit Sub
        End If

        Dim hasQueueName As Boolean = False
        Select Case transDetail.SaleMode
            Case 1
                'is self service
                If FrontUtil.clsUtilData.POSCurrentInterface = POSTypeClass.ShopType.FastFood And FrontUtil.clsUtilData.POSShopProperty("FastFoodType") = 2 Then
                    hasQueueName = True
                End If
            Case Else
                hasQueueName = True
        End Select

        If hasQueueName = False Then
            Exit Sub
        End If

        If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
            FrontUtil.clsUtilData.WriteDataToLogFile("Create Queue Name At Payment", "")
        End If
        CreateQueueNameInTransaction(clsVariable, transDetail)
    End Sub
End Module
