' Decides whether a shop may run End Day for a session date, and prepares the stock data End Day
' needs. CheckCanEndDay runs a fixed sequence of gates: open sessions on other terminals, the
' allowed time window, unpaid tables and transactions, stuck paid or merged-table receipts,
' deposits not yet picked up, and a stock count rule. It returns False with a localized message in
' resultText at the first gate that fails. On the automatic path it skips the session and time
' gates, and it may create a stock count itself instead of refusing. It finishes by calling
' ProductionProgram_SetAvgCostInStockDocument, which builds comma-separated ID lists for the
' inventory component, reading shared settings from FrontUtil.clsUtilData throughout.
Imports POSMySQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSSessionModule

Partial Module TransactionModule

#Region "Normal Sale Function For First Phase Format"

#Region "Code For Check Can EndDay"

    ''' <summary>
    ''' Returns True with an empty resultText only when every gate passes. Each refusal returns at
    ''' once with a GetLanguageText message, where the Thai string is the fallback text. Some steps
    ''' write to the database before later gates run (the closed-table status update and the
    ''' skip-checking notes), so a later refusal does not undo those writes.
    ''' </summary>
    Private Function CheckCanEndDay(ByVal clsVariable As ClassGlobalVariable, ByVal sessionDate As Date, _
                                         ByVal shopID As Integer, ByVal currentTime As Date, ByVal is24HrSale As Boolean, _
                                         ByVal isForAutoCloseSessionAndEndDay As Boolean, _
                                         ByRef resultText As String) As Boolean

        Dim hasResult As Boolean
        Dim dt As DataTable
        Dim i As Integer
        Dim tpString As String
        Dim operateDate As Date
        Dim tpDate As Date
        Dim startHour As Integer
        Dim endHour As Integer
        Dim startMinute As Integer
        Dim endMinute As Integer
        Dim isInTimeRange As Boolean
        Dim sessionEndDayProperty As SessionEndDayProperty_Data
        Dim clsPOSInventoryAtFront As POSInventoryAtFront.POSInventoryAtFront
        Dim clsPOXInventory As POSInventoryAtFront.POSInventoryAtFront


        'return false if have not close tranasaction.

        If isForAutoCloseSessionAndEndDay = False Then
            ' The open-session lookup runs only when terminals share one database. Only the first
            ' returned row's ComputerName appears in the message, even if several terminals are
            ' still open.
            If FrontUtil.clsUtilData.POSUseDatabaseForEachTerminal = False Then
                dt = POSTransactionSQL.GetComputerDetailStillOpenSessionInThisShop(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate))
                If dt.Rows.Count > 0 Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 69, "ยังมีรอบการขายอื่นที่ยังไม่ได้ปิด") & " (" & dt.Rows(0).Item("ComputerName") & ")" & vbLf & _
                                    FrontUtil.POSLanguageFunction.GetLanguageText(1, 70, "กรุณาทำการปิดรอบการขายจากเครื่องต่าง ๆ ทั้งหมดก่อนจะทำการปิดสิ้นวัน(End Day)") 'กรุณาทำการปิดรอบการขายจากเครื่องต่าง ๆ ทั้งหมดก่อนจะทำการปิดสิ้นวัน(End Day)
                    Return False
                End If
            End If

            'Check Session

            operateDate = GetCurrentOperateDay(currentTime)

            ' The time window applies only once the stored current date has reached the operate
            ' day derived from currentTime. A DBNull start or end setting leaves -1 in both of its
            ' fields.
            If FrontUtil.clsUtilData.POSCurrentDate >= operateDate Then
                If IsDBNull(FrontUtil.clsUtilData.POSShopProperty("StartHourForCheckingCloseSession")) = False Then
                    tpDate = CDate(FrontUtil.clsUtilData.POSShopProperty("StartHourForCheckingCloseSession"))
                    startHour = tpDate.Hour
                    startMinute = tpDate.Minute
                Else
                    ' -1 means "not configured". Hour and Minute of a real Date are never
                    ' negative, so the sentinel cannot collide with a real time.
                    startHour = -1
                    startMinute = -1
                End If
                If IsDBNull(FrontUtil.clsUtilData.POSShopProperty("EndHourForCheckingCloseSession")) = False Then
                    tpDate = CDate(FrontUtil.clsUtilData.POSShopProperty("EndHourForCheckingCloseSession"))
                    endHour = tpDate.Hour
                    endMinute = tpDate.Minute
                Else
                    endHour = -1
                    endMinute = -1
                End If

                ' All four parts must be configured before the window is enforced. If either bound
                ' is missing, End Day is allowed at any time.
                If startHour <> -1 And startMinute <> -1 And _
                    endHour <> -1 And endMinute <> -1 Then
                    'CheckingRange
                    isInTimeRange = False
                    isInTimeRange = IsCurrentTimeInHourMinuteRange(currentTime, startHour, startMinute, endHour, endMinute)
                    If isInTimeRange = False Then
                        resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 97, "โปรแกรมไม่อนุญาตให้ทำการปิดสิ้นวัน(End Day) เนื่องจากยังไม่ถึงเวลาที่สามารถปิดสิ้นวันได้") 'โปรแกรมไม่อนุญาตให้ทำการปิดสิ้นวัน(End Day) เนื่องจากยังไม่ถึงเวลาที่สามารถปิดสิ้นวันได้
                        Return False
                    End If
                End If
            End If
        End If


        'if Restaurant version

        If FrontUtil.clsUtilData.POSCurrentInterface = POSTypeClass.ShopType.Restaurant Then
            ' A 24-hour sale skips both the table check here and the unfinished-transaction check
            ' below.
            If is24HrSale = False Then

                'Check Table
                hasResult = POSTransactionSQL.IsAllTableEmpty(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID)

                If hasResult = False Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 71, "ยังมีโต๊ะบางตัวยังไม่ได้เก็บเงินอีกในวันนี้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำการปิดโต๊ะทั้งหมดก่อนปิดรอบการขายและปิดสิ้นวัน") 'ยังมีโต๊ะบางตัวยังไม่ได้เก็บเงินอีกในวันนี้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำการปิดโต๊ะทั้งหมดก่อนปิดรอบการขายและปิดสิ้นวัน
                    Return False
                Else
                    ' This runs only when every table is empty. It updates transactions tied to
                    ' closed tables for this session date before the remaining gates are checked.
                    POSTransactionSQL.SetStatusForOpenTranactionWithCloseTableForCloseEndDay(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate), currentTime)
                End If

            End If
        End If

        'Check Transaction ever check

        If is24HrSale = False Then
            ' hasResult marks a blocking transaction. In the restaurant interface, a row with
            ' TableID 0 and SaleMode 1 is noted and skipped, while any other row blocks and ends
            ' the loop. For example, rows (TableID 0, SaleMode 1) then (TableID 5) note the first
            ' row, block on the second and refuse. If only skippable rows are returned, hasResult
            ' ends False and the check passes.
            dt = POSTransactionSQL.ListUnFinishTransactionInThisShop(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate))

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    hasResult = True
                    Select Case FrontUtil.clsUtilData.POSCurrentInterface
                        Case POSTypeClass.ShopType.Restaurant
                            If dt.Rows(i).Item("TableID") = 0 And dt.Rows(i).Item("SaleMode") = 1 Then
                                hasResult = False
                                'ต้องอัพเดท Note ของ Transaction นั้นๆ ก่อน
                                If IsDBNull(dt.Rows(i).Item("TransactionNote")) = True Then
                                    ' DBNull is replaced in the in-memory row so the concatenation
                                    ' below works. The database itself is changed only by the
                                    ' update call that follows.
                                    dt.Rows(i).Item("TransactionNote") = ""
                                End If
                                ' The skip reason is appended after any existing note, so a row
                                ' that is checked repeatedly gains the suffix each time.
                                tpString = dt.Rows(i).Item("TransactionNote") & " : Skip Checking For End Day (TableID = 0, SaleMode DineIn)"
                                POSTransactionSQL.UpdateSkipCheckingEndDayInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dt.Rows(i).Item("TransactionID"), dt.Rows(i).Item("ComputerID"), tpString)
                            End If
                        ' Outside the restaurant interface nothing clears hasResult, so the first
                        ' unfinished row blocks End Day.
                        Case POSTypeClass.ShopType.OutOfStock
                    End Select

                    If hasResult = True Then
                        Exit For
                    End If
                Next

                If hasResult = True Then
                    resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 72, "ยังมีรายการที่ยังไม่ได้เก็บเงินอีกในวันนี้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำรายการทั้งหมดก่อนปิดรอบการขายและปิดสิ้นวัน") 'ยังมีรายการที่ยังไม่ได้เก็บเงินอีกในวันนี้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำรายการทั้งหมดก่อนปิดรอบการขายและปิดสิ้นวัน
                    Return False
                End If
            End If
        End If

        'Add Check No HaveFinishTransactionInFrontTable
        If POSTransactionSQL.HasFinishTransactionInFrontTableForThisShop(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate)) = True Then
            ' This gate and the ones after it run for both the 24-hour and the automatic paths.
            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 92, "ยังมีรายการที่เก็บเงินแล้วแต่ไม่สามารถปิดบิลได้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำทำการย้ายรายการเหล่านั้นก่อน") 'ยังมีรายการที่เก็บเงินแล้วแต่ไม่สามารถปิดบิลได้ค้างอยู่ โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำทำการย้ายรายการเหล่านั้นก่อน
            Return False
        End If

        ' This blocks End Day while any receipt for the date still carries the move-table status.
        If POSTransactionSQL.HasMoveTableTransactionStatusWithReceiptNo(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate)) = True Then
            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 108, "มีใบเสร็จที่สถานะไม่ถูกต้อง(จากการรวมโต๊ะ) โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาแก้ไขใบเสร็จดังกล่าวก่อน") 'มีใบเสร็จที่สถานะไม่ถูกต้อง(จากการรวมโต๊ะ) โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาแก้ไขใบเสร็จดังกล่าวก่อน
            Return False
        End If

        ' The deposit gate runs only when deposit sale mode exists and its config asks for the
        ' pickup check.
        If FrontUtil.clsUtilData.HasSaleMode_Deposit = True And FrontUtil.clsUtilData.DepositSaleMode_ConfigSetting.CheckPickupDepositWhenEndDay = True Then
            If DepositTransactionSQL.HasNotPickupDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate)) = True Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 110, "ยังมีรายการมัดจำที่ยังไม่ได้มารับอีก โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำรายการดังกล่าวก่อน") 'ยังมีรายการมัดจำที่ยังไม่ได้มารับอีก โปรแกรมไม่อนุญาตให้ปิดรอบการขายและปิดสิ้นวันได้ กรุณาทำรายการดังกล่าวก่อน
                Return False
            End If
        End If

        'Smallmat Version : Have Stock Count Method Before EndDay

        tpString = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, POSProgramPropertyEnum.SmallmartProgramKeyEnum.SessionEndDayPropertyData, "")

        ' An empty property value means no stock count rule is configured, so this whole section
        ' is skipped.
        If tpString <> "" Then
            sessionEndDayProperty = SessionEndDayProperty_Data.SetSessionEndDayProperty(tpString)

            ' With StockDocumentType, the interactive path refuses End Day when the inventory has
            ' no count document for the date. The automatic path instead creates a count, and any
            ' failure text from that call is passed back. XDocumentType always creates a count for
            ' the shop, on either path, with no prior check.
            Select Case sessionEndDayProperty.CheckStockCountBeforeEndDayType
                Case SessionEndDayProperty_Data.StockCountBeforeEndDayType.StockDocumentType

                    If POSTransactionSQL.HasStockCountDocument(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSInvID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate)) = False Then
                        If isForAutoCloseSessionAndEndDay = False Then
                            resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 98, "ยังไม่ได้มีการนับสต๊อกสินค้าในวันนี้ โปรแกรมไม่อนุญาตปิดสิ้นวันได้ กรุณาทำการนับสต๊อกก่อน") 'ยังไม่ได้มีการนับสต๊อกสินค้าในวันนี้ โปรแกรมไม่อนุญาตปิดสิ้นวันได้ กรุณาทำการนับสต๊อกก่อน
                            Return False
                        Else
                            clsPOSInventoryAtFront = New POSInventoryAtFront.POSInventoryAtFront(clsVariable.POSDBUtil, clsVariable.POSConn)
                            If clsPOSInventoryAtFront.AutoDailyWeeklyStockCountMaterial(sessionDate, FrontUtil.clsUtilData.POSInvID, resultText) = False Then
                                Return False
                            End If
                        End If
                    End If
                Case SessionEndDayProperty_Data.StockCountBeforeEndDayType.XDocumentType
                    clsPOXInventory = New POSInventoryAtFront.POSInventoryAtFront(clsVariable.POSDBUtil, clsVariable.POSConn)
                    If clsPOXInventory.AutoCreateDailyWeeklyStockCountForMajor(sessionDate, FrontUtil.clsUtilData.POSShopID, resultText) = False Then
                        Return False
                    End If
            End Select

        End If

        'Smallmat : Have to Insert Avg Cost from Payment Detail Into StockDoc Detail For End Day Checking
        dt = POSDBSQLFront.POSManageTransaction.ProductionProgram_GetDocumentTypeForPayment(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID)
        ' The average-cost step runs only when the shop returns payment document type rows.
        If dt.Rows.Count <> 0 Then
            If ProductionProgram_SetAvgCostInStockDocument(clsVariable, dt, resultText) = False Then
                Return False
            End If
        End If

        ' resultText is cleared because earlier calls may have written text into it even when they
        ' succeeded.
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Turns payment document types into a comma-separated list, adding a sale type and a void type
    ''' for each row, and substitutes 8 or 21 when either is DBNull. For example, rows (null, null)
    ''' and (30, 31) give "8, 21, 30, 31". That list, the current date and a target inventory list
    ''' are passed to SetAvgCostIntoDocDetailForStockOnlyPayment.
    ''' </summary>
    Friend Function ProductionProgram_SetAvgCostInStockDocument(ByVal clsVariable As ClassGlobalVariable, ByVal dtPayment As DataTable, _
                                                               ByRef resultText As String) As Boolean
        Dim tpString As String
        Dim dt As DataTable
        Dim i As Integer
        Dim allStrDocNo As String
        Dim allStrStockInvID As String
        Dim clsPOXInventory As POSInventoryAtFront.POSInventoryAtFront

        tpString = ""
        For i = 0 To dtPayment.Rows.Count - 1
            If IsDBNull(dtPayment.Rows(i).Item("SaleDocumentTypeID")) = True Then
                tpString += "8, "
            Else
                tpString &= dtPayment.Rows(i).Item("SaleDocumentTypeID") & ", "
            End If
            If IsDBNull(dtPayment.Rows(i).Item("VoidDocumentTypeID")) = True Then
                tpString += "21, "
            Else
                tpString &= dtPayment.Rows(i).Item("VoidDocumentTypeID") & ", "
            End If
        Next

        ' tpString is empty only when dtPayment has no rows, because every row appends two
        ' entries. In that case there is nothing to cost and the function succeeds.
        If tpString = "" Then
            resultText = ""
            Return True
        End If
        ' This drops the trailing ", " that the loop leaves after the last entry.
        allStrDocNo = Mid(tpString, 1, Len(tpString) - 2)

        dt = POSTransactionSQL.GetAllStockInvForStockDocument(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID)
        ' With no stock inventory rows, the shop's own ID is the only target. Otherwise a
        ' StockToInvID of 0 maps to the shop ID, so rows 0 and 12 in shop 3 give "3, 12", and
        ' duplicates are kept.
        If dt.Rows.Count = 0 Then
            allStrStockInvID = FrontUtil.clsUtilData.POSShopID
        Else
            allStrStockInvID = ""
            For i = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item("StockToInvID") = 0 Then
                    allStrStockInvID &= FrontUtil.clsUtilData.POSShopID & ", "
                Else
                    allStrStockInvID &= dt.Rows(i).Item("StockToInvID") & ", "
                End If
            Next
            If allStrStockInvID = "" Then
                allStrStockInvID = "-1"
            Else
                ' The trailing ", " is stripped in the same way as the document list.
                allStrStockInvID = Mid(allStrStockInvID, 1, Len(allStrStockInvID) - 2)
            End If
        End If

        clsPOXInventory = New POSInventoryAtFront.POSInventoryAtFront(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' This uses POSCurrentDate, not a session date parameter. On failure, the component's
        ' resultText is returned unchanged.
        If clsPOXInventory.SetAvgCostIntoDocDetailForStockOnlyPayment(allStrDocNo, FrontUtil.clsUtilData.POSCurrentDate, allStrStockInvID, resultText) = False Then
            Return False
        End If

        ' resultText is cleared on success, so callers can treat any non-empty text as an error
        ' message.
        resultText = ""
        Return True

    End Function

#End Region

#End Region

End Module
