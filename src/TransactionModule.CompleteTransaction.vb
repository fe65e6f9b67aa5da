' Assigns a queue number to a transaction, finishes a paid transaction, and decides whether an
' order operation is allowed. CreateQueueNameInTransaction picks a counter bucket (date, sale
' mode, config ID) from program property 1093 and either a queue config row or shop properties. It
' draws the next number from the database, wraps it at an optional maximum, adds a sale-mode
' prefix and saves the queue name. CompleteTransaction runs spa slot cleanup, then either the
' front-to-real transfer or the KDS insert depending on POSHasKDSSystem, then any configured
' export. CanUseThisFunction runs a fixed chain of checks and returns False at the first one that
' refuses. All three read their settings and session state from clsUtilData.
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSDBSQLFront
Imports pRoMiSeUtil
Imports System.Data
Imports POSAuthorizeAndMessageModule
Imports POSBitSlot.BitSlotControl
Imports TransferTransAndGenSaleDoc
Imports POSPrintReceiptModule.PrintReceiptModule
Imports POSExportDataToOtherSystem
Imports MySql.Data.MySqlClient
Imports System.Linq
Imports POSMainManageTransaction.ManageTableModule
Imports pRoMiSeIDAndCode

Partial Module TransactionModule

    ''' <summary>
    ''' Sets transDetail.QueueName in memory and saves it to the order transaction. The counter row
    ''' is keyed by the bucket computed below, so two transactions get separate sequences only when
    ''' their date, sale mode or config ID differ.
    ''' </summary>
    Friend Sub CreateQueueNameInTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail)
        ' The numeric value of property 1093 selects the branch. A value of 2 uses the queue
        ' config table; any other value, including the default 0, reads the same property as text.
        Dim queueType As Integer = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1093, 0)
        Dim hasConfigQueueID As Boolean
        Dim resetType As Integer
        Dim curQueueDate As Date
        Dim configStartNumber As Integer
        Dim configMaxNumber As Integer
        Dim curSaleMode As Integer
        Dim configID As Integer
        Dim i As Integer

        Select Case queueType
            Case 2
                ' An empty table is passed into the config query, and the code then reads SaleMode
                ' from its first row, so that call is expected to fill it.
                Dim dtHasQueue As DataTable = New DataTable()
                Dim dtQueueConfig As DataTable
                dtQueueConfig = POSTransactionSQL.GetQueueTransactionConfigSetting(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, transDetail.SaleMode, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate), dtHasQueue)
                ' Whether QueueItemPPC has a QueueConfigID column is passed to both counter calls
                ' with configID, so those calls know whether the config ID can be part of the key.
                hasConfigQueueID = POSUtilSQL.IsFieldNameExist(clsVariable.POSDBUtil, clsVariable.POSConn, "QueueItemPPC", "QueueConfigID")
                ' With no config row the defaults are: start at 1, maximum 0 (no wrap), configID
                ' 0, and reset type 0. Reset type 0 falls into Case Else below, so the counter
                ' restarts each day.
                If dtQueueConfig.Rows.Count = 0 Then
                    resetType = 0
                    configStartNumber = 1
                    configMaxNumber = 0
                    curSaleMode = transDetail.SaleMode
                    configID = 0
                Else
                    resetType = CInt(dtQueueConfig.Rows(0)("ResetType"))
                    configStartNumber = CInt(dtQueueConfig.Rows(0)("StartQueueNumber"))
                    configMaxNumber = CInt(dtQueueConfig.Rows(0)("MaxQueueNumber"))
                    configID = CInt(dtQueueConfig.Rows(0)("ConfigID"))
                    ' When dtHasQueue has a row, its SaleMode becomes the counter key, so this
                    ' transaction shares a sequence with that sale mode. Otherwise the
                    ' transaction's own sale mode is used.
                    If dtHasQueue.Rows.Count = 0 Then
                        curSaleMode = transDetail.SaleMode
                    Else
                        curSaleMode = CInt(dtHasQueue.Rows(0)("SaleMode"))
                    End If
                End If

                ' curQueueDate is part of the counter key, and every day that maps to the same
                ' value continues one sequence. With reset type 1 the 15th of a month maps to the
                ' 1st, so the whole month shares a counter. The fixed date for "never reset" gives
                ' a single bucket for all time.
                Select Case resetType
                    Case 3 '3 is Never reset
                        curQueueDate = New Date(2000, 1, 1)
                    Case 1 '1 is reset every month
                        curQueueDate = New Date(clsUtilData.POSCurrentDate.Year, clsUtilData.POSCurrentDate.Month, 1)
                    Case 2 '2 is reset every year
                        curQueueDate = New Date(clsUtilData.POSCurrentDate.Year, 1, 1)
                    Case Else
                        curQueueDate = clsUtilData.POSCurrentDate
                End Select
            Case Else
                ' In this branch the same property is read as text: a comma-separated list of sale
                ' modes. Entries that are not numeric are skipped.
                Dim curNormalConfig As String = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 1093, "")
                hasConfigQueueID = False
                configID = 0
                Dim isNormalQueue As Boolean = False
                Dim normalConfig() As String = New String() {}
                If curNormalConfig <> "" Then
                    normalConfig = Split(curNormalConfig, ",")
                    For i = 0 To normalConfig.Length - 1
                        If IsNumeric(normalConfig(i)) = True Then
                            ' Entries are compared as doubles, so a "3" in the list matches
                            ' SaleMode 3. The first match ends the scan.
                            If transDetail.SaleMode = CDbl(normalConfig(i)) Then
                                isNormalQueue = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' With queueType 1, listed sale modes keep their own counter and all others share
                ' the counter of sale mode 1. Any other value inverts this. For a list "2,3" with
                ' queueType 1, SaleMode 2 counts under 2 and SaleMode 4 counts under 1.
                Select Case queueType
                    Case 1
                        If isNormalQueue = True Then
                            curSaleMode = transDetail.SaleMode
                        Else
                            curSaleMode = 1
                        End If
                    Case Else
                        If isNormalQueue = True Then
                            curSaleMode = 1
                        Else
                            curSaleMode = transDetail.SaleMode
                        End If
                End Select
                ' This branch always restarts each day from 1.
                curQueueDate = clsUtilData.POSCurrentDate
                configStartNumber = 1

                ' The shop property becomes the maximum only when it is at least 100; smaller
                ' values mean no wrap. For example, a value of 150 keeps numbers between 1 and
                ' 150.
                If clsUtilData.POSShopProperty("FastFoodAddCustomerDetailForNewTransaction") >= 100 Then
                    configMaxNumber = CInt(clsUtilData.POSShopProperty("FastFoodAddCustomerDetailForNewTransaction"))
                Else
                    configMaxNumber = 0
                End If
        End Select

        ' The returned number is the one used for this transaction. The bucket arguments must
        ' match the ones given to UpdateQueueNumberForFastFood below so that both calls address
        ' the same counter.
        Dim curQueueNumber As Integer = POSManageTransaction.GetAndUpdateQueueNumberForFastFood(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(curQueueDate), curSaleMode, configStartNumber,
                                                                                                configID, hasConfigQueueID)

        ' With a maximum of 150 and a start of 1, a drawn 151 becomes 1. The stored counter is
        ' overwritten with the start number so the next call continues from there. A maximum of 0
        ' turns this off.
        If configMaxNumber <> 0 Then
            If curQueueNumber > configMaxNumber Then
                curQueueNumber = configStartNumber
                POSManageTransaction.UpdateQueueNumberForFastFood(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(curQueueDate), curSaleMode, curQueueNumber, configID, hasConfigQueueID)
            End If
        End If

        Dim queueNumberText As String = CStr(curQueueNumber)
        Select Case queueType
            ' In the config branch curSaleMode may be a shared mode taken from dtHasQueue. It is
            ' reset to the transaction's own mode so the prefix check below uses the real sale
            ' mode. In the other branch it stays the counter mode, so a transaction counted under
            ' mode 1 gets no prefix.
            Case 2
                curSaleMode = transDetail.SaleMode
        End Select
        ' Sale mode 1 never gets a prefix. For any other mode, the prefix row is found by the
        ' transaction's own SaleMode.
        If curSaleMode <> 1 Then
            For i = 0 To clsUtilData.POSShopSaleModeProperty.Rows.Count - 1
                If clsUtilData.POSShopSaleModeProperty.Rows(i)("SaleMode") = transDetail.SaleMode Then
                    ' A null prefix is replaced with an empty string in the shared cached table
                    ' itself, so later calls see "" there too.
                    If IsDBNull(clsUtilData.POSShopSaleModeProperty.Rows(i)("PrefixQueue")) Then
                        clsUtilData.POSShopSaleModeProperty.Rows(i)("PrefixQueue") = ""
                    End If
                    ' A prefix "T" and number 7 give "T 7".
                    queueNumberText = clsUtilData.POSShopSaleModeProperty.Rows(i)("PrefixQueue") & " " & queueNumberText
                    Exit For
                End If
            Next
        End If

        ' Trim removes the leading space left by an empty prefix, so " 7" becomes "7".
        transDetail.QueueName = Trim(queueNumberText)
        POSTransactionSQL.UpdateQueueNameInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.QueueName)
    End Sub

    ''' <summary>
    ''' completeTime is passed unchanged to the finish-time, transfer and KDS calls. The steps run
    ''' in a fixed order: spa cleanup, then the transfer path or the KDS path, then export.
    ''' </summary>
    Friend Sub CompleteTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal completeTime As String)
        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("", " ")
            clsUtilData.WriteDataToLogFile("Start Complete Transaction Process", "")
        End If

        ' Spa slot clearing runs in its own serializable transaction. If it throws, the work is
        ' rolled back and completion continues with the remaining steps.
        If clsUtilData.POSCurrentInterface = ShopType.Spa Then
            Dim sqlTrans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                ClearSlotTimeForCompleteSpaProduct(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleDate, clsUtilData.noRangeInHour, clsUtilData.noMinuteInRange)
                sqlTrans.Commit()
            Catch ex As Exception
                sqlTrans.Rollback()
            End Try
        End If

        ' isFastFood is simply the opposite of POSHasKDSSystem, so exactly one of the transfer
        ' block and the KDS block runs.
        Dim isFastFood As Boolean
        If clsUtilData.POSHasKDSSystem = True Then
            isFastFood = False
        Else
            isFastFood = True
        End If
        If isFastFood = True Then
            ' A status-2 transaction with no orders that already exists in the real table only has
            ' its front copy deleted. The early exit also skips the KDS insert, the export and the
            ' finish log entry.
            If transDetail.TransactionStatus = 2 And transDetail.OrderList.Count = 0 Then
                If POSTransactionSQL.IsTransactionAlreadyInRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID) = True Then
                    POSTransactionSQL.DeleteOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                    Exit Sub
                End If
            End If
            ' For additional type 10, the web API finish time is recorded and the temporary
            ' per-product price rows are removed before the transfer.
            If transDetail.TransactionAddtionalType = 10 Then
                POSTransactionSQL.UpdateFinishTimeInWebAPIDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, completeTime, clsUtilData.POSStaffData.iStaffID)
                POSTransactionSQL.DeleteOrderDetailPriceEachProductCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            End If

            ' This moves the transaction from the front tables to the real table. The lock-table
            ' flag and the staff ID are passed through from the session.
            POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, clsUtilData.POSProgramPropertyList, clsUtilData.POSMainProperty,
                                                                                                  clsUtilData.POSShopProperty, clsUtilData.POSComputerProperty, False, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, clsUtilData.POSUseLockTableFunction, completeTime)
            ' Runs after this transaction's transfer, so other transactions still left in the
            ' current session are moved as well.
            MoveStillRemainTransactionToRealTableInCurrentSession(clsVariable)
            ' When auto-close after payment is off, the front copy of a split part (split number
            ' not 0) is deleted after the transfer.
            If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 And transDetail.IsSplitTransaction = True And transDetail.SplitNo <> 0 Then
                POSTransactionSQL.DeleteOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            End If
        End If
        ' The KDS insert runs in its own serializable transaction. On failure it is rolled back
        ' and written to the error table, and export still runs.
        If clsUtilData.POSHasKDSSystem = True Then
            Dim sqlTrans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                KDSSQL.InsertNewKDSDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, transDetail.TransactionID, transDetail.ComputerID, clsUtilData.POSStaffData.iStaffID, completeTime)

                sqlTrans.Commit()
            Catch ex As Exception
                sqlTrans.Rollback()
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error When Insert KDS Detail (TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ") : " & ex.ToString)
            End Try
        End If

        ' Export depends on the configured system type. TRCloud always receives the transaction;
        ' BuzzeBee receives it only when a member discount is present; other types export nothing.
        ' A new exporter object is created for each call.
        Select Case clsUtilData.POSExportToOtherSystem.ExportForSystemType
            Case ExportDataToOtherSystemType.TRCloud
                If clsUtilData.POSSaveToLogFile = True Then
                    clsUtilData.WriteDataToLogFile("Export Transaction Data To TR Cloud.", "")
                End If

                Dim objExportData As New POSExportDataToOtherSystem.POSExportDataToOtherSystem(clsVariable.POSDBUtil, clsVariable.POSConn)
                objExportData.TRCloud_ExportTransactionData_OneTransactionByThread(transDetail.TransactionID, transDetail.ComputerID)
            Case ExportDataToOtherSystemType.BuzzeBee
                If transDetail.TransactionDiscountDetail.MemberDiscountID <> 0 Then
                    If clsUtilData.POSSaveToLogFile = True Then
                        clsUtilData.WriteDataToLogFile("Export Member Sale Data To BuzzeBee.", "")
                    End If

                    Dim objExportSale As New POSExportDataToOtherSystem.POSExportDataToOtherSystem(clsVariable.POSDBUtil, clsVariable.POSConn)
                    objExportSale.BuzzeBee_ExportMemberSaleData_OneTransactionByThread(transDetail.TransactionID, transDetail.ComputerID, False)
                End If
        End Select

        ' Not reached when the early exit above is taken.
        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Finish Complete Transaction Process.", "")
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the operation may proceed. authorizeStaffID starts as the logged-in staff,
    ''' can be replaced by the staff who authorizes at a prompt, and is -1 on most refusals.
    ''' resultText is set only on some refusal paths, so callers cannot count on it being filled.
    ''' </summary>
    Friend Function CanUseThisFunction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal curOperation As ManageOrderOperation, ByRef authorizeStaffID As Integer, ByRef resultText As String) As Boolean
        authorizeStaffID = clsUtilData.POSStaffData.iStaffID

        ' Split transactions can never be combined or refunded, whatever the other settings are.
        If transDetail.IsSplitTransaction = True Then
            Select Case curOperation
                Case ManageOrderOperation.CombineTable, ManageOrderOperation.Refund
                    If curOperation = ManageOrderOperation.CombineTable Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 16, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้รวมโต๊ะได้")
                    ElseIf curOperation = ManageOrderOperation.Refund Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 61, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้คืนสินค้าได้")
                    End If
                    authorizeStaffID = -1
                    Return False
            End Select
        End If

        ' This applies only when both deposit IDs are non-zero. Discount and delete operations are
        ' refused when the deposit row has CanDiscountWhenPickup = 0. No rows, or no such column,
        ' means they are allowed. This refusal leaves authorizeStaffID unchanged.
        If transDetail.FromDepositTransactionID <> 0 And transDetail.FromDepositComputerID <> 0 Then
            Select Case curOperation
                Case ManageOrderOperation.AddDiscountLastBill, ManageOrderOperation.AddDiscountAllTransaction, ManageOrderOperation.DeleteProduct
                    Dim dtDownPayment As DataTable = POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID)
                    If dtDownPayment.Rows.Count > 0 And dtDownPayment.Columns.Contains("CanDiscountWhenPickup") = True Then
                        If dtDownPayment.Rows(0)("CanDiscountWhenPickup") = 0 Then
                            resultText = POSLanguageFunction.GetLanguageText(1, 112, "รายการมารับของจากการมัดจำนี้ไม่สามารถแก้ไขหรือใช้ส่วนลดได้")
                            Return False
                        End If
                    End If
            End Select
        End If

        Dim authorizeDetail As New Data_POSAuthorize
        ' The edit lock takes effect only after the bill detail has been printed at least once.
        ' The property value selects the mode. Mode 1 allows the listed operations with the
        ' AllowEditDataAfterPrintBillDetail permission. Modes 2 and 3 refuse their listed
        ' operations outright.
        If clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") <> 0 And transDetail.NoPrintBillDetail > 0 Then
            Select Case clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail")
                Case 1
                    Select Case curOperation
                        Case ManageOrderOperation.EditCustomerOrderDetail, ManageOrderOperation.EditOrDeleteComboDetail, _
                            ManageOrderOperation.EditKitchenNoteDetail, ManageOrderOperation.EditChoiceDetailMode, ManageOrderOperation.DeleteChoiceInModeDetail, _
                            ManageOrderOperation.DeleteOrderTransaction, ManageOrderOperation.MergeTable, ManageOrderOperation.ChangeTable, _
                            ManageOrderOperation.CombineTable, ManageOrderOperation.CombineOrderDetail, ManageOrderOperation.SplitOrderDetail, _
                            ManageOrderOperation.EditProductAmountInOrderDetail, ManageOrderOperation.Void, ManageOrderOperation.ChangeOrderDetailChoice, ManageOrderOperation.DeleteChoiceDetail, _
                            ManageOrderOperation.Refund, ManageOrderOperation.EditOpenItemReason, ManageOrderOperation.EditTransactionDate
                            ' At the POS the prompt may let another staff member authorize, and
                            ' that staff member's ID is returned. From the web service only the
                            ' logged-in staff is checked, with no message shown (last argument
                            ' False).
                            If clsVariable.FromWebService = False Then
                                authorizeDetail = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                        clsUtilData.POSStaffData.iStaffID, "AllowEditDataAfterPrintBillDetail", _
                                                                                                        POSLanguageFunction.GetLanguageText(1, 11, "ไม่อนุญาตให้แก้ไขรายการ"), _
                                                                                                        POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์"), True, False, False, -1)
                                authorizeStaffID = authorizeDetail.AuthorizeStaffID
                            Else
                                If POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "AllowEditDataAfterPrintBillDetail", POSLanguageFunction.GetLanguageText(1, 11, "ไม่อนุญาตให้แก้ไขรายการ"), POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์"), False) = False Then
                                    resultText = POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์")
                                    authorizeStaffID = -1
                                End If
                            End If
                            If authorizeStaffID = -1 Then
                                Return False
                            End If
                    End Select
                ' Mode 2 has no override. Compared with mode 1, it omits DeleteChoiceInModeDetail
                ' and adds EditCusomterOrderTransaction.
                Case 2
                    Select Case curOperation
                        Case ManageOrderOperation.EditCustomerOrderDetail, ManageOrderOperation.EditOrDeleteComboDetail, _
                            ManageOrderOperation.EditKitchenNoteDetail, ManageOrderOperation.EditChoiceDetailMode, _
                            ManageOrderOperation.DeleteOrderTransaction, ManageOrderOperation.MergeTable, ManageOrderOperation.ChangeTable, _
                            ManageOrderOperation.CombineTable, ManageOrderOperation.CombineOrderDetail, ManageOrderOperation.SplitOrderDetail, _
                            ManageOrderOperation.EditProductAmountInOrderDetail, ManageOrderOperation.EditCusomterOrderTransaction, ManageOrderOperation.Void, _
                            ManageOrderOperation.ChangeOrderDetailChoice, ManageOrderOperation.DeleteChoiceDetail, _
                            ManageOrderOperation.Refund, ManageOrderOperation.EditOpenItemReason, ManageOrderOperation.EditTransactionDate
                            resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                            authorizeStaffID = -1
                            Return False
                    End Select
                ' Compared with mode 2, mode 3 still allows customer-order, kitchen-note and
                ' choice-change edits, but it also blocks AddDiscountAllTransaction.
                Case 3
                    Select Case curOperation
                        Case ManageOrderOperation.EditOrDeleteComboDetail, ManageOrderOperation.EditChoiceDetailMode, _
                            ManageOrderOperation.DeleteOrderTransaction, ManageOrderOperation.MergeTable, ManageOrderOperation.ChangeTable, _
                            ManageOrderOperation.CombineTable, ManageOrderOperation.CombineOrderDetail, ManageOrderOperation.SplitOrderDetail, _
                            ManageOrderOperation.EditProductAmountInOrderDetail, ManageOrderOperation.EditCusomterOrderTransaction, ManageOrderOperation.Void, _
                            ManageOrderOperation.DeleteChoiceDetail, ManageOrderOperation.Refund, ManageOrderOperation.EditOpenItemReason, _
                            ManageOrderOperation.AddDiscountAllTransaction, ManageOrderOperation.EditTransactionDate
                            resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                            authorizeStaffID = -1
                            Return False
                    End Select
            End Select
        End If
        ' This is a separate property, checked whatever the lock mode is. A value of 0 blocks
        ' merge, combine and split once the bill detail has been printed.
        If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 And transDetail.NoPrintBillDetail > 0 Then
            Select Case curOperation
                Case ManageOrderOperation.MergeTable, ManageOrderOperation.CombineTable
                    resultText = POSLanguageFunction.GetLanguageText(1, 52, "ไม่สามารถให้ทำการรวมโต๊ะได้เพราะมีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                    authorizeStaffID = -1
                    Return False
                Case ManageOrderOperation.SplitTransaction
                    resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                    authorizeStaffID = -1
                    Return False
            End Select
        End If

        Select Case curOperation
            ' Payment is refused while the transaction summary flags orders that have not been
            ' confirmed.
            Case ManageOrderOperation.CompleteTransaction
                If transDetail.TransactionSummary.bHasUnFinishOrder = True Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 62, "ยังมีรายการที่ไม่ได้ยืนยันการสั่งเหลืออยู่ โปรแกรมไม่อนุญาตให้พิมพ์ใบเสร็จ")
                    authorizeStaffID = -1
                    Return False
                End If
            ' Orders with status 2 trigger a confirm dialog. Answering No refuses the operation
            ' without setting resultText.
            Case ManageOrderOperation.BackToHome
                Dim bHasUnFinishOrder As Boolean = False
                Dim objItem As Data_OrderDetail
                For Each objItem In transDetail.OrderList
                    If objItem.iOrderStatus = 2 Then
                        bHasUnFinishOrder = True
                        Exit For
                    End If
                Next
                If bHasUnFinishOrder = True Then
                    If POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(1, 63, "ยังมีรายการที่ไม่ได้ยืนยันการสั่งเหลืออยู่ คุณยังต้องการกลับไปหน้าหลักใช่หรือไม่"), POSLanguageFunction.GetLanguageText(1, 64, "มีรายการที่ยังไม่ได้ยืนยันการสั่ง")) = System.Windows.Forms.DialogResult.No Then
                        authorizeStaffID = -1
                        Return False
                    End If
                End If
            ' Kiosk programs skip the checkbill permission. Other programs check authorizeStaffID,
            ' which is still the logged-in staff for these operations because none of them appear
            ' in the lock lists. A message is shown only outside the web service, and resultText
            ' is set only inside it.
            Case ManageOrderOperation.PayCash, ManageOrderOperation.CreateFolio, ManageOrderOperation.AddDiscountAtPayment, ManageOrderOperation.PrintBillDetail
                Dim bShowMessage As Boolean
                If clsVariable.FromWebService = False Then
                    bShowMessage = True
                Else
                    bShowMessage = False
                End If
                Select Case clsUtilData.POSFrontProgramFor
                    Case clsUtilData.ProgramFor.Kiosk
                    Case Else
                        If POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, authorizeStaffID, "POS_CheckBill", POSLanguageFunction.GetLanguageText(1, 65, "ไม่อนุญาตให้รับชำระเงิน"), POSLanguageFunction.GetLanguageText(1, 66, "คุณไม่มีสิทธิ์ในการรับชำระเงิน"), bShowMessage) = False Then
                            If clsVariable.FromWebService = True Then
                                resultText = POSLanguageFunction.GetLanguageText(1, 66, "คุณไม่มีสิทธิ์ในการรับชำระเงิน")
                            End If
                            authorizeStaffID = -1
                            Return False
                        End If
                End Select
            ' Each table operation maps to a type code (change 3, merge 1, combine 2, split 4).
            ' ManageTableModule turns that code into the permission name to check.
            Case ManageOrderOperation.MergeTable, ManageOrderOperation.ChangeTable, ManageOrderOperation.CombineTable, ManageOrderOperation.SplitTransaction
                Dim typeOfClass As Integer
                Dim permissionName As String
                Select Case curOperation
                    Case ManageOrderOperation.ChangeTable
                        typeOfClass = 3
                    Case ManageOrderOperation.MergeTable
                        typeOfClass = 1
                    Case ManageOrderOperation.CombineTable
                        typeOfClass = 2
                    Case ManageOrderOperation.SplitTransaction
                        typeOfClass = 4
                End Select
                permissionName = ManageTableModule.GetChangeCombineSplitCombinePermissionName(clsVariable, typeOfClass)

                If clsVariable.FromWebService = False Then
                    ' The POS prompt starts from authorizeStaffID and may return a different
                    ' authorizing staff member, or -1 if authorization is refused.
                    authorizeDetail = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, authorizeStaffID, permissionName, POSLanguageFunction.GetLanguageText(1, 13, "ไม่อนุญาตให้ย้ายหรือรวมโต๊ะ"), POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์"), False, False, False, -1)
                    authorizeStaffID = authorizeDetail.AuthorizeStaffID
                Else
                    If POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, permissionName, POSLanguageFunction.GetLanguageText(1, 13, "ไม่อนุญาตให้ย้ายหรือรวมโต๊ะ"), POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์"), False) = False Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์")
                        authorizeStaffID = -1
                    End If
                End If

                If authorizeStaffID = -1 Then
                    Return False
                End If
        End Select

        ' The end-of-day check runs last and covers every operation except create, add product and
        ' back-to-home. It refuses even when an earlier permission was granted.
        Select Case curOperation
            Case ManageOrderOperation.CreateNewTransaction, ManageOrderOperation.AddProduct, ManageOrderOperation.BackToHome
            Case Else
                If POSUtilSQL.IsEndDaySession(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, clsUtilData.POSCurrentSessionDate) = True Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 67, "ได้มีการปิดรอบวัน(End Day)ของวันนี้ไปแล้ว โปรแกรมไม่อนุญาตให้มีการขายได้ โปรแกรมจะทำงานอีกครั้งในวันรุ่งขึ้น")
                    authorizeStaffID = -1
                    Return False
                End If
        End Select

        ' authorizeStaffID now holds whichever staff member authorized the operation.
        Return True
    End Function

End Module
