' Prints a transaction's bill detail (a pre-payment bill) and checks whether a sales session may
' be closed at the current time. PrintBillDetailProcess prepares the transaction, checks
' permission, records the print count and history with retries, prints or collects the lines, and
' then undoes its temporary changes. Between the product set change and the final restore, every
' failure path must call SetProductSetTypeBackToOldProductSetForPrintBillDetail.
' CheckCanCloseSessionAtCurrentTime reads a start and end time from shop properties and asks
' IsCurrentTimeInHourMinuteRange whether the current time falls inside that window, which may wrap
' past midnight.
Imports System.Windows.Forms
Imports POSTypeClass
Imports POSMySQL
Imports XPTable.Models
Imports POSMySQL.POSControl
Imports FrontUtil
Imports FrontUtil.FrontUtilityClass
Imports FrontUtil.POSLanguageFunction


Partial Module TransactionModule

    ''' <summary>
    ''' Returns True with resultID 0 and empty resultText on success. On failure it returns False
    ''' with resultID 99, or 10000 when the history save fails three times, and a message in
    ''' resultText. printBillDetailList is replaced by a new list before printing and is filled only
    ''' when isOnlyGetPrintBilllDetailList is True.
    ''' </summary>
    Friend Function PrintBillDetailProcess(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal skipCheckAuthorize As Boolean, ByVal fromWebReason As Data_POSAuthorize _
                                            , ByVal printFrom As PrintBillFrom, ByVal forWebServiceCheckAuthorizeOnly As Boolean, ByVal isOnlyGetPrintBilllDetailList As Boolean, ByRef printBillDetailList As List(Of PrintReceiptOrder_Data) _
                                            , ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim authorizeData As New Data_POSAuthorize
        Dim AuthorizeStaffID As Integer
        Dim isHaveOrderInTransaction As Boolean
        Dim isSuccess As Boolean
        Dim otherAmountDiscount As Decimal
        Dim printerTable As DataTable
        Dim isUsePrinter As Boolean
        Dim i As Integer

        ' PrintManager calls never go through the permission checks; the authorize data they use
        ' is taken from fromWebReason further down.
        If printFrom = PrintBillFrom.PrintManager Then skipCheckAuthorize = True

        ' When orders are still unsubmitted, they are submitted and printed first, but only if
        ' none of them has a real printer; if the query returns no rows, isUsePrinter stays True
        ' and the submit still runs.
        If FrontUtil.clsUtilData.POSExportMemberTextFileWhenFinishPayment <> 0 Then
            If transDetail.TransactionSummary.bHasUnFinishOrder = True Then
                printerTable = POSTransactionSQL.GetAllPrinterIDFromUnSubmitOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                isUsePrinter = True
                For i = 0 To printerTable.Rows.Count - 1
                    ' Null and empty PrinterID values are turned into "-1" first, so the
                    ' comparison below never meets a DBNull.
                    If IsDBNull(printerTable.Rows(i)("PrinterID")) = True Then
                        printerTable.Rows(i)("PrinterID") = "-1"

                    ElseIf printerTable.Rows(i)("PrinterID") = "" Then
                        printerTable.Rows(i)("PrinterID") = "-1" 'no print bill tell kitchen
                    End If

                    If printerTable.Rows(i)("PrinterID") <> "-1" Then
                        isUsePrinter = False
                        Exit For
                    End If

                Next

                If isUsePrinter = True Then
                    SubmitAndPrintOrder(clsVariable, True, transDetail, resultText)
                End If
            End If
        End If

        ' Front prints with sale mode 3 and delivery source 1 submit and print pending orders
        ' before the bill is built.
        If printFrom = PrintBillFrom.Front Then
            If transDetail.SaleMode = 3 And transDetail.DeliverySourceID = 1 Then
                SubmitAndPrintOrder(clsVariable, True, transDetail, resultText)
            End If
        End If

        ' The authorizing staff starts as the logged-in staff and may be replaced by whoever
        ' authorizes in the dialog below.
        AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID

        If skipCheckAuthorize = False Then
            If CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.PRINT_BILL_DETAIL, AuthorizeStaffID, resultText) = False Then
                If clsVariable.FromWebService = True Then
                    resultText = "Can not use this function : " & vbLf & resultText
                End If
                resultID = 99
                Return False
            End If
        End If

        ' An order counts only if its status is 1, 2, 5 or 6; a list holding only other statuses
        ' is treated like an empty one.
        If transDetail.OrderList.Count = 0 Then
            isHaveOrderInTransaction = False
        Else
            isHaveOrderInTransaction = False
            For Each tempOrder In transDetail.OrderList
                Select Case tempOrder.iOrderStatus
                    Case 1, 2, 5, 6
                        isHaveOrderInTransaction = True
                        Exit For
                End Select
            Next
        End If

        ' All three must hold for the rejection: zero subtotal, no counted order and zero other
        ' income; a transaction with only other income can still print.
        If transDetail.TransactionSummary.fSubTotalPrice = 0 And isHaveOrderInTransaction = False And transDetail.TransactionSummary.fOtherIncomeSummary = 0 Then
            If clsVariable.FromWebService = True Then
                resultText = "No Order For This Transaction"
            Else
                resultText = "No Order For This Transaction"
            End If
            resultID = 99
            Return False
        End If

        ' Printing is refused only when the computer property is 0 and the shop property is not 1;
        ' either setting alone enables it.
        If clsUtilData.POSComputerProperty("PrintBillDetail") = 0 And clsUtilData.POSShopProperty("PrintBillDetailBeforeCheckBill") <> 1 Then
            If clsVariable.FromWebService = False Then
                resultText = "No Print Bill Detail Feature is set"
            Else
                resultText = "No Print Bill Detail Feature is set"
            End If
            resultID = 99
            Return False
        End If

        ' Discounts and the summary are recalculated before promotion details are inserted, so the
        ' inserted rows and the printed totals use current amounts.
        clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)

        If clsVariable.clsManageOrder.InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(transDetail, resultText) = False Then
            resultID = 99
            Return False
        End If

        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
            'if shop is buffet, must set No Customer = 1 for Buffet Product Type
            clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(transDetail)
        End If

        authorizeData.AuthorizeStaffID = AuthorizeStaffID

        ' Counts earlier bill detail prints. It is raised by one further down to become this
        ' print's number; for example, two earlier prints give 2, and this print is stored and
        ' printed as 3.
        Dim totalOrderPrintBill As Integer = POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)

        If skipCheckAuthorize = False Then
            Dim mustCheckNewOrder As Boolean
            ' Mode 2 asks for authorization only on a reprint, and it skips the request when
            ' change checking is on and the transaction changed after the last print. Mode 4
            ' always asks. Any other value never asks.
            Select Case clsUtilData.POSComputerProperty("PrintBillDetail")
                Case 2
                    If totalOrderPrintBill > 0 Then
                        mustCheckNewOrder = True
                        If clsUtilData.POSCheckNewChangeWhenPrintBillDetail = True Then
                            If HasNewChangeAfterLastPrintBillDetail(clsVariable, transDetail, resultText) = True Then
                                mustCheckNewOrder = False
                            End If
                        End If
                    Else
                        mustCheckNewOrder = False
                    End If
                Case 4
                    mustCheckNewOrder = True
                Case Else
                    mustCheckNewOrder = False
            End Select

            If mustCheckNewOrder = True Then
                If clsVariable.FromWebService = False Then
                    If totalOrderPrintBill > 0 Then
                        ' isSuccess is used here only as an argument to the authorization dialog,
                        ' set from the shop's RequiredNoteForPrintBillDetail property.
                        If clsUtilData.POSShopProperty("RequiredNoteForPrintBillDetail") = 1 Then
                            isSuccess = True
                        Else
                            isSuccess = False
                        End If
                        authorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, AuthorizeStaffID, "Print_ReceiptMorethanOnce" _
                                                                                              , FrontUtil.POSLanguageFunction.GetLanguageText(1, 26, "ไม่อนุญาตให้พิมพ์ใบเสร็จ"), FrontUtil.POSLanguageFunction.GetLanguageText(1, 27, "ไม่สามารถให้พิมพ์ใบเสร็จซ้ำได้เพราะท่านไม่มีสิทธิ์") _
                                                                                              , True, True, isSuccess, 3)
                    Else
                        authorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, AuthorizeStaffID, "" _
                                                                                              , FrontUtil.POSLanguageFunction.GetLanguageText(1, 26, "ไม่อนุญาตให้พิมพ์ใบเสร็จ"), FrontUtil.POSLanguageFunction.GetLanguageText(1, 27, "ไม่สามารถให้พิมพ์ใบเสร็จได้เพราะท่านไม่มีสิทธิ์") _
                                                                                              , True, False, False, 0)
                    End If
                Else
                    ' Web service calls cannot show a dialog, so the current staff must hold the
                    ' permission directly, and the reason comes from the caller's fromWebReason.
                    If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, AuthorizeStaffID, "Print_ReceiptMorethanOnce", "", "", False) = False Then
                        resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 27, "ไม่สามารถให้พิมพ์ใบเสร็จซ้ำได้เพราะท่านไม่มีสิทธิ์")
                        resultID = 99
                        Return False
                    End If

                    authorizeData = fromWebReason
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.SetAuthorizeStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, AuthorizeStaffID, authorizeData)
                End If


                ' An AuthorizeStaffID of -1 after authorization stops the print with an empty
                ' resultText.
                If authorizeData.AuthorizeStaffID = -1 Then
                    resultText = ""
                    resultID = 99
                    Return False
                End If

            End If
        End If

        ' PrintManager prints record the caller's reason under the logged-in staff, because no
        ' authorization step ran for them.
        If printFrom = PrintBillFrom.PrintManager Then
            authorizeData = fromWebReason
            authorizeData.AuthorizeStaffID = FrontUtil.clsUtilData.POSStaffData.iStaffID
        End If

        ' Buffet start and end times are set on every print except those from PrintManager.
        If printFrom <> PrintBillFrom.PrintManager Then
            If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                If SetStartEndBuffetTimeWhenPrintBillDetail(clsVariable, transDetail, resultText) = False Then
                    resultID = 99
                    Return False
                End If
            End If
        End If


        ' In check-only web service mode the method stops here, after permission and buffet time
        ' and before the reference number, product set changes, print history and printing.
        If printFrom = PrintBillFrom.WebService And forWebServiceCheckAuthorizeOnly = True Then
            'skip this function for WebService
            resultID = 0
            resultText = ""
            Return True
        End If

        ' The bill detail reference number is created only once, when program property 82 is
        ' nonzero and the transaction has none yet; reprints reuse it.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 82, 0) <> 0 And transDetail.BillDetailReferenceNo = 0 Then
            transDetail.BillDetailReferenceNo = POSDBSQLFront.POSManageTransaction.CreateAndUpdateBillDetailReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                                                             , transDetail.TransactionID, transDetail.ComputerID _
                                                                                                             , clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(transDetail.SaleDate))
        End If

        ' The conversion is reversed with False on the print and record failure paths and again at
        ' the end.
        If clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
            clsVariable.clsManageOrder.Discount_ConvertNPromotionOrderToBonusProduct(transDetail, True)
        End If

        Dim orderProductSetTypeFlexible As String = ""
        Dim orderProductSetTypeComment As String = ""

        ' Collects a comma-separated ID list of orders with product set type -6 that carry a
        ' price, plus orders of type 15. For example, orders 12 and 15 build "12, 15, ".
        For Each tempOrder In transDetail.OrderList
            Select Case tempOrder.iProductSetType

                Case -6

                    If tempOrder.bIsProductInSetWithPrice = True Or tempOrder.fPricePerUnit > 0 Then
                        orderProductSetTypeFlexible = orderProductSetTypeFlexible & tempOrder.iOrderID & ", "
                    End If

                Case 15
                    orderProductSetTypeComment = orderProductSetTypeComment & tempOrder.iOrderID & ", "

            End Select
        Next

        If orderProductSetTypeFlexible <> "" Then
            ' Mid removes the trailing ", ", so "12, 15, " becomes "12, 15" before it is passed to
            ' the SQL call.
            orderProductSetTypeFlexible = Mid(orderProductSetTypeFlexible, 1, Len(orderProductSetTypeFlexible) - 2)
            ' The product set type of these orders is set to 0 in the database only while
            ' printing. The same ID lists are later passed to
            ' SetProductSetTypeBackToOldProductSetForPrintBillDetail to restore them.
            POSTransactionSQL.SetProductSetTypeInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, orderProductSetTypeFlexible, transDetail.TransactionID, transDetail.ComputerID, 0)
        End If

        If orderProductSetTypeComment <> "" Then
            orderProductSetTypeComment = Mid(orderProductSetTypeComment, 1, Len(orderProductSetTypeComment) - 2)
            POSTransactionSQL.SetProductSetTypeInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, orderProductSetTypeComment, transDetail.TransactionID, transDetail.ComputerID, 0)
        End If

        'Buffet Processor
        If clsUtilData.POSBuffet_AddOrderAfterPaidTransaction <> 0 And clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            ' This buffet step is paired with
            ' Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction near the end, which
            ' runs under the same condition.
            resultText = ""
            clsVariable.clsManageOrder.Buffet_ManageOrderDataAfterPaidTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
        End If

        Dim tempTableNo As String = clsUtilData.GetTableNoForPrintReceipt(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail)
        Dim tempStaffCode As String
        Dim tempStaffFirstName As String
        Dim tempTable As DataTable


        ' If someone else authorized, their code and first name are read from the database for the
        ' printout; the code expects the first row to exist.
        If authorizeData.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID Then
            tempStaffCode = clsUtilData.POSStaffData.szStaffCode
            tempStaffFirstName = clsUtilData.POSStaffData.szStaffFirstName
        Else
            tempTable = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, authorizeData.AuthorizeStaffID)
            tempStaffCode = tempTable.Rows(0)("StaffCode")
            tempStaffFirstName = tempTable.Rows(0)("StaffFirstName")
        End If

        ' From here on totalOrderPrintBill is this print's number, used in the database update,
        ' the printout, the record table and transDetail.
        totalOrderPrintBill += 1


        ' One server time is used for the print count, history, reason rows and record table, so
        ' all of them carry the same timestamp.
        Dim serverDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim isSaveCompleted As Boolean = False
        Dim countRetry As Integer = 0
        ' Tries up to three times. Each failure is logged with its retry number, and the third
        ' failure restores product set types and returns 10000.
        While isSaveCompleted = False
            'this row must be Complete unconditional, because receipt must have same doc # with PrintBillDetail doc #
            Try
                POSDBSQLFront.POSManageTransaction.UpdateNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, totalOrderPrintBill _
                                                                           , 99, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(serverDateTime), True)
                POSDBSQLFront.POSManageTransactionHistory.InsertPrintBillHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, authorizeData.AuthorizeStaffID, clsUtilData.POSComputerID, serverDateTime, 3, authorizeData.AllReasonText)
                ' Reason rows are written only when at least one reason ID was given.
                If authorizeData.ReasonID.Length > 0 Then
                    POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, authorizeData.AuthorizeStaffID, authorizeData.ReasonID, 3, serverDateTime)
                End If

                isSaveCompleted = True

            Catch ex As Exception
                countRetry = countRetry + 1

                Dim errorText As String = "Error At PrintBillDetail For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ", From ComputerID = " & clsUtilData.POSComputerID & " #Retry " & countRetry & vbLf & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorText)

                If countRetry > 2 Then
                    SetProductSetTypeBackToOldProductSetForPrintBillDetail(clsVariable, transDetail.TransactionID, transDetail.ComputerID, orderProductSetTypeFlexible, orderProductSetTypeComment)
                    resultText = errorText
                    resultID = 10000
                    Return False
                End If

            End Try
        End While

        ' The list is replaced even in print mode, so in that mode the caller gets an empty list.
        printBillDetailList = New List(Of PrintReceiptOrder_Data)

        ' OtherAmountDiscount is zeroed only for the print and put back afterwards, both in the
        ' Catch and after a successful print.
        otherAmountDiscount = transDetail.TransactionDiscountDetail.OtherAmountDiscount
        transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0
        Try
            If isOnlyGetPrintBilllDetailList = False Then
                clsVariable.clsPrintReceipt.PrintBillDetail(transDetail, 1, tempTableNo, transDetail.NoCustomer, totalOrderPrintBill, tempStaffCode, tempStaffFirstName, transDetail.SaleDate, clsUtilData.POSPrintProductNameLangIDInReceipt)
            Else
                clsVariable.clsPrintReceipt.RetreivePrintBillDetailList(transDetail, 1, tempTableNo, transDetail.NoCustomer, totalOrderPrintBill, tempStaffCode, tempStaffFirstName, transDetail.SaleDate, clsUtilData.POSPrintProductNameLangIDInReceipt, printBillDetailList)
            End If

        Catch ex As Exception
            transDetail.TransactionDiscountDetail.OtherAmountDiscount = otherAmountDiscount
            If isOnlyGetPrintBilllDetailList = False Then
                resultText = "Error At Print Bill Detail : " & vbLf & ex.ToString
            Else
                resultText = "Error At Retreive Print Bill Detail List : " & vbLf & ex.ToString
            End If
            SetProductSetTypeBackToOldProductSetForPrintBillDetail(clsVariable, transDetail.TransactionID, transDetail.ComputerID, orderProductSetTypeFlexible, orderProductSetTypeComment)
            If clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
                clsVariable.clsManageOrder.Discount_ConvertNPromotionOrderToBonusProduct(transDetail, False)
            End If

            resultID = 99
            Return False
        End Try
        transDetail.TransactionDiscountDetail.OtherAmountDiscount = otherAmountDiscount

        ' When enabled, a snapshot of the transaction is stored under this print number; if that
        ' fails, the same cleanup runs as for a print error.
        If clsUtilData.POSRecordDetailWhenPrintReceipt = True Then
            isSuccess = RecordCurrentTransactionDetailIntoRecordTable(clsVariable, transDetail, 3 _
                                                                      , totalOrderPrintBill, "" _
                                                                      , authorizeData.AuthorizeStaffID, clsUtilData.POSComputerID, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(serverDateTime), resultText)

            If isSuccess = False Then
                SetProductSetTypeBackToOldProductSetForPrintBillDetail(clsVariable, transDetail.TransactionID, transDetail.ComputerID, orderProductSetTypeFlexible, orderProductSetTypeComment)
                If clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
                    clsVariable.clsManageOrder.Discount_ConvertNPromotionOrderToBonusProduct(transDetail, False)
                End If
                resultID = 99
                Return False
            End If
        End If

        isSaveCompleted = False
        countRetry = 0
        ' Restoring product set types is retried up to three times; the third failure returns 99
        ' with the logged error text.
        While isSaveCompleted = False
            Try
                SetProductSetTypeBackToOldProductSetForPrintBillDetail(clsVariable, transDetail.TransactionID, transDetail.ComputerID, orderProductSetTypeFlexible, orderProductSetTypeComment)
                isSaveCompleted = True
            Catch ex As Exception
                countRetry = countRetry + 1
                ' tempTableNo is no longer needed for printing at this point and holds the error
                ' text here.
                tempTableNo = "Error At PrintBillDetail, Set Flexible/ Comment Product Back (TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & "), Order From Com " & clsUtilData.POSComputerID & " #Retry " & countRetry & vbLf & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tempTableNo)

                If countRetry > 2 Then
                    resultText = tempTableNo
                    resultID = 99
                    Return False
                End If

            End Try
        End While

        ' Reverses the N-promotion conversion done before printing, so the in-memory orders return
        ' to their earlier form.
        If clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = True Then
            clsVariable.clsManageOrder.Discount_ConvertNPromotionOrderToBonusProduct(transDetail, False)

        End If

        'Buffet Processor
        If clsUtilData.POSBuffet_AddOrderAfterPaidTransaction <> 0 And clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            resultText = ""
            clsVariable.clsManageOrder.Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
        End If

        ' Keeps the in-memory print count equal to the value saved in the database.
        transDetail.NoPrintBillDetail = totalOrderPrintBill
        resultText = ""
        resultID = 0
        Return True

    End Function

    ''' <summary>
    ''' Returns True when either shop time property is null or the current time is outside the
    ''' configured window. Inside the window it returns False and puts two language texts, joined by
    ''' a line feed, in resultText.
    ''' </summary>
    Private Function CheckCanCloseSessionAtCurrentTime(ByVal currentTime As Date, ByRef resultText As String) As Boolean
        Dim canCloseSession As Boolean
        Dim limitStartHour As Integer = 0
        Dim limitStartMinute As Integer = 0
        Dim limitEndHour As Integer = 0
        Dim limitEndMinute As Integer = 0
        Dim tempTime As Date

        If FrontUtil.clsUtilData.POSCurrentInterface = POSTypeClass.ShopType.HomeDelivery Then

        End If

        If IsDBNull(FrontUtil.clsUtilData.POSShopProperty("StartHourForCheckingCloseSession")) = False Then
            ' Only the hour and minute of the stored value are used; its date part is ignored.
            tempTime = CType(FrontUtil.clsUtilData.POSShopProperty("StartHourForCheckingCloseSession"), Date)
            limitStartHour = tempTime.Hour
            limitStartMinute = tempTime.Minute
        Else
            Return True
        End If

        If IsDBNull(FrontUtil.clsUtilData.POSShopProperty("EndHourForCheckingCloseSession")) = False Then
            tempTime = CType(FrontUtil.clsUtilData.POSShopProperty("EndHourForCheckingCloseSession"), Date)
            limitEndHour = tempTime.Hour
            limitEndMinute = tempTime.Minute
        Else
            Return True
        End If

        ' The variable holds whether the time is inside the window; True here means closing is
        ' refused.
        canCloseSession = IsCurrentTimeInHourMinuteRange(currentTime, limitStartHour, limitStartMinute, limitEndHour, limitEndMinute)

        If canCloseSession = False Then
            Return True
        Else

            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 88, "โปรแกรมไม่อนุญาตให้ทำการปิดรอบขาย ") & vbLf & FrontUtil.POSLanguageFunction.GetLanguageText(1, 89, "ถ้าต้องการปิดรอบการขายนี้ให้ใช้การปิดสิ้นวัน(EndDay)แทน เนื่องจากรอบการขายนี้เป็นรอบการขายสุดท้ายของวัน")

            Return False
        End If


    End Function

    ''' <summary>
    ''' Checks whether currentTime lies in the inclusive window from hourFrom:minuteFrom to
    ''' hourTo:minuteTo; seconds are ignored. For 22:00 to 02:00, 23:30 and 01:15 are inside and
    ''' 03:00 is outside. For 09:00 to 17:00, 12:00 is inside and 17:30 is outside.
    ''' </summary>
    Private Function IsCurrentTimeInHourMinuteRange(ByVal currentTime As Date, ByVal hourFrom As Integer, ByVal minuteFrom As Integer, ByVal hourTo As Integer, ByVal minuteTo As Integer) As Boolean
        Dim isInRange As Boolean = False

        ' Past the start hour, the minute of the start no longer matters; the time only has to be
        ' at or before the end, or the window has to wrap past midnight.
        If hourFrom < currentTime.Hour Then
            If hourTo > currentTime.Hour Then
                isInRange = True
            ElseIf hourTo = currentTime.Hour And minuteTo >= currentTime.Minute Then
                isInRange = True
            Else
                ' Covers windows that wrap past midnight, for example 22:00 to 02:00 at 23:30: 23
                ' > 2 and 22 > 2, so the time is inside.
                If currentTime.Hour > hourTo And hourFrom > hourTo Then
                    isInRange = True
                Else
                    isInRange = False
                End If
            End If

        ElseIf currentTime.Hour = hourFrom And currentTime.Minute >= minuteFrom And (hourTo <> currentTime.Hour Or minuteTo >= currentTime.Minute) Then
            isInRange = True
        Else
            ' Before the start hour, the time can only be inside a window that wraps past midnight
            ' and ends later than now; for example, 01:15 is inside 22:00 to 02:00.
            If hourFrom > hourTo And hourFrom > currentTime.Hour Then
                If hourTo > currentTime.Hour Then
                    isInRange = True
                ElseIf hourTo = currentTime.Hour And minuteTo >= currentTime.Minute Then
                    isInRange = True
                Else
                    isInRange = False
                End If
            Else
                isInRange = False
            End If
        End If

        Return isInRange
    End Function

End Module
