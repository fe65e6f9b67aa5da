' Closes POS sales sessions and runs the end-of-day work. It has three entry points: an
' interactive close or end-day, a prompt-free close of the previous day, and an automatic end-day
' for a given date. The interactive path first moves leftover paid transactions out of the front
' tables. It then runs checks and exports, asks for confirmation and staff authorization, handles
' cash deposit and the drawer, and closes the session. On end day it goes on to a chain of jobs,
' each switched on by a shop, program or company setting. Every step reads shared settings from
' FrontUtil.clsUtilData and uses the connection in clsVariable. Several transfers open a
' serializable transaction on that connection, commit it or roll it back, and write any failure to
' the error table without stopping the close.
Imports System.Data.SqlClient
Imports MySQLUtil
Imports pRoMiSeUtil.ExtendedFunction
Imports pRoMiSeUtil
Imports POSTypeClass
Imports FrontUtil
Imports POSAuthorizeAndMessageModule
Imports pRoMiSeProgramProperty

Partial Module TransactionModule

#Region "Session & EndDay"

#Region "Close Session & EndDay"

    ''' <summary>
    ''' Returns False when the missing-GP recalculation, the end-day time check, the confirmation,
    ''' the authorization, the cash deposit check or the session close fails. After the session has
    ''' closed, a failing end-day job is only logged and the result stays True. resultText can still
    ''' hold a message from one of those later jobs even when the result is True.
    ''' </summary>
    Friend Function Session_CloseCurrentSessionAndEndDay(ByVal clsVariable As ClassGlobalVariable, ByVal isCloseEndDay As Boolean, ByRef resultText As String) As Boolean
        'Move All Transaction at Front table that at tbs_StatusTransaction "Hold" to tbs_ComputerHoldTrans_Detail 
        '20190124 Change : Move All Transaction that Paid but Not Combine Bill or Not Link to RealTable (TransactionLinkTable Table) to Real Table
        'Condition 1 : Move All "Combine Transaction" (mode=4) that paid at the same shop 
        'Condition 2 : Move Transaction that not Link to any RealTable when closing 
        'New Condition : Move All Transaction that at Status=Paid(2),Cancel By Customer(5),Void Transaction Paid(7). Not Paid Yet-> leave in Front Table
        MoveStillRemainTransactionToRealTableInCurrentSession(clsVariable)

        'Need Authorize
        Dim objAuthorizeData As Data_POSAuthorize
        ' The leftover-transaction move above runs before any check or prompt. It has already
        ' taken effect even when this function later returns False because the user declines or
        ' authorization fails.
        Dim bClosedsuccess As Boolean
        ' Set from program property 1049. It is passed to CheckCanEndDay and later decides whether
        ' front transactions are moved to the next day at end day.
        Dim backupProperty As Boolean = False

        ' Only for main-system company 5. A failed recalculation returns False before resultText
        ' is cleared below, so the recalculation's message reaches the caller.
        If FrontUtil.clsUtilData.POSMainSystemCompany = 5 Then
            If Not POSCalculateGPOrderModule.POSCalculateGPOrder.CheckAndReCalculateForMissingGP(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                                FrontUtil.clsUtilData.POSCurrentDate, FrontUtil.clsUtilData.POSShopID,
                                                                                                resultText) Then
                '2. Recalculate all missing GP order detail and update is_cal_gp=1 
                '2') For each Saleno where is_cal_gp=0 Re-Calculate Sale and GP for each OrderDetail and update is_cal_gp=1 ,
                ' gp=gp for each OrderDetail 
                Return False
            End If
        End If

        'Export All Transaction Data That not send to it yets To TR Cloud
        If FrontUtil.clsUtilData.POSExportToOtherSystem.ExportForSystemType = ExportDataToOtherSystemType.TRCLOUD_POS Then
            ' The log line is written only when saving to the log file is enabled.
            If FrontUtil.clsUtilData.POSSaveToLogFile Then
                FrontUtil.clsUtilData.WriteDataToLogFile("Export All Transaction Data That not send to it yet To TR Cloud.", "")
            End If

            ' Exports data not yet sent for the current session date. This runs for both a plain
            ' session close and an end day, and its outcome is not checked.
            Dim objExportDataToOtherSystemModule As New POSExportDataToOtherSystem.POSExportDataToOtherSystem(clsVariable.POSDBUtil, clsVariable.POSConn)
            objExportDataToOtherSystemModule.TRCloud_ExportTransactionData_NotSendData(FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentSessionDate)
        End If

        ' Any value above zero turns the option on. Zero, the default when the property is absent,
        ' and negative values turn it off.
        If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 1049, 0) > 0 Then
            backupProperty = True
        Else
            backupProperty = False
        End If

        ' Cleared here so that only CheckCanEndDay and later steps write into it.
        resultText = ""

        ' The server's clock is used, not the local machine's, so every terminal judges the
        ' end-day time against the same time.
        Dim dateTimeNow As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' Only an end day is time-checked. A failure returns before any prompt or authorization is
        ' shown.
        If isCloseEndDay Then
            '2022-05-05 Add Check Time Before Session EndTime + 8 Hrs 
            If Not CheckCanEndDay(clsVariable, FrontUtil.clsUtilData.POSCurrentSessionDate, FrontUtil.clsUtilData.POSShopID, dateTimeNow, backupProperty, False, resultText) Then
                Return False
            End If
        End If

        'For Queue Interface
        If FrontUtil.clsUtilData.POSCurrentInterface = 1 Then
            ' Runs for both close modes when the current interface is 1. It filters on the current
            ' date, computer and shop, and it runs before authorization, so the rows are deleted
            ' even if the close is later abandoned.
            POSTransactionSQL.DeleteAllRemainPaidWithNoTableLinkInFrontTable(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                         FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate),
                                                                         FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSShopID)
        End If

        ' For end day only, any missing order discount detail rows are rebuilt before the session
        ' closes.
        If isCloseEndDay Then
            '20190805 comment and change to AutoCheck for buffet Mode !remark Check AutoCreateAfterPOPaid = 0 inside function
            clsVariable.clsManageOrder.CheckAndReInsertMissingOrderDiscountDetailData()
        End If
        '=========================

        objAuthorizeData = New Data_POSAuthorize

        ' A plain close asks for authorization under the "POS_CloseSession" function code. End day
        ' first asks for confirmation and then authorizes under "POS_EndDay". Both pass the
        ' logged-in staff ID and localized denial messages.
        If isCloseEndDay = False Then
            'Need Authorize
            objAuthorizeData = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                          FrontUtil.clsUtilData.POSStaffData.iStaffID, "POS_CloseSession", _
                                          FrontUtil.POSLanguageFunction.GetLanguageText(1, 73, "ไม่อนุญาตให้ปิดรอบการขาย"), _
                                          FrontUtil.POSLanguageFunction.GetLanguageText(1, 74, "ไม่สามารถทำการปิดรอบการขายปัจจุบันได้"), _
                                          False, False, False, -1)
        Else
            ' The prompt joins localized text with the session date formatted in the current
            ' culture. Only an explicit No aborts; any other dialog result goes on to
            ' authorization.
            If POSFrontAuthorizeAndMessage.ConfirmDialog(FrontUtil.POSLanguageFunction.GetLanguageText(1, 75, "คุณต้องการจะปิดสิ้นวันวันที่ ") & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(FrontUtil.clsUtilData.POSCurrentSessionDate, FrontUtil.clsUtilData.StringFormat_Date, FrontUtil.clsUtilData.CurrentCultureString) & FrontUtil.POSLanguageFunction.GetLanguageText(1, 76, "ใช่หรือไม่") & vbLf & FrontUtil.POSLanguageFunction.GetLanguageText(1, 77, "ถ้าปิดสิ้นวันแล้ว จะไม่สามารถใช้ทำการขายได้อีกจนกว่าจะถึงวันถัดไป"), FrontUtil.POSLanguageFunction.GetLanguageText(1, 78, "ยืนยันการปิดสิ้นวัน")) = Windows.Forms.DialogResult.No Then
                Return False
            End If
            'Need Authorize Close Shop Checkdate
            objAuthorizeData = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                          FrontUtil.clsUtilData.POSStaffData.iStaffID, "POS_EndDay", _
                                          FrontUtil.POSLanguageFunction.GetLanguageText(1, 79, "ไม่อนุญาตให้ปิดสิ้นวัน (End Day)"), _
                                          FrontUtil.POSLanguageFunction.GetLanguageText(1, 80, "ไม่สามารถทำการปิดสิ้นวันได้"), _
                                          False, False, False, -1)
        End If
        ' An AuthorizeStaffID of -1 ends the close with False. The session stays open and no
        ' drawer is opened.
        If objAuthorizeData.AuthorizeStaffID = -1 Then
            Return False
        End If

        Dim objStaffData As Data_StaffDetail
        ' When the logged-in staff member authorized the close, their cached details are reused.
        ' Otherwise the authorizing staff member is loaded and recorded as the one who closes the
        ' session.
        If objAuthorizeData.AuthorizeStaffID = FrontUtil.clsUtilData.POSStaffData.iStaffID Then
            objStaffData = FrontUtil.clsUtilData.POSStaffData
        Else
            ' Reading Rows(0) below requires this lookup to return at least one row for the
            ' authorizing staff ID.
            Dim dtStaffDetail As DataTable = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objAuthorizeData.AuthorizeStaffID)

            ' Only ID, code, first name and last name are filled, so the session close receives a
            ' staff record with just these fields.
            objStaffData = New Data_StaffDetail
            With objStaffData
                .iStaffID = CInt(dtStaffDetail.Rows(0).Item("StaffID"))
                .szStaffCode = CStr(dtStaffDetail.Rows(0).Item("StaffCode"))
                .szStaffFirstName = CStr(dtStaffDetail.Rows(0).Item("StaffFirstName"))
                .szStaffLastName = CStr(dtStaffDetail.Rows(0).Item("StaffLastName"))
            End With

        End If

        'Check Cash And Deposit if Not equalt
        '20200410 Add Check and Deposit Cash
        If FrontUtil.clsUtilData.POSFunction <> ProgramFunction.E_DATA_SENDER And FrontUtil.clsUtilData.POSDepositCashSetting.ClearDepositWhenCloseSession <> 0 Then
            ' Skipped for the data-sender program function or when deposit clearing on session
            ' close is off. A failed check returns False before the drawer opens or the session
            ' closes.
            If Not DepositCashModule.CheckCashAmountAndDepositCash(clsVariable, False, DepositCashFor.DEPOSIT_FOR_SESSION, FrontUtil.clsUtilData.POSCurrentSessionDate) Then
                Return False
            End If
        End If

        ' The data-sender program function never opens the cash drawer. Every other function opens
        ' it just before the session is closed.
        If FrontUtil.clsUtilData.POSFunction <> ProgramFunction.E_DATA_SENDER Then
            FrontUtil.clsUtilData.OpenCashDrawer()
        End If

        Dim iClosedSessionID As Integer
        ' iClosedSessionID is filled by the close. It is then handed to EndCurrentDaySession and
        ' AfterEndDayFunction so both refer to the same closed session.
        bClosedsuccess = clsVariable.clsManageSession.CloseCurrentSession(FrontUtil.clsUtilData.POSCurrentSessionID, _
                                                                   FrontUtil.clsUtilData.POSComputerID, objStaffData, False, iClosedSessionID, isCloseEndDay)

        If bClosedsuccess = False Then
            Return False
        End If

        '20250124 Change End Day Duration Time
        If isCloseEndDay Then
            ' The end-day record is written after the session close succeeds. Its return value is
            ' not checked, so a failure here does not change the result.
            clsVariable.clsManageSession.EndCurrentDaySession(FrontUtil.clsUtilData.POSCurrentSessionDate, FrontUtil.clsUtilData.POSShopID,
                                                          FrontUtil.clsUtilData.POSComputerID, objStaffData, False, iClosedSessionID)
        End If

        If isCloseEndDay = True Then
            ' Program property 56 above zero runs the after-end-day module for the current date
            ' and the closed session. That module may write into resultText.
            If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 56, 0) > 0 Then
                Dim objAfterEndDayModule As New POSAfterEndDay.POSAfterEndDay(clsVariable.POSDBUtil, clsVariable.POSConn)
                objAfterEndDayModule.AfterEndDayFunction(objStaffData, FrontUtil.clsUtilData.POSCurrentDate, iClosedSessionID, resultText)
            End If

            ' Moves the remaining front-table transactions into the next day inside their own
            ' transaction. A failure there is logged inside that method and not reported here.
            If backupProperty = True Then
                Session_Move24HrSaleTransactionToNextDayWhenEndDay(clsVariable, FrontUtil.clsUtilData.POSCurrentDate)
            End If

            'Move OrderProcess Data and TaxReceipt At EndDay for Queue System
            Dim fixHasCheckerSystem = FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")
            ' Only checker-system values 2 and 3 transfer data. Value 2 moves order-process rows
            ' and value 3 moves KDS header and detail rows, both for the current date and shop,
            ' inside one serializable transaction.
            If fixHasCheckerSystem = 2 OrElse fixHasCheckerSystem = 3 Then
                Dim conTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                Try

                    ' The property is read again for the Select. Any other value would commit an
                    ' empty transaction, but the guard above allows only 2 or 3.
                    Select Case FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case 2
                            TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferOrderProcessFromOneDayFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                       conTrans, FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), _
                                                                                       FrontUtil.clsUtilData.POSShopID)
                        Case 3
                            'Should Check Transfer TorreVik Table 
                            TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferKDSOrderProcessHeaderAndDetailFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, conTrans, FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), FrontUtil.clsUtilData.POSShopID)

                    End Select

                    ' The commit happens only if the transfer threw nothing. On an exception the
                    ' catch rolls back and logs, and the end day carries on.
                    conTrans.Commit()
                Catch ex As Exception
                    conTrans.Rollback()
                    Dim szMsg As String = "Move OrderProcess At End Day Failed." & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szMsg)
                End Try
            End If

            ' The e-voucher usage transfer runs only when the feature is on and the front table
            ' exists in the database. This keeps shops without that table from failing the
            ' transfer.
            If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
                'Move EVoucher_UseInfoFront to EVoucher_UseInfo
                If POSDBSQLFront.POSUtilSQL.IsTableExist(clsVariable.POSDBUtil, clsVariable.POSConn, "EVoucher_UseInfoFront") Then
                    ' This uses the same pattern as the order-process move: one serializable
                    ' transaction, with a rollback and an error-table entry on any exception.
                    Dim conTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                    Try
                        TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferEVoucherUseInfoFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                       conTrans, FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), _
                                                                                       FrontUtil.clsUtilData.POSShopID)
                        conTrans.Commit()
                    Catch ex As Exception
                        conTrans.Rollback()
                        Dim szMsg As String = "Move EVoucher At End Day Failed." & vbLf & ex.ToString
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szMsg)
                    End Try
                End If
            End If

            'Add Invoice at End Day Transfer
            If FrontUtil.clsUtilData.POSHasRedeemPoint = True Then
                ' With redeem points on, payments held by redemption are voided for the session
                ' date and shop. The authorizing staff ID and the current computer are recorded.
                Call POSRedeemPoint.POSRewardAndRedeemPoint.VoidHoldPaymentByRedeemWhenEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSCurrentSessionDate, _
                                                                              FrontUtil.clsUtilData.POSShopID, objStaffData.iStaffID, _
                                                                              FrontUtil.clsUtilData.POSComputerID)
            End If

            If FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True Then
                ' False is passed for this interactive end day. The yesterday close passes True.
                FrontUtil.clsUtilData.POSPTTProperty.PTTLoyalty_SettlementWhenCloseEndDay(False)
            End If

            'Clear Print Job Order Detail 
            If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 87, 0) <> 0 Then
                ' Passes the date three days before the current date. For a current date of the
                ' 10th the cutoff is the 7th. A failure is logged without a rollback, since no
                ' transaction is opened.
                Try
                    POSTransactionSQL.ClearDataInPrintJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                        FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate.AddDays(-3)))
                Catch ex As Exception
                    Dim szMsg As String = "Clear Print Job Order Detail At End Day Failed." & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szMsg)
                End Try
            End If

            ' Program property 33 must be exactly 1, so any other non-zero value skips the
            ' cleanup.
            If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 33, 0) = 1 Then
                POSTransactionSQL.DeleteStaffLogInOutTimeAfter1Month(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                     FrontUtil.clsUtilData.POSCurrentDate)
            End If

            ' QR ordering codes and requests for this shop and date are cleared when ordering from
            ' the web API is on.
            If FrontUtil.clsUtilData.POSOrderingFromWebAPIFeature = True Then
                POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_ClearOrderingCodeAndRequestForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                                            FrontUtil.clsUtilData.POSShopID, FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate))
            End If
            If FrontUtil.clsUtilData.POSExportToOtherSystem.ExportForSystemType = ExportDataToOtherSystemType.AOT_EXPORT_SYSTEM Then
                Dim resultMssg As String = ""
                ' Clears the export system's send log for the current date when the export type is
                ' AOT_EXPORT_SYSTEM.
                FrontUtil.clsUtilData.POSExportToOtherSystem.AOT_ClearSendDataLogWnenEndDay(FrontUtil.clsUtilData.POSCurrentDate)

            End If

            If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature Then
                ' The zero arguments and True flag are passed with the current date so unused
                ' e-vouchers are checked and reset at end day.
                POSEVoucherModule.POSEVoucherModule.UnuseEVoucher_CheckAndResetUnuseEVoucherToSyncDetailIntoDB(clsVariable.POSDBUtil, clsVariable.POSConn, 0, 0, FrontUtil.clsUtilData.POSCurrentDate, True)
            End If

            ' This runs only when buffet add-order-after-paid is on and transactions are not
            ' closed automatically after payment. Its failure is prefixed and logged, and the end
            ' day still succeeds.
            If FrontUtil.clsUtilData.POSBuffet_AddOrderAfterPaidTransaction <> 0 And FrontUtil.clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then

                'No Condition Before Add Try Check  And ReInsert Order Discount Before End Day
                '20190129 Move CheckAndReInsertOrderDiscountDetailAtEndDayForBuffetMode() to Add Parameter IsEndDay For CheckAndReInsertMissingOrderDiscountDetailData() Function
                If Not clsVariable.clsManageOrder.Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay(resultText) Then
                    resultText = "Error When Check Link and OrderDiscountDetail At End Day For Buffet : " & resultText
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                End If
            End If

            'Add Set HistoryOfPrintingBillDetail For Showing Many Print Bill in Price inventory
            If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.TORREVIK Then
                ' For this company type the bill-printing history is set for the current date. The
                ' yesterday and automatic paths do the same for their dates.
                MyKitchen_SetHistoryOfPrintBillDetailForReceiptWhenEndDay(clsVariable, FrontUtil.clsUtilData.POSCurrentDate)
            End If

            '20240628 Comanche Part
            If FrontUtil.clsUtilData.POSHasComanchePMSHotelSystem = True Then
                ' When the hotel PMS link is on, all transactions are sent first and stock usage
                ' is exported second. Both write into resultText, so the second call's message can
                ' replace the first's.
                POSLinkToComanche.POSLinkToComanche.PMSComanche_SendAllTransactionToComancheDB(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentDate, True, resultText)
                POSLinkToComanche.POSLinkToComanche.PMSComanche_ExportUsageStockAtEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSCurrentDate, FrontUtil.clsUtilData.POSShopID, resultText)
            End If
            '============================================================================================

            If FrontUtil.clsUtilData.POSMainSystemCompany = MainSystemForCompany.COMPANY_B Or FrontUtil.clsUtilData.POSCalculateAllStepProcessTime = True Then
                ' Runs for COMPANY_B or when process-time calculation is enabled, with the current
                ' date as both start and end. A failure is prefixed, logged and does not change
                ' the result.
                If Not POSCalculateTransactionTime.POSCalculateTransactionTime.CalculateAllTransactionProcessTime(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentDate, FrontUtil.clsUtilData.POSCurrentDate, resultText) Then
                    resultText = "Error When Calculate Tranaction Process Time : " & resultText
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                End If
            End If

            ' Program property 75 non-zero exports the day's sales for this shop to a text file.
            If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 75, 0) <> 0 Then
                Dim objProcess As New POSExportDataToOtherSystem.POSExportDataToOtherSystem(clsVariable.POSDBUtil, clsVariable.POSConn)
                objProcess.ExportSaleDataToTextFileWhenEndDay(FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentDate)
            End If
        End If

        ' A failed close has already returned False above, so this returns True once the session
        ' is closed.
        Return bClosedsuccess

    End Function

    ''' <summary>
    ''' Closes the previous day's session and end day without a prompt, authorization, drawer or
    ''' cash check. It records the logged-in staff member and the server time. Session accounts are
    ''' created first, then the loyalty settlement runs, then the computer's session and the shop's
    ''' end day are closed in that order.
    ''' </summary>
    Friend Sub Session_CloseYesterdaySessionAndEndDay(ByVal clsVariable As ClassGlobalVariable)
        'Close Yesterday Session
        '-> Update CloseSessionDateTime = CreateSessionDateTime 
        '-> UPDATE Session Status = "Close", StaffIDEndSession = Record the staff that who will call this function, CloseSessionDateTime = "Create Session Date Time "   -> ComputerID = ?, ComputerCode = ?,
        '->DELETE tbs_EndSessionDetail (if Have and TO make sure it not duplicate)
        '->INSERT Into tbs_EndSessionDetail (shopid,sessiondate,sessionid,computerid,saleno,staffid,incash,indeposit,creditsale,cup,chargeamount,creditcardtip,profitsharing,creditcardtotal,cheque,creditnote,otheramount,emoneyamount,redeemamount,updatedatetime) VALUES (" & _

        'Create Session Account When not Create
        Dim dateTimeNow As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' Session accounts are created only when the shop has the bank account feature, and before
        ' the session rows are closed.
        If FrontUtil.clsUtilData.POSShopProperty("HasBankAccountFeature") <> 0 Then
            clsVariable.clsManageSession.CreateSessionAccountWhenCloseYesterdaySessionAndEndDay(FrontUtil.clsUtilData.POSCurrentDate, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSShopID)
        End If

        If FrontUtil.clsUtilData.POSPTTProperty.HasLoyaltyFeature = True Then
            ' True marks this loyalty settlement as coming from the yesterday close. The
            ' interactive end day passes False.
            FrontUtil.clsUtilData.POSPTTProperty.PTTLoyalty_SettlementWhenCloseEndDay(True)
        End If

        ' The computer's session is closed before the shop-level end day. Both calls use the same
        ' server timestamp taken above.
        POSTransactionSQL.CloseYesterdaySessionForComputer(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSComputerID, _
                                                           FrontUtil.clsUtilData.POSStaffData.iStaffID, _
                                                            FrontUtil.clsUtilData.POSCurrentDate, dateTimeNow)

        POSTransactionSQL.CloseYesterdaySessionEndDayForShop(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentDate, _
                                                           FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSStaffData.iStaffID, _
                                                             dateTimeNow)

        'Add Set HistoryOfPrintingBillDetail For Showing Many Print Bill in Price inventory
        If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.TORREVIK Then
            ' Bill-printing history is set for the current date, as on the interactive end day.
            MyKitchen_SetHistoryOfPrintBillDetailForReceiptWhenEndDay(clsVariable, FrontUtil.clsUtilData.POSCurrentDate)
        End If

    End Sub

    ''' <summary>
    ''' Automatic end-day for closeSessionDate. It has no dialog, no approval and no cash drawer. It
    ''' runs only the checker-system transfer, the TorreVik bill history and the 24-hour move, all
    ''' keyed on closeSessionDate rather than POSCurrentDate.
    ''' </summary>
    Friend Function Session_AutoCreateAndEndDaySession(ByVal clsVariable As ClassGlobalVariable, closeSessionDate As Date, ByRef resultText As String) As Boolean
        ' Decided from program property 1049 in the same way as the interactive path. Here it
        ' gates both the end-day check and the next-day move.
        Dim backupProperty As Boolean = False
        If ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 1049, 0) > 0 Then
            backupProperty = True
        Else
            backupProperty = False
        End If

        ' Unlike the interactive path, this passes the local clock and True as the sixth argument
        ' to CheckCanEndDay.
        If Not CheckCanEndDay(clsVariable, closeSessionDate, FrontUtil.clsUtilData.POSShopID, Now(), backupProperty, True, resultText) Then
            Return False
        End If

        ' Cleared only after the check passes, so a check failure returns its own message.
        resultText = ""
        ' If creating and ending the session fails, the function returns False and none of the
        ' transfers below run.
        If Not clsVariable.clsManageSession.AutoCreateAndEndDaySession(closeSessionDate, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSStaffData) Then
            Return False
        End If

        'Move OrderProcess Data and TaxReceipt At EndDay for Queue System
        Dim fixHasCheckerSystem = FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")
        ' Same transfer as the interactive end day, but both calls use closeSessionDate instead of
        ' the current date.
        If fixHasCheckerSystem = 3 OrElse fixHasCheckerSystem = 2 Then
            Dim conTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                Select Case FrontUtil.clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case 2
                        TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferOrderProcessFromOneDayFromFrontToRealTable(
                                clsVariable.POSDBUtil, clsVariable.POSConn,
                                conTrans, FormatDateForMySQL(closeSessionDate),
                                FrontUtil.clsUtilData.POSShopID)
                    Case 3
                        'Should Check Transfer TorreVik Table 
                        TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferKDSOrderProcessHeaderAndDetailFromFrontToRealTable(
                            clsVariable.POSDBUtil, clsVariable.POSConn,
                            conTrans, FormatDateForMySQL(closeSessionDate),
                            FrontUtil.clsUtilData.POSShopID)
                End Select

                ' A transfer failure is rolled back and logged, and the function still returns
                ' True.
                conTrans.Commit()
            Catch ex As Exception
                conTrans.Rollback()
                Dim szMsg As String = "Move OrderProcess At End Day Failed." & vbLf & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szMsg)
            End Try
        End If

        'Add Set HistoryOfPrintingBillDetail For Showing Many Print Bill in Price inventory
        If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.TORREVIK Then
            ' History is set for closeSessionDate, not the current date.
            MyKitchen_SetHistoryOfPrintBillDetailForReceiptWhenEndDay(clsVariable, closeSessionDate)
        End If

        If backupProperty = True Then
            ' The next-day move uses closeSessionDate as the day being ended.
            Session_Move24HrSaleTransactionToNextDayWhenEndDay(clsVariable, closeSessionDate)
        End If

        ' Once the session step has succeeded this always returns True, whatever the transfers
        ' did.
        Return True
    End Function
    ''' <summary>
    ''' Runs the whole front-to-next-day move in one serializable transaction on the shared
    ''' connection, so a failure leaves no part applied. The error goes to both the error table and
    ''' the log file, the latter regardless of the log-file setting. Callers are not told that the
    ''' move failed.
    ''' </summary>
    Private Sub Session_Move24HrSaleTransactionToNextDayWhenEndDay(ByVal clsVariable As ClassGlobalVariable, ByVal currentSessionDate As Date)
        Dim conTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            POSTransactionSQL.MoveAllTransactionDataInFrontToNextDayForEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, conTrans, FrontUtil.clsUtilData.POSShopID, currentSessionDate)
            conTrans.Commit()
        Catch ex As Exception
            conTrans.Rollback()
            Dim szMsg As String = "Move 24Hr Sale Transaction To Next Day Failed : " & vbLf & ex.ToString
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szMsg)
            FrontUtil.clsUtilData.WriteDataToLogFile(szMsg, " ")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of sale modes whose transactions stay open after payment. It
    ''' fetches the paid and combined transactions still in the front table for the current date,
    ''' computer and shop in those modes, and transfers them one at a time to the real tables.
    ''' </summary>
    Friend Sub MoveStillRemainTransactionToRealTableInCurrentSession(ByVal clsVariable As ClassGlobalVariable)
        'Move All Transaction at Front table that at tbs_StatusTransaction "Hold" to tbs_ComputerHoldTrans_Detail 
        '20190124 Change : Move All Transaction that Paid but Not Combine Bill or Not Link to RealTable (TransactionLinkTable Table) to Real Table
        'Condition 1 : Move All "Combine Transaction" (mode=4) that paid at the same shop 
        'Condition 2 : Move Transaction that not Link to any RealTable when closing 
        'New Condition : Move All Transaction that at Status=Paid(2),Cancel By Customer(5),Void Transaction Paid(7). Not Paid Yet-> leave in Front Table
        Dim saleModeToMoveToRealTable As String = "", iTotalSaleMode As Integer, iTotalHasAutoCloseAfterPaid As Integer
        Dim szSaleModeTrans_MySQL As String, sysDateTime As String
        Dim dtRemainPaid As DataTable
        Dim iRow As Integer
        Dim iCountNoOrderCount As Integer

        ' With a KDS system nothing is moved here.
        If FrontUtil.clsUtilData.POSHasKDSSystem = True Then Exit Sub

        ' iCountNoOrderCount starts at 1 and adds each shop sale-mode row other than mode 1.
        ' iTotalHasAutoCloseAfterPaid counts the default setting plus each row whose
        ' AutoCloseTransactionAfterPaid is 0.
        iCountNoOrderCount = 1
        iTotalHasAutoCloseAfterPaid = 0
        If FrontUtil.clsUtilData.POSDefaultMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            ' The number concatenates as text, so the list starts as "1, ".
            saleModeToMoveToRealTable = 1 & ", "
            iTotalHasAutoCloseAfterPaid += 1
        End If
        For iRow = 0 To FrontUtil.clsUtilData.POSShopSaleModeProperty.Rows.Count - 1
            ' Take rows with modes 1, 2 and 3, auto-close values 1, 0 and 1, and a default of 0.
            ' iCountNoOrderCount ends at 3, the total ends at 2, and the list is "1, 2, ".
            If FrontUtil.clsUtilData.POSShopSaleModeProperty.Rows(iRow).Item("SaleMode") <> 1 Then
                iCountNoOrderCount += 1
            End If
            If FrontUtil.clsUtilData.POSShopSaleModeProperty.Rows(iRow).Item("AutoCloseTransactionAfterPaid") = 0 Then
                saleModeToMoveToRealTable &= FrontUtil.clsUtilData.POSShopSaleModeProperty.Rows(iRow).Item("SaleMode") & ", "
                iTotalHasAutoCloseAfterPaid += 1
            End If
        Next
        ' Equal counts end the method before any query. In the example 3 differs from 2, so the
        ' move goes on.
        If iCountNoOrderCount = iTotalHasAutoCloseAfterPaid Then Exit Sub

        If saleModeToMoveToRealTable <> "" Then
            ' Drops the trailing ", ", so "1, 2, " becomes "1, 2". An empty list stays empty and
            ' is passed on as it is.
            saleModeToMoveToRealTable = Mid(saleModeToMoveToRealTable, 1, Len(saleModeToMoveToRealTable) - 2)
        End If

        ' Holds the current date in MySQL format, which the query below uses to filter the
        ' transactions.
        szSaleModeTrans_MySQL = FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate)

        ' One server timestamp is taken once and passed to every transfer in the loop.
        sysDateTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        dtRemainPaid = POSTransactionSQL.GetAllRemainPaidAndCombineTransactionInFrontTable(clsVariable.POSDBUtil, clsVariable.POSConn, szSaleModeTrans_MySQL, _
                                                                         FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSShopID, saleModeToMoveToRealTable)
        ' Each row's TransactionID, ComputerID and PaidStaffID go through CInt, so these columns
        ' must hold numeric, non-null values.
        For iRow = 0 To dtRemainPaid.Rows.Count - 1
            TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn,
                                                                                                                    CInt(dtRemainPaid.Rows(iRow).Item("TransactionID")),
                                                                                                                    CInt(dtRemainPaid.Rows(iRow).Item("ComputerID")), FrontUtil.clsUtilData.POSProgramPropertyList, FrontUtil.clsUtilData.POSMainProperty,
                                                                                                                    FrontUtil.clsUtilData.POSShopProperty, FrontUtil.clsUtilData.POSComputerProperty,
                                                                                                                    False, CInt(dtRemainPaid.Rows(iRow).Item("PaidStaffID")), FrontUtil.clsUtilData.POSComputerID,
                                                                                                                    FrontUtil.clsUtilData.POSUseLockTableFunction,
                                                                                                                    sysDateTime)
        Next

        ' Only after every transfer has run are sales sent to the second database, and only when
        ' the receipt account type is _4_SEND_SALE_TO_2ND_DB.
        If FrontUtil.clsUtilData.POS2ReceiptAccountType = POSTypeClass.ReceiptAccountType._4_SEND_SALE_TO_2ND_DB Then
            PickTransaction_SendSaleTo2ndDB(clsVariable)
        End If
    End Sub

#End Region

#End Region

End Module
