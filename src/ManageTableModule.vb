' Manages the front POS restaurant tables. It builds the table list shown to staff, opens a
' transaction on an empty or reserved table, closes tables, and moves, merges or splits tables
' between transactions. Table and transaction state lives in the database and is reached through
' the imported SQL helpers, with clsVariable supplying the helper and connection. Shop, computer
' and program settings come from the shared clsUtilData. A computer holds a table through its
' current-access field: most operations refuse a table held by another computer,
' CanChangeOrCombineTableOrMoveOrderFromTableID takes that hold before a move, and
' ChangeOrCombineOrAssignTableProcess then rewrites the table links, statuses, history and kitchen
' data. CloseSelectTableInThisTransaction does the closing, and the open and move checks also call
' it when a table's transaction has disappeared.
Imports POSTypeClass
Imports FrontUtil
Imports POSDBSQLFront
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSMemberStaff
Imports POSDBSQLFront.POSManageTransactionHistory
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSEVoucherModule.POSEVoucherModule
Imports POSOrderProcessSQL.POSOrderProcessSQL
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSRedeemPoint.POSRewardAndRedeemPoint

Module ManageTableModule

    ''' <summary>
    ''' Picks how InsertTableFromDataTableToList names a combined table. It is set to MinMaxTableNo
    ''' when program property 1039 is 1, and to AllTableName otherwise.
    ''' </summary>
    Friend Enum DisplayCombineTableNameType
        AllTableName = 0
        MinMaxTableNo = 1
    End Enum
    ''' <summary>
    ''' Tells ChangeOrCombineOrAssignTableProcess which path to run. ChangeTable and
    ''' AssignTableToTransaction share the move loop and CombineTable has its own loop.
    ''' AssignTableToTransaction skips the reason prompt and never prints a change order.
    ''' </summary>
    Friend Enum MoveOrMergeTableType
        ChangeTable = 0
        CombineTable = 1
        AssignTableToTransaction = 2
    End Enum

#Region "Check Table"
    ''' <summary>
    ''' Returns True only when the table's current-access computer is non-zero and is not this POS
    ''' computer. In that case resultText gets a localized refusal, which names the other computer
    ''' when GetComputerName finds it. Otherwise resultText is cleared and the result is False, so a
    ''' table held by this computer or by nobody counts as free.
    ''' </summary>
    Friend Function IsTableAlreadyAccessByOtherComputer(ByVal clsVariable As ClassGlobalVariable, ByVal selectTableID As Integer, ByRef resultText As String) As Boolean
        Dim iCurrentComID As Integer = GetCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, selectTableID)
        Dim szCurrentComName As String

        If iCurrentComID <> 0 And iCurrentComID <> clsUtilData.POSComputerID Then
            szCurrentComName = GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, iCurrentComID)
            If szCurrentComName <> "" Then
                resultText = POSLanguageFunction.GetLanguageText(1, 45, "โต๊ะตัวนี้กำลังถูกใช้งานโดย") + szCurrentComName + " " + POSLanguageFunction.GetLanguageText(1, 46, "จึงไม่สามารถให้เลือกโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
            Else
                resultText = POSLanguageFunction.GetLanguageText(1, 47, "โต๊ะตัวนี้กำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถให้เลือกโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
            End If

            Return True
        Else
            resultText = ""
            Return False
        End If
    End Function
#End Region

#Region "Close Table List"
    ''' <summary>
    ''' Closes whatever transaction is linked to the table. It finds the transaction for the table
    ''' type, gathers any split transactions, and for each one clears vouchers, closes the order,
    ''' transfers it to the real tables and resets every table linked to it. With no transaction it
    ''' only frees the table, clearing the dummy flag and QR ordering code as needed.
    ''' </summary>
    Friend Sub CloseSelectTableInThisTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal TableType As TableStatus, ByVal selectedTableID As Integer)
        Dim bIsDummyTable As Boolean = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID)
        Dim iTransID As Integer
        Dim iComID As Integer
        Dim szTransStatus As String
        ' Holds the server time as a MySQL-formatted string. It is the timestamp passed to the
        ' web-order finish time, CloseTransactionOrder and SetCloseTimeForTransaction, so the
        ' whole close uses one time value.
        Dim resultText As String = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        Dim iTableNoStatus As Integer
        Dim dtTransaction As DataTable
        Dim iNumOfRecord As Integer
        Dim iIndex As Short
        Dim dtTransactionDetail As DataTable
        Dim ListOfTransID As Integer()
        Dim ListOfComID As Integer()

        ' Maps the table type to the transaction status to search for and to the table-number
        ' status written on close. Occupied, empty-order and unpaid tables look for Open with
        ' status 2, paid tables look for Reserve with status 2, and reserved tables look for
        ' Submitted with status 4. Any other type falls back to Open with status 2.
        Select Case TableType
            Case TableStatus.orderonhold_table, TableStatus.emptyorder_table, TableStatus.Unpaid_table
                szTransStatus = CStr(TransStatus.Open)
                iTableNoStatus = 2
            Case TableStatus.finishpaid_table
                szTransStatus = CStr(TransStatus.Reserve)
                iTableNoStatus = 2
            Case TableStatus.ReserveTable
                szTransStatus = CStr(TransStatus.Submitted)
                iTableNoStatus = 4
            Case Else
                szTransStatus = CStr(TransStatus.Open)
                iTableNoStatus = 2
        End Select

        ' Only the first row found is used. Its TransactionID and ComputerID together identify the
        ' transaction in every later call.
        dtTransaction = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID, szTransStatus, clsUtilData.POSShopID)
        If dtTransaction.Rows.Count = 0 Then
            ' A paid table with no Reserve transaction is tried again as BookButNotSit. When that
            ' finds a row, the table-number status becomes the numeric value of
            ' TransStatus.BookButNotSit instead of 2.
            If CDbl(szTransStatus) = TransStatus.Reserve Then
                dtTransaction = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID, CStr(TransStatus.BookButNotSit), clsUtilData.POSShopID)
                If dtTransaction.Rows.Count = 0 Then
                    iTransID = 0
                    iComID = 0
                Else
                    iTransID = dtTransaction.Rows(0)("TransactionID")
                    iComID = dtTransaction.Rows(0)("ComputerID")

                    szTransStatus = CStr(TransStatus.BookButNotSit)
                    iTableNoStatus = TransStatus.BookButNotSit
                End If
            Else
                iTransID = 0
                iComID = 0
            End If
        Else
            iTransID = dtTransaction.Rows(0)("TransactionID")
            iComID = dtTransaction.Rows(0)("ComputerID")
        End If

        ' For this main-system company setting, a transaction that fails
        ' SyrebexIndo_CanCloseOrCancelTransaction is not closed. The message is shown and the Sub
        ' exits before any table or transaction is changed.
        If clsUtilData.POSMainSystemCompany = MainSystemForCompany.SYREBEXINDONESIA Then
            If Not (iTransID = 0 And iComID = 0) Then
                dtTransactionDetail = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, iTransID, iComID, True)

                If SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtTransactionDetail) = False Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")

                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(resultText, POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If

        End If

        ' Both IDs zero means no transaction was found for any status tried. The table is only set
        ' back to empty or available, and a dummy table gets deleted flag 1.
        If iTransID = 0 And iComID = 0 Then
            If bIsDummyTable Then
                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID, 1)
            End If
            UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID, TableStatus.emptytable_or_available, "")

            ' The QR ordering code of a freed table is removed only when ordering from the web API
            ' is enabled.
            If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, selectedTableID)
            End If
        Else
            ' The arrays start empty and grow by one with each ReDim Preserve, so Length - 1 is
            ' always the slot just added.
            ReDim ListOfTransID(-1), ListOfComID(-1)
            ' Split transactions are collected only when AutoCloseTransactionAfterPaid is 0 and
            ' the shop has the split feature. For example, an original with two splits gives
            ' ListOfTransID = {s1, s2, original}.
            If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 And clsUtilData.POSShopProperty("HasSplitTransactionFeature") = 1 Then
                dtTransaction = GetSplitTransactionFromOriginalTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, iTransID, iComID, 0)
                For iIndex = 0 To dtTransaction.Rows.Count - 1
                    ReDim Preserve ListOfTransID(ListOfTransID.Length)
                    ListOfTransID(ListOfTransID.Length - 1) = dtTransaction.Rows(iIndex)("SplitTransactionID")

                    ReDim Preserve ListOfComID(ListOfComID.Length)
                    ListOfComID(ListOfComID.Length - 1) = dtTransaction.Rows(iIndex)("SplitComputerID")
                Next
            End If

            ' The original transaction is appended last, so its split transactions are closed
            ' before it.
            ReDim Preserve ListOfTransID(ListOfTransID.Length)
            ListOfTransID(ListOfTransID.Length - 1) = iTransID
            ReDim Preserve ListOfComID(ListOfComID.Length)
            ListOfComID(ListOfComID.Length - 1) = iComID
            For iIndex = 0 To ListOfTransID.Length - 1
                ' The table-number rows are read before the transaction is closed. The table loop
                ' further down uses this snapshot, so it still has the list after the close calls.
                dtTransaction = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))

                ' Vouchers and coupons are cleared only when closing from an empty-order table.
                If TableType = TableStatus.emptyorder_table Then ClearVoucherAndCouponWhenCloseDeleteTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))

                ' With the e-voucher feature on, unused e-vouchers for this transaction go through
                ' the reset and sync call before the close.
                If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
                    UnuseEVoucher_CheckAndResetUnuseEVoucherToSyncDetailIntoDB(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), clsUtilData.POSCurrentDate, False)
                End If

                'ส่วนของการ confirm finish
                If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                    Dim dtOrder As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), True)

                    If dtOrder.Rows.Count > 0 Then
                        ' TransactionAdditionalType 10 marks a web-API order here. It gets the
                        ' finish time, the staff ID and a cleanup of the per-product price temp
                        ' rows before the close.
                        If dtOrder.Rows(0)("TransactionAdditionalType") = 10 Then
                            UpdateFinishTimeInWebAPIDetail(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), resultText, clsUtilData.POSStaffData.iStaffID)

                            Call DeleteOrderDetailPriceEachProductCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))
                        End If
                    End If
                End If

                ' Closes the order with the table-number status chosen above and with the shared
                ' server time.
                Call CloseTransactionOrder(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), iTableNoStatus, resultText) ' ปิดรายการ

                ' Buffet : แอดออเดอร์หลังจ่ายเงินแล้ว
                If clsUtilData.POSBuffet_AddOrderAfterPaidTransaction <> 0 And clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
                    Dim ret As String = ""
                    clsVariable.clsManageOrder.Buffet_ManageOrderDataAfterPaidTransaction(ListOfTransID(iIndex), ListOfComID(iIndex), ret)

                    'ใส่ส่วนของ Normal Discount 
                    clsVariable.clsPayment.InsertOrderDiscountDetailForPaidTransaction(ListOfTransID(iIndex), ListOfComID(iIndex), ret)

                    UpdateTransactionReceiptAmount(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))
                End If

                ' A False result exits the whole Sub. Transactions later in the list and the table
                ' resets below for this transaction are then not reached.
                If TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                        ListOfTransID(iIndex), ListOfComID(iIndex), clsUtilData.POSProgramPropertyList, _
                                                                        clsUtilData.POSMainProperty, clsUtilData.POSShopProperty, clsUtilData.POSComputerProperty, _
                                                                        False, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, clsUtilData.POSUseLockTableFunction, resultText) = False Then Exit Sub

                ' Program property 35 set to 1 deletes this transaction's credit-card temp rows.
                If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 35, 0) = 1 Then
                    DeleteCreditCardDetailInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))
                End If

                ' Runs over every table snapshotted for this transaction, so combined tables are
                ' all released. For example, a transaction on tables 3 and 4 resets both tables.
                For iNumOfRecord = 0 To dtTransaction.Rows.Count - 1
                    ' Paid tables skip CloseTableForOrder, while every table, paid or not, gets
                    ' its status set back to empty or available.
                    If TableType <> TableStatus.finishpaid_table Then Call CloseTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), dtTransaction.Rows(iNumOfRecord)("TableID"))
                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransaction.Rows(iNumOfRecord)("TableID"), TableStatus.emptytable_or_available, "")

                    ' An exception while reading IsDummy or flagging the dummy table is swallowed,
                    ' so the remaining tables are still released.
                    Try
                        'Update สถานะของ Dummy Table ให้เป็นไม่ใช้แล้ว
                        If dtTransaction.Rows(iNumOfRecord)("IsDummy") = 1 Then
                            SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransaction.Rows(iNumOfRecord)("TableID"), 1)
                        End If
                    Catch ex As Exception
                    End Try

                    If clsUtilData.POSOrderingFromWebAPIFeature = True Then OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransaction.Rows(iNumOfRecord)("TableID"))
                Next
                ' After the table loop, the transaction's front table ID is set to the table the
                ' close started from, and its table link is removed.
                UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), selectedTableID)
                RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))

                ' With auto-close off, the front transaction row is deleted and the close time is
                ' stamped. With auto-close on, both steps are skipped.
                If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
                    DeleteOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex))
                    SetCloseTimeForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, ListOfTransID(iIndex), ListOfComID(iIndex), resultText, False)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns the rows returned by GetTable into Data_TableDetail items. It derives each table's
    ''' status, its combined-table name and its locking computer name, and keeps only statuses in
    ''' onlyTableStatus. An empty filter keeps every table. The method writes zero into DBNull cells
    ''' of dtTable itself. Any exception is logged and returned in resultText with False.
    ''' </summary>
    Friend Function InsertTableFromDataTableToList(ByVal clsVariable As ClassGlobalVariable, ByRef tableList As List(Of Data_TableDetail), ByVal dtTable As DataTable, ByVal dtAllTableNoForOrder As DataTable, ByVal onlyTableStatus As TableStatus(), ByRef resultText As String) As Boolean
        Dim iNumOfRecord As Integer
        Dim i As Integer
        Dim status As TableStatus

        Dim dtOpenTime As DateTime
        Dim dtBeginTime As DateTime
        Dim dtEndTime As DateTime
        Dim dtPrintWarningTime As DateTime
        Dim bHasOrder As Boolean

        Dim bIsCombineTable As Boolean
        Dim bIsSplitTransaction As Boolean
        Dim iNoUnSubmitOrder As Integer

        Dim szCurrentTransName As String = ""
        Dim objStatusString As Object

        'Find Number Of Transaction List
        For iNumOfRecord = 0 To dtTable.Rows.Count - 1
            ' Collects the IDs of computers currently holding a table so all their names can be
            ' read with one ListComputerName call. For example, access values 3, 0 and 5 give "3,
            ' 5, ".
            If dtTable.Rows(iNumOfRecord)("CurrentAccessComputer") <> 0 Then
                szCurrentTransName = szCurrentTransName & dtTable.Rows(iNumOfRecord)("CurrentAccessComputer") & ", "
            End If
        Next

        Dim dtComputerName As DataTable
        If szCurrentTransName <> "" Then
            ' Drops the trailing ", " added by the loop, so "3, 5, " becomes "3, 5". With no
            ' locked tables an empty DataTable is used and no query runs.
            szCurrentTransName = Mid(szCurrentTransName, 1, Len(szCurrentTransName) - 2)
            dtComputerName = ListComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, szCurrentTransName)
        Else
            dtComputerName = New DataTable
        End If

        Dim isCallForCheckBill As Boolean = False
        Dim iIsPrintTableNo As Integer = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1039, 0)

        Dim displayType As DisplayCombineTableNameType
        If iIsPrintTableNo = 1 Then
            displayType = DisplayCombineTableNameType.MinMaxTableNo
        Else
            displayType = DisplayCombineTableNameType.AllTableName
        End If

        ' Check-bill status is only reported when the caller asks for waitfor_pos_checkbill.
        ' Otherwise every row's CallForCheckBill is forced to 0 below.
        For i = 0 To onlyTableStatus.Length - 1
            If onlyTableStatus(i) = TableStatus.waitfor_pos_checkbill Then
                isCallForCheckBill = True
                Exit For
            End If
        Next

        Try
            tableList = New List(Of Data_TableDetail)

            For iNumOfRecord = 0 To dtTable.Rows.Count - 1
                ' Null IDs, customer counts and member are replaced with 0 in the row itself. This
                ' lets the later comparisons and the NewTableData call read plain numbers.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("TransactionID")) = True Then dtTable.Rows(iNumOfRecord)("TransactionID") = 0
                If IsDBNull(dtTable.Rows(iNumOfRecord)("ComputerID")) = True Then dtTable.Rows(iNumOfRecord)("ComputerID") = 0
                If IsDBNull(dtTable.Rows(iNumOfRecord)("NoCustomer")) = True Then dtTable.Rows(iNumOfRecord)("NoCustomer") = 0
                If IsDBNull(dtTable.Rows(iNumOfRecord)("NoCustomerWhenOpen")) = True Then dtTable.Rows(iNumOfRecord)("NoCustomerWhenOpen") = 0
                If IsDBNull(dtTable.Rows(iNumOfRecord)("MemberID")) = True Then dtTable.Rows(iNumOfRecord)("MemberID") = 0

                ' A missing time becomes Nothing, which for a DateTime is its minimum value.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("OpenTime")) = False Then
                    dtOpenTime = dtTable.Rows(iNumOfRecord)("OpenTime")
                Else
                    dtOpenTime = Nothing
                End If

                If IsDBNull(dtTable.Rows(iNumOfRecord)("BeginTime")) = False Then
                    dtBeginTime = dtTable.Rows(iNumOfRecord)("BeginTime")
                Else
                    dtBeginTime = Nothing
                End If

                If IsDBNull(dtTable.Rows(iNumOfRecord)("EndTime")) = False Then
                    dtEndTime = dtTable.Rows(iNumOfRecord)("EndTime")
                Else
                    dtEndTime = Nothing
                End If

                If IsDBNull(dtTable.Rows(iNumOfRecord)("PrintWarningTime")) = False Then
                    dtPrintWarningTime = dtTable.Rows(iNumOfRecord)("PrintWarningTime")
                Else
                    dtPrintWarningTime = Nothing
                End If

                ' HasOrder is treated as a flag: DBNull or 0 mean no order and any other value
                ' means an order exists.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("HasOrder")) = True Then
                    bHasOrder = False
                Else
                    If dtTable.Rows(iNumOfRecord)("HasOrder") = 0 Then
                        bHasOrder = False
                    Else
                        bHasOrder = True
                    End If
                End If

                If IsDBNull(dtTable.Rows(iNumOfRecord)("NoPrintBillDetail")) = True Then dtTable.Rows(iNumOfRecord)("NoPrintBillDetail") = 0
                If IsDBNull(dtTable.Rows(iNumOfRecord)("PrintBeginTime")) = True Then dtTable.Rows(iNumOfRecord)("PrintBeginTime") = 0

                ' CallForCheckBill is kept only when the filter contains the check-bill status.
                ' Zeroing it otherwise means such tables show as on-hold.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("CallForCheckBill")) = False Then
                    If isCallForCheckBill = False Then
                        dtTable.Rows(iNumOfRecord)("CallForCheckBill") = 0
                    End If
                Else
                    dtTable.Rows(iNumOfRecord)("CallForCheckBill") = 0
                End If

                ' The variable now holds this row's transaction name, not the computer list built
                ' earlier.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("CurrentTransName")) = False Then
                    szCurrentTransName = dtTable.Rows(iNumOfRecord)("CurrentTransName")
                Else
                    szCurrentTransName = ""
                End If

                If IsDBNull(dtTable.Rows(iNumOfRecord)("IsSplitTransaction")) = True Then
                    bIsSplitTransaction = False
                Else
                    If dtTable.Rows(iNumOfRecord)("IsSplitTransaction") = 1 Then
                        bIsSplitTransaction = True
                    Else
                        bIsSplitTransaction = False
                    End If
                End If

                ' The combined flag and combined name are reset for every row. Only status 1 rows
                ' can set them again.
                bIsCombineTable = False
                Dim szNormalMemoTableName As String = ""
                objStatusString = dtTable.Rows(iNumOfRecord)("Status")
                ' Database status 0 means empty, 2 reserved and 3 paid. Status 1 is split further
                ' by the checks below.
                If objStatusString = 0 Then
                    status = TableStatus.emptytable_or_available
                ElseIf objStatusString = 1 Then
                    ' The checks run in priority order: no order, then a printed bill count above
                    ' zero, then a check-bill call, then on-hold. For example, a table with
                    ' orders, one printed bill and a check-bill call shows as Unpaid.
                    If bHasOrder = False Then
                        status = TableStatus.emptyorder_table
                    ElseIf dtTable.Rows(iNumOfRecord)("NoPrintBillDetail") > 0 Then
                        status = TableStatus.Unpaid_table
                    ElseIf dtTable.Rows(iNumOfRecord)("CallForCheckBill") = 1 Then
                        status = TableStatus.waitfor_pos_checkbill
                    Else
                        status = TableStatus.orderonhold_table
                    End If

                    If IsDBNull(dtTable.Rows(iNumOfRecord)("TransactionID")) = True Then dtTable.Rows(iNumOfRecord)("TransactionID") = 0
                    If IsDBNull(dtTable.Rows(iNumOfRecord)("ComputerID")) = True Then dtTable.Rows(iNumOfRecord)("ComputerID") = 0

                    ' Builds a filter on dtAllTableNoForOrder for the other table rows of the same
                    ' transaction. MinMaxTableNo keeps this table in the match, while AllTableName
                    ' excludes it with TableID <>.
                    Select Case displayType
                        Case DisplayCombineTableNameType.MinMaxTableNo
                            szNormalMemoTableName = "TransactionID = " & dtTable.Rows(iNumOfRecord)("TransactionID") & " AND ComputerID = " & dtTable.Rows(iNumOfRecord)("ComputerID") & " AND TransactionID <> 0 AND ComputerID <> 0 "
                            ' i is reused here as the row count a combined table must exceed. It
                            ' is 1 when this table is in the match and 0 when it is excluded.
                            i = 1
                        Case Else
                            szNormalMemoTableName = "TransactionID = " & dtTable.Rows(iNumOfRecord)("TransactionID") & " AND ComputerID = " & dtTable.Rows(iNumOfRecord)("ComputerID") & " AND TableID <> " & dtTable.Rows(iNumOfRecord)("TableID") & " AND TransactionID <> 0 AND ComputerID <> 0 "
                            i = 0
                    End Select

                    Dim rowsMemoTable As DataRow() = dtAllTableNoForOrder.Select(szNormalMemoTableName)

                    szNormalMemoTableName = ""
                    ' A table counts as combined when more rows match than the threshold. For
                    ' example, a transaction on tables A1, A2 and A3 gives 3 rows in MinMax mode,
                    ' which is above 1, and 2 rows in AllTableName mode, which is above 0.
                    If rowsMemoTable.Length <= i Then
                        bIsCombineTable = False
                    Else
                        bIsCombineTable = True
                        Select Case displayType
                            Case DisplayCombineTableNameType.MinMaxTableNo
                                ' MinMax mode joins the first and last matching row names with
                                ' "-", for example "A1-A3". Which rows come first depends on the
                                ' order of the rows in dtAllTableNoForOrder.
                                If rowsMemoTable.Length = 1 Then
                                    szNormalMemoTableName = rowsMemoTable(0)("TableName")
                                Else
                                    szNormalMemoTableName = rowsMemoTable(0)("TableName") & "-" & rowsMemoTable(rowsMemoTable.Length - 1)("TableName")
                                End If
                            Case Else
                                ' AllTableName mode lists every other linked table joined by "+".
                                ' For A1 in the example this gives "A2+A3", and Mid then removes
                                ' the final "+".
                                For i = 0 To rowsMemoTable.Length - 1
                                    szNormalMemoTableName = szNormalMemoTableName & rowsMemoTable(i)("TableName") & "+"
                                Next
                                szNormalMemoTableName = Mid(szNormalMemoTableName, 1, Len(szNormalMemoTableName) - 1)
                        End Select
                    End If

                ElseIf objStatusString = 2 Then
                    status = TableStatus.ReserveTable
                ElseIf objStatusString = 3 Then
                    status = TableStatus.finishpaid_table
                End If

                ' A null unsubmitted-order count is read as 0.
                If IsDBNull(dtTable.Rows(iNumOfRecord)("NoUnSubmitOrder")) = False Then
                    iNoUnSubmitOrder = dtTable.Rows(iNumOfRecord)("NoUnSubmitOrder")
                Else
                    iNoUnSubmitOrder = 0
                End If

                '----Check TableStatus that is be Filter from Property of ClassGlobalVariable 
                Dim bIsAddToList As Boolean
                ' onlyTableStatus is an allow-list. Zero entries let every table through,
                ' otherwise only matching statuses are added.
                If onlyTableStatus.Length = 0 Then
                    bIsAddToList = True
                Else
                    bIsAddToList = False
                    For i = 0 To onlyTableStatus.Length - 1
                        If status = onlyTableStatus(i) Then
                            bIsAddToList = True
                            Exit For
                        End If
                    Next
                End If

                If bIsAddToList = True Then
                    Dim szUserLockName As String = ""
                    ' The lock name comes from the computer-name table loaded once at the start. A
                    ' computer not found there leaves the name empty.
                    If dtTable.Rows(iNumOfRecord)("CurrentAccessComputer") <> 0 Then
                        Dim rows As DataRow() = dtComputerName.Select("ComputerID = " & dtTable.Rows(iNumOfRecord)("CurrentAccessComputer"))
                        If rows.Length <> 0 Then szUserLockName = rows(0)("ComputerName")
                    End If

                    tableList.Add(Data_TableDetail.NewTableData(dtTable.Rows(iNumOfRecord)("TableID"), _
                                                        dtTable.Rows(iNumOfRecord)("ZoneID"), _
                                                        status, _
                                                        dtTable.Rows(iNumOfRecord)("TableName"), _
                                                        dtTable.Rows(iNumOfRecord)("Capacity"), _
                                                        szCurrentTransName, _
                                                        dtTable.Rows(iNumOfRecord)("MemberID"), _
                                                        dtTable.Rows(iNumOfRecord)("NoCustomer"), _
                                                        dtTable.Rows(iNumOfRecord)("NoCustomerWhenOpen"), _
                                                        bHasOrder, _
                                                        dtTable.Rows(iNumOfRecord)("NoPrintBillDetail"), _
                                                        dtOpenTime, _
                                                        bIsCombineTable, _
                                                        szNormalMemoTableName, _
                                                        dtTable.Rows(iNumOfRecord)("TransactionID"), _
                                                        dtTable.Rows(iNumOfRecord)("ComputerID"), _
                                                        dtBeginTime, dtEndTime, _
                                                        dtPrintWarningTime, _
                                                        dtTable.Rows(iNumOfRecord)("PrintBeginTime"), _
                                                        dtTable.Rows(iNumOfRecord)("CallForCheckBill"), _
                                                        dtTable.Rows(iNumOfRecord)("CurrentAccessComputer"), _
                                                        szUserLockName, _
                                                        CBool(dtTable.Rows(iNumOfRecord)("IsDummy")), _
                                                        bIsSplitTransaction, _
                                                        iNoUnSubmitOrder))
                End If
            Next
        Catch ex As Exception
            ' The full exception text is returned and logged to the error table, and the partly
            ' filled list is left in tableList.
            resultText = ex.ToString
            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Lets staff pick a reservation for the table through frmSelectReserveToOpenTransaction and
    ''' opens from it. Cancel returns False with the table's current status, and an occupied table
    ''' returns False with a refusal message. A chosen reservation on an empty or reserved table is
    ''' handed to OpenNewTransactionFromReserveTable. The Using block disposes the form on every
    ''' return.
    ''' </summary>
    Friend Function TestReserveOpen(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByVal saleMode As Integer, ByVal noOfCustomer As Integer, ByVal customerName As String, ByVal memberID As Integer, ByRef transactionID As Integer, ByRef computerID As Integer, ByRef returnTableStatus As TableStatus, ByRef resultText As String) As Boolean
        Dim currentTableStatus As TableStatus
        Using frm As New frmSelectReserveToOpenTransaction(clsVariable, tableID)
            frm.ShowDialog()

            ' The status is read after the dialog closes, so it reflects any change made while the
            ' dialog was open.
            currentTableStatus = POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)
            If frm.OpenTransactionResult = frmSelectReserveToOpenTransaction.OpenTransactionType.CancelOpen Then
                returnTableStatus = currentTableStatus
                Return False
            End If

            Select Case currentTableStatus
                Case TableStatus.emptytable_or_available, TableStatus.ReserveTable
                    Select Case frm.OpenTransactionResult
                        Case frmSelectReserveToOpenTransaction.OpenTransactionType.OpenFromReserve
                            customerName = frm.ReserveName

                            ' The result, transaction IDs and resultText all come from
                            ' OpenNewTransactionFromReserveTable.
                            Return OpenNewTransactionFromReserveTable(clsVariable, frm.ReserveID, frm.ReserveProductLevelID, tableID, frm.ReserveNoOfCustomer, saleMode, transactionID, computerID, resultText)

                        ' OpenNormal reaches the end of the function without a Return.
                        ' Visual Basic then returns False and leaves returnTableStatus and resultText
                        ' unchanged.
                        Case frmSelectReserveToOpenTransaction.OpenTransactionType.OpenNormal

                    End Select

                Case Else
                    ' Any status other than empty or reserved is refused with a fixed message,
                    ' which is not taken from the language table.
                    resultText = "โต๊ะตัวนี้มีคนนั่งแล้ว ไม่อนุญาตให้เปิดโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น"
                    returnTableStatus = currentTableStatus
                    Return False
            End Select
        End Using
    End Function

    ''' <summary>
    ''' Removes, in place, the rows that must not be reused for a new order on the table. A row is
    ''' removed when its sale mode has AutoCloseTransactionAfterPaid = 0 or its status is neither
    ''' ReserveHold nor Open. The rows left are open or held transactions whose sale mode closes
    ''' automatically after payment.
    ''' </summary>
    Private Sub RetrieveOnlyOpenTransactionStatus(ByRef dtTransactionForThisTable As DataTable)
        If dtTransactionForThisTable.Rows.Count = 0 Then Exit Sub

        Dim bIsContainData As Boolean
        Dim datarowIndex As Integer
        Dim iIndex, i As Integer

        '-----
        Dim listSaleMode As Integer() = {}
        ' The default main property stands for sale mode 1, so sale mode 1 joins the list when its
        ' auto-close is 0.
        If clsUtilData.POSDefaultMainProperty("AutoCloseTransactionAfterPaid") = 0 Then
            ReDim Preserve listSaleMode(listSaleMode.Length)
            listSaleMode(listSaleMode.Length - 1) = 1
        End If
        ' Each shop sale mode whose auto-close is 0 is added, so these modes can be matched
        ' against each transaction row.
        For iIndex = 0 To clsUtilData.POSShopSaleModeProperty.Rows.Count - 1
            If clsUtilData.POSShopSaleModeProperty.Rows(iIndex)("AutoCloseTransactionAfterPaid") = 0 Then
                ReDim Preserve listSaleMode(listSaleMode.Length)
                listSaleMode(listSaleMode.Length - 1) = clsUtilData.POSShopSaleModeProperty.Rows(iIndex)("SaleMode")
            End If
        Next
        For datarowIndex = 0 To dtTransactionForThisTable.Rows.Count - 1
            ' The For bound was fixed when the loop started, but removals shrink the table. The
            ' index can then reach the new row count exactly, and this check exits at that point.
            If datarowIndex = dtTransactionForThisTable.Rows.Count Then Exit Sub
            bIsContainData = False
            For i = 0 To listSaleMode.Length - 1
                If dtTransactionForThisTable.Rows(datarowIndex)("SaleMode") = listSaleMode(i) Then
                    bIsContainData = True
                    Exit For
                End If
            Next

            ' Any status other than ReserveHold or Open marks the row for removal, whatever its
            ' sale mode.
            Select Case dtTransactionForThisTable.Rows(datarowIndex)("TransactionStatusID")
                Case TransStatus.ReserveHold, TransStatus.Open
                Case Else
                    bIsContainData = True
            End Select

            ' Stepping the index back after RemoveAt makes the next pass look at the row that
            ' moved into the freed slot.
            If bIsContainData = True Then
                dtTransactionForThisTable.Rows.RemoveAt(datarowIndex)
                datarowIndex = datarowIndex - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Get Transaction data for specific table and check if this table can open new transaction.
    ''' </summary>
    ''' <returns>
    ''' True : If this table can create new transaction.
    ''' False : If this table already has transaction link to it.
    ''' </returns>
    ''' <remarks>
    ''' This Table Can Open New Transaction Only When
    ''' 1. Never Create Transaction on this table. In this case we need to create new transactionID, computerID, tableNoForTransaction link with this table
    ''' 2. The last transaction on this table is already closed. So we can use this computerID, tableNoForTransaction to link to this table
    ''' </remarks>
    Friend Function OpenNewTransactionFromEmptyTable(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByVal saleMode As Integer, ByVal noOfCustomer As Integer, ByVal customerName As String, ByVal memberID As Integer, ByRef transactionID As Integer, ByRef computerID As Integer, ByRef returnTableStatus As TableStatus, ByRef resultText As String) As Boolean
        ' A table with a leftover open or held transaction reuses it instead of creating one. An
        ' occupied table held by this computer or by nobody returns its open transaction.
        ' resultText and returnTableStatus report what happened.
        FrontDisplayDevice.FrontDisplayDevice.DisplayDefaultTextInDisplayDevice()

        transactionID = 0
        computerID = 0
        ' The customer count is capped at 20000. The same cap is applied in both reserve-open
        ' functions.
        If noOfCustomer > 20000 Then noOfCustomer = 20000

        Dim bIsDummyTable As Boolean = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
        ' A deleted table, dummy or not, fails at once with the "not found" text.
        If IsTableDeletedStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, bIsDummyTable) Then
            resultText = POSLanguageFunction.GetLanguageText(1, 120, "This table is not found.")
            Return False
        End If

        Dim dtCurrentDate As DateTime = clsUtilData.POSCurrentDate
        Dim dtServerDateTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim resetTextTime As String = FormatDateTimeForMySQL(dtServerDateTime)
        Dim currentTableStatus As TableStatus
        Dim dtResult As DataTable
        Dim pricegroupID As Integer
        currentTableStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)
        Select Case currentTableStatus
            Case TableStatus.emptytable_or_available, TableStatus.ReserveTable
                ' Today's transactions for this table are read and filtered, so only an open or
                ' held one that may be reused is left.
                dtResult = GetTransactionForThisTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, FormatDateForMySQL(clsUtilData.POSCurrentDate), tableID)
                RetrieveOnlyOpenTransactionStatus(dtResult)

                If dtResult.Rows.Count = 0 Then '----------If this table never create any transaction
                    ' With a member, the price group comes from the member group's promotion at
                    ' the server time. A member that is not found, or no member, gives price group
                    ' 0.
                    If memberID > 0 Then
                        dtResult = GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)
                        If dtResult.Rows.Count = 0 Then
                            pricegroupID = 0
                        Else
                            pricegroupID = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID(dtServerDateTime, dtResult.Rows(0)("MemberGroupID"), dtCurrentDate)
                        End If
                    Else
                        pricegroupID = 0
                    End If

                    ' The table lock is taken around the status update, new ID, transaction row
                    ' and table link, so these steps run together. UnLockAllTable runs in Catch
                    ' and again in Finally, so it is called on both success and failure.
                    Call LockTableForOpenEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                    Try
                        UpdateTableStatusWhenCreateNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSComputerID) ' Update tableForTable
                        transactionID = GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID) ' Update Key
                        computerID = clsUtilData.POSComputerID
                        AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, clsUtilData.POSStaffData.iStaffID, customerName, saleMode, noOfCustomer, dtCurrentDate, resetTextTime, clsUtilData.POSShopID, memberID, pricegroupID)
                        AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID, 0)

                        'Update TableID In Front OrderTransaction
                        UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID)

                        If clsUtilData.POSShopProperty("HasBuffetFeature") = 1 Then SetBeginTimeInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, resetTextTime)
                    Catch ex As Exception
                        UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                        InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At OpenNewTransactionFromEmptyTable : " & ex.ToString)
                        resultText = ex.ToString
                        Return False
                    Finally
                        UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                    End Try
                    ' The reference number is created after the lock is released. It is printed
                    ' unless the main-system company is VALRALOR.
                    If clsUtilData.POSCreateReferenceNoForTransaction = 1 Then
                        AutoCreateTransactionReferenceNo(clsVariable, transactionID, computerID, "", resultText)
                        If clsUtilData.POSMainSystemCompany <> POSTypeClass.MainSystemForCompany.VALRALOR Then PrintTransactionReferenceNoToPrinter(clsVariable, transactionID, computerID, resultText)
                    End If

                    ' Opening on a dummy table sets its deleted flag back to 0.
                    If bIsDummyTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, 0)

                    returnTableStatus = TableStatus.emptyorder_table
                    Return True
                Else
                    ' Reuses the first leftover transaction. A ReserveHold one is taken off hold
                    ' with the server time.
                    transactionID = dtResult.Rows(0)("TransactionID")
                    computerID = dtResult.Rows(0)("ComputerID")

                    If dtResult.Rows(0)("TransactionStatusID") = TransStatus.ReserveHold Then
                        SetStatusHoldCurrentOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, False, resetTextTime)
                    End If

                    ' A table link is added when the transaction has none, or when its first link
                    ' points at another table. In that case HistoryTrack goes up by one, for
                    ' example from 2 to 3.
                    dtResult = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID)
                    If dtResult.Rows.Count = 0 Then
                        AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID, 0)
                    ElseIf dtResult.Rows(0)("TableID") <> tableID Then
                        AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID, dtResult.Rows(0)("HistoryTrack") + 1)
                    End If

                    ' Reusing a transaction returns on-hold, not empty-order, and writes a note to
                    ' the error table with both IDs.
                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, TableStatus.orderonhold_table)

                    returnTableStatus = TableStatus.orderonhold_table
                    Dim szErrorText As String = "Empty Table (TableID = " & tableID & ") Has Transaction Link To it --> TransactionID = " & transactionID & ", ComputerID = " & computerID
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, szErrorText)

                    If bIsDummyTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, 0)

                    Return True
                End If
            Case Else
                ' The table is already occupied. Another computer holding it gets a refusal naming
                ' that computer when its name is known.
                Dim iAccessComp As Integer = GetCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
                If iAccessComp <> 0 And iAccessComp <> clsUtilData.POSComputerID Then
                    Dim szComName As String = GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, iAccessComp)
                    If szComName <> "" Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 45, "โต๊ะตัวนี้ถูกเปิดและกำลังถูกใช้งานโดย") & szComName & POSLanguageFunction.GetLanguageText(1, 46, " จึงไม่สามารถให้เปิดโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
                    Else
                        resultText = POSLanguageFunction.GetLanguageText(1, 47, "โต๊ะตัวนี้ถูกเปิดและกำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถให้เปิดโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
                    End If
                    returnTableStatus = currentTableStatus
                    Return False
                Else
                    ' Held by this computer or by nobody: the open transaction on the table is
                    ' looked up.
                    dtResult = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, CStr(TransStatus.Open), clsUtilData.POSShopID)
                    If dtResult.Rows.Count = 0 Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 56, "ไม่พบรายการของโต๊ะที่เลือก อาจเป็นไปได้ที่รายการของโต๊ะตัวนี้ถูกปิดโดยเครื่องอื่น" & " " & " หรือสถานะของโต๊ะค้างไว้ โปรแกรมจะทำการปิดโต๊ะตัวนี้")

                        ' No open transaction behind an occupied table means it is left over. The
                        ' table is closed through the empty-order path, and False is returned with
                        ' status empty.
                        CloseSelectTableInThisTransaction(clsVariable, TableStatus.emptyorder_table, tableID)

                        returnTableStatus = TableStatus.emptytable_or_available

                        Return False
                    Else
                        ' The existing open transaction is returned with True and the status read
                        ' earlier, and a dummy table gets flag 0.
                        If bIsDummyTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, 0)

                        transactionID = dtResult.Rows(0)("TransactionID")
                        computerID = dtResult.Rows(0)("ComputerID")

                        returnTableStatus = currentTableStatus

                        Return True
                    End If
                End If
        End Select
    End Function
#End Region

#Region "Reserve Function"
    ''' <summary>
    ''' Creates a new transaction for a reservation on the caller's table. It takes a new ID for
    ''' this computer and writes the reservation's customer, member and price group. It then stamps
    ''' the reserve time and staff, sets the front table ID and links the reservation to the new
    ''' transaction. It takes no lock itself, and OpenNewTransactionFromReserveTable calls it inside
    ''' its lock.
    ''' </summary>
    Friend Sub CreateNewTransactionFromReserveDetail(ByVal clsVariable As ClassGlobalVariable, ByVal reserveData As Data_ReserveDetail, ByVal tableID As Integer, ByVal noOfCustomer As Integer, ByVal saleMode As Integer, ByVal memberPriceID As Integer, ByVal createDateTime As String, ByRef transactionID As Integer, ByRef computerID As Integer)
        Dim resetTime As String
        Dim szCustomerName As String

        transactionID = 0
        computerID = 0

        If noOfCustomer > 20000 Then noOfCustomer = 20000

        ' The reserve time is placed on the current POS date with seconds set to zero. For
        ' example, a reserve time of 19:30:45 becomes 19:30:00 on the POS date.
        Dim temp As New DateTime(clsUtilData.POSCurrentDate.Year, clsUtilData.POSCurrentDate.Month, clsUtilData.POSCurrentDate.Day, reserveData.ReserveTime.Hour, reserveData.ReserveTime.Minute, 0)
        resetTime = FormatDateTimeForMySQL(temp)

        transactionID = GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID)
        computerID = clsUtilData.POSComputerID
        ' The customer name is the reserved first and last names joined by two spaces.
        szCustomerName = reserveData.ReserveFirstName & "  " & reserveData.ReserveLastName

        ' createDateTime is the open time passed to the transaction row, while resetTime goes to
        ' the reserve details.
        AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, clsUtilData.POSStaffData.iStaffID, szCustomerName, saleMode, noOfCustomer, clsUtilData.POSCurrentDate, createDateTime, clsUtilData.POSShopID, reserveData.ReserveMemberID, memberPriceID)
        UpdateReserveTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, resetTime, reserveData.UpdateStaffID)
        UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID)
        POSRestaurantReserveSQL.InsertNewReserveLink(clsVariable.POSDBUtil, clsVariable.POSConn, reserveData.ReserveID, reserveData.ReserveProductLevelID, transactionID, computerID)
    End Sub

    ''' <summary>
    ''' Opens the table from a reservation. A cancelled reservation is refused, and one already
    ''' marked CustomerIsComing returns its linked transaction unchanged. Otherwise, under the
    ''' reserve-table lock, it creates or updates the linked transaction and links the table. It
    ''' then sets the reservation to CustomerIsComing and adds a reference number once the lock is
    ''' released.
    ''' </summary>
    Friend Function OpenNewTransactionFromReserveTable(ByVal clsVariable As ClassGlobalVariable, ByVal reserveID As Integer, ByVal reserveProductLevelID As Integer, ByVal tableID As Integer, ByVal noOfCustomer As Integer, ByVal saleMode As Integer, ByRef transactionID As Integer, ByRef computerID As Integer, ByRef resultText As String) As Boolean
        If noOfCustomer > 20000 Then noOfCustomer = 20000

        Dim reserveDetail As New Data_ReserveDetail
        ' The reservation is reloaded first, so its status and links are current when the cases
        ' below are chosen.
        If RefershReserveDetail(clsVariable, reserveID, reserveProductLevelID, reserveDetail, resultText) = False Then Return False

        Select Case reserveDetail.ReserveStatus
            Case ReserveStatus.CancelReserve
                resultText = "Reserve is already cancel."
                Return False
            ' Opening the same reservation again is harmless: it returns the IDs already linked
            ' and changes nothing.
            Case ReserveStatus.CustomerIsComing
                transactionID = reserveDetail.LinkToTransactionID
                computerID = reserveDetail.LinkToComputerID
                resultText = ""
                Return True
        End Select

        FrontDisplayDevice.FrontDisplayDevice.DisplayDefaultTextInDisplayDevice()

        Dim temp As New DateTime(clsUtilData.POSCurrentDate.Year, clsUtilData.POSCurrentDate.Month, clsUtilData.POSCurrentDate.Day, reserveDetail.ReserveTime.Hour, reserveDetail.ReserveTime.Minute, 0)
        Dim resetTime_reserveTime As String = FormatDateTimeForMySQL(temp)

        Dim bIsDummyTable As Boolean = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
        Dim dtServerDateTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim resetTimeWhenOpen As String = FormatDateTimeForMySQL(dtServerDateTime)

        Dim dtResult As DataTable
        Dim pricegroupID As Integer
        ' A member ID that no longer exists is set to 0 on the local copy. The price group then
        ' stays at its default of 0.
        If reserveDetail.ReserveMemberID > 0 Then
            dtResult = GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, reserveDetail.ReserveMemberID)
            If dtResult.Rows.Count = 0 Then
                reserveDetail.ReserveMemberID = 0
            Else
                pricegroupID = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID(dtServerDateTime, dtResult.Rows(0)("MemberGroupID"), clsUtilData.POSCurrentDate)
            End If
        Else
            pricegroupID = 0
        End If

        Try
            Call LockTableForOpenReserveTable(clsVariable.POSDBUtil, clsVariable.POSConn)

            ' A reservation with no linked transaction gets a new one. Otherwise the linked
            ' transaction is updated, using the reservation's own TableID instead of the tableID
            ' argument.
            If reserveDetail.LinkToTransactionID = 0 Then
                Call CreateNewTransactionFromReserveDetail(clsVariable, reserveDetail, tableID, noOfCustomer, saleMode, pricegroupID, resetTimeWhenOpen, transactionID, computerID)
            Else
                transactionID = reserveDetail.LinkToTransactionID
                computerID = reserveDetail.LinkToComputerID

                Dim szCustomerName As String = reserveDetail.ReserveFirstName & "  " & reserveDetail.ReserveLastName

                UpdateTransactionFromReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, clsUtilData.POSStaffData.iStaffID, szCustomerName, saleMode, noOfCustomer, clsUtilData.POSCurrentDate, resetTimeWhenOpen, reserveDetail.TableID, clsUtilData.POSShopID, reserveDetail.ReserveMemberID, pricegroupID)
            End If

            ' The table status and a table link at history track 0 are written for both the new
            ' and the updated transaction.
            UpdateTableStatusWhenCreateNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSComputerID) ' Update tableForTable
            AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, tableID, 0)

            Call POSRestaurantReserveSQL.UpdateReserveStatus(clsVariable.POSDBUtil, clsVariable.POSConn, reserveID, reserveProductLevelID, ReserveStatus.CustomerIsComing)

            If bIsDummyTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, 0)

            ' The lock is released before the reference number is made. An exception after this
            ' point releases it a second time in Catch.
            UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)

            If clsUtilData.POSCreateReferenceNoForTransaction = 1 Then
                AutoCreateTransactionReferenceNo(clsVariable, transactionID, computerID, "", resultText)
            End If
        Catch ex As Exception
            UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function
#End Region

#Region "Close Table"
    ''' <summary>
    ''' Closes a table according to its current status. Empty, on-hold and unpaid tables are refused
    ''' with False. Empty-order, paid and reserved tables go to CloseSelectTableInThisTransaction
    ''' with that status. A status matched by no case returns True without doing anything.
    ''' </summary>
    Friend Function CloseTable(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByRef resultText As String) As Boolean
        Select Case GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)
            Case TableStatus.emptytable_or_available
                resultText = POSLanguageFunction.GetLanguageText(1, 40, "โต๊ะว่างเรียบร้อยแล้ว")
                Return False
            Case TableStatus.orderonhold_table, TableStatus.Unpaid_table
                resultText = POSLanguageFunction.GetLanguageText(1, 41, "โต๊ะตัวนี้ยังไม่ได้จ่ายเงิน ไม่สามารถทำการปิดโต๊ะได้")
                Return False
            Case TableStatus.emptyorder_table
                ' Only the empty-order case checks the other-computer lock. Paid and reserved
                ' tables close without that check.
                If IsTableAlreadyAccessByOtherComputer(clsVariable, tableID, resultText) = True Then Return False

                Call CloseSelectTableInThisTransaction(clsVariable, TableStatus.emptyorder_table, tableID)
            Case TableStatus.finishpaid_table
                Call CloseSelectTableInThisTransaction(clsVariable, TableStatus.finishpaid_table, tableID)
            Case TableStatus.ReserveTable
                Call CloseSelectTableInThisTransaction(clsVariable, TableStatus.ReserveTable, tableID)
        End Select

        resultText = ""
        Return True
    End Function
#End Region

#Region "Pop Up Select Table"
    ''' <summary>
    ''' Reloads the table list for a zone or a group of tables and filters it by status. When
    ''' reservations are enabled, reserve statuses are refreshed and overdue ones auto-cancelled
    ''' first, so the list shows current states. Errors are logged and returned as False with the
    ''' exception text.
    ''' </summary>
    Friend Function ReturnTableList(ByVal clsVariable As ClassGlobalVariable, ByRef tableList As List(Of Data_TableDetail), ByVal zoneID As Integer, ByVal groupOfTableID As String, ByVal listOfTableStatus As TableStatus(), ByRef resultText As String) As Boolean
        Dim dtTable As DataTable
        Dim dtAllTableNoForOrder As DataTable

        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("Start Return Table List Process", "")

        ' A zone ID of 0 is passed on as -1.
        If zoneID = 0 Then zoneID = -1

        ' Program property 27 is handed to GetTable, while InsertTableFromDataTableToList picks
        ' its naming style from property 1039.
        Dim iIsPrintTableNo As Integer = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 27, 0)

        Try
            If clsUtilData.POSShopProperty("HasReserveFeature") = 1 Then
                Call SetReserveStatusInTableNoAndAutoCancelReserve(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, FormatDateForMySQL(clsUtilData.POSCurrentDate), clsUtilData.POSShopProperty("ReleaseReserveTime"))
            End If

            dtAllTableNoForOrder = New DataTable
            ' dtAllTableNoForOrder goes in empty and is then read as the table-number rows that
            ' decide combined-table names.
            dtTable = GetTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, zoneID, groupOfTableID, clsUtilData.POSComputerID, dtAllTableNoForOrder, iIsPrintTableNo)
            If InsertTableFromDataTableToList(clsVariable, tableList, dtTable, dtAllTableNoForOrder, listOfTableStatus, resultText) = False Then Return False

        Catch ex As Exception
            resultText = ex.ToString

            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False
        End Try

        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("Finish Return Table List Process", " ")

        resultText = ""
        Return True
    End Function

#End Region

#Region "Transaction From Table"
    ''' <summary>
    ''' Loads the detail of one table by passing its ID as the table group with no status filter. A
    ''' missing table still returns True, with a new record whose iTableID is -1, so callers must
    ''' check that ID.
    ''' </summary>
    Friend Function GetTableDataFromTableID(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByRef tableData As Data_TableDetail, ByRef resultText As String) As Boolean
        Dim listOfTableStatus As TableStatus() = {}
        Dim tableList As New List(Of Data_TableDetail)
        If ReturnTableList(clsVariable, tableList, -1, CStr(tableID), listOfTableStatus, resultText) = False Then Return False

        If tableList.Count = 0 Then
            tableData = New Data_TableDetail
            tableData.iTableID = -1
        Else
            tableData = tableList(0)
        End If

        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Returns the table's current transaction, opening one when needed. An empty table opens one.
    ''' An occupied table held by no other computer is refreshed, and opens a new one only when the
    ''' refresh finds no transaction. A paid table is closed and then reopened. A reserved table or
    ''' an unknown status is refused.
    ''' </summary>
    Friend Function GetOrCreateNewTransactionFromTableID(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByVal saleMode As Integer, ByVal noOfCustomer As Integer, ByVal memberID As Integer, ByVal customerName As String, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim currentTableStatus As TableStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)
        Dim bIsUsedOpenNewTransaction As Boolean = False

        Select Case currentTableStatus
            Case TableStatus.emptytable_or_available
                bIsUsedOpenNewTransaction = True
            Case TableStatus.orderonhold_table, TableStatus.emptyorder_table, TableStatus.Unpaid_table
                If IsTableAlreadyAccessByOtherComputer(clsVariable, tableID, resultText) = True Then Return False

                ' The refresh by table ID returns True when a transaction is found. The function
                ' then returns it as it is.
                If RefreshTransactionDetail(clsVariable, tableID, transDetail, 0, resultText) = True Then Return True

                ' A failed refresh with no transaction ID opens a new transaction. A failed
                ' refresh that still has an ID returns False with the refresh's resultText.
                If transDetail.TransactionID <= 0 Then
                    bIsUsedOpenNewTransaction = True
                Else
                    Return False
                End If
            Case TableStatus.ReserveTable
                resultText = POSLanguageFunction.GetLanguageText(1, 42, "โต๊ะตัวนี้อยู่ในสถานะการจองอยู่")
                Return False
            Case TableStatus.finishpaid_table
                ' A paid table must close before a new transaction may open. A failed close
                ' returns its message.
                If CloseTable(clsVariable, tableID, resultText) = False Then Return False
                bIsUsedOpenNewTransaction = True
            Case Else
                resultText = POSLanguageFunction.GetLanguageText(1, 43, "Unknow Table Status")
                Return False
        End Select

        If bIsUsedOpenNewTransaction = True Then
            Dim iTransID, iComID As Integer
            ' currentTableStatus is passed by reference, so it now holds the status reported by
            ' the open. The final result comes from refreshing the transaction by its IDs.
            If OpenNewTransactionFromEmptyTable(clsVariable, tableID, saleMode, noOfCustomer, customerName, memberID, iTransID, iComID, currentTableStatus, resultText) = False Then Return False

            Return RefreshTransactionDetail(clsVariable, iTransID, iComID, transDetail, 0, resultText)
        Else
            resultText = ""
            Return True
        End If
    End Function
#End Region

#Region "Change And Combine Table Function"
    ''' <summary>
    ''' Chooses the permission name to check for a table action. Type 2 uses "MergeTable" if
    ''' permission 204 exists, 4 uses "UnMergeTable" for 205, and 3 uses "MoveOrderBetweenTable" for
    ''' 206. A missing permission or any other type leaves "MoveCombine_Table", so a type-2 request
    ''' without permission 204 checks "MoveCombine_Table".
    ''' </summary>
    Friend Function GetChangeCombineSplitCombinePermissionName(ByVal clsVariable As ClassGlobalVariable, ByVal moveDataType As Integer) As String
        Dim szStaffPermissionName As String = "MoveCombine_Table"
        Dim bIsExist As Boolean

        Select Case moveDataType
            Case 2 'Combine
                bIsExist = IsPermissionExist(clsVariable.POSDBUtil, clsVariable.POSConn, 204)
                If bIsExist = True Then
                    szStaffPermissionName = "MergeTable"
                End If
            Case 4 'SplitCombine
                bIsExist = IsPermissionExist(clsVariable.POSDBUtil, clsVariable.POSConn, 205)
                If bIsExist = True Then
                    szStaffPermissionName = "UnMergeTable"
                End If
            Case 3 'Move or Change
                bIsExist = IsPermissionExist(clsVariable.POSDBUtil, clsVariable.POSConn, 206)
                If bIsExist = True Then
                    szStaffPermissionName = "MoveOrderBetweenTable"
                End If
            Case Else
        End Select

        Return szStaffPermissionName
    End Function
    ''' <summary>
    ''' Checks that staff may move, merge or change the source table, then takes it for this
    ''' computer. It checks the table status, the printed-bill rules and the staff permission,
    ''' prompting for authorization outside the web service. It then takes the table's access lock
    ''' and returns the open or reserve transaction, its sale date and the staff who authorized.
    ''' Every refusal sets resultID 99. On success the lock stays set for the later process to use.
    ''' </summary>
    Friend Function CanChangeOrCombineTableOrMoveOrderFromTableID(ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer, ByVal moveDataType As Integer, ByRef fromTransID As Integer, ByRef fromTransComID As Integer, ByRef fromTransSaleDate As DateTime, ByRef moveTableStaffID As Integer, ByRef fromTableStatus As TableStatus, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim authorize As New Data_POSAuthorize
        Dim szStaffPermissionName As String
        Dim dtTransaction As DataTable

        moveTableStaffID = clsUtilData.POSStaffData.iStaffID
        ' -1 means no staff has authorized yet. Only the printed-bill branch below can replace it
        ' before the move-permission check.
        authorize.AuthorizeStaffID = -1
        fromTableStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, clsUtilData.POSShopID)

        Select Case fromTableStatus
            Case TableStatus.orderonhold_table, TableStatus.emptyorder_table
                '----------(ไม่ต้องทำอะไรทั้งสิ้น)
            Case TableStatus.Unpaid_table
                ' A table with a printed bill is refused when AllowMoveOrderAfterPrintBillDetail
                ' is 0. Otherwise LockEditOrderAfterPrintBillDetail decides: 1 needs the
                ' edit-after-bill permission, 2 or 3 refuse, and any other value passes.
                If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                    resultID = 99
                    Return False
                Else
                    Dim objPropertyValue As Object = clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail")
                    ' At the POS a dialog asks for a staff member with the permission, and a
                    ' cancel gives -1. Through the web service the current staff is checked
                    ' without a dialog.
                    If objPropertyValue = 1 Then
                        If clsVariable.FromWebService = False Then
                            authorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID, "AllowEditDataAfterPrintBillDetail", POSLanguageFunction.GetLanguageText(1, 11, "ไม่อนุญาตให้แก้ไขรายการ"), POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์"), True, False, False, -1)
                            If authorize.AuthorizeStaffID = -1 Then
                                resultID = 99
                                Return False
                            Else
                                moveTableStaffID = authorize.AuthorizeStaffID
                            End If
                        Else
                            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID, "AllowEditDataAfterPrintBillDetail", "", "", False) = False Then
                                resultText = POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์")
                                resultID = 99
                                Return False
                            End If
                        End If
                    ElseIf objPropertyValue = 2 Or objPropertyValue = 3 Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                        resultID = 99
                        Return False
                    End If
                End If
            Case TableStatus.finishpaid_table
                resultText = POSLanguageFunction.GetLanguageText(1, 44, "โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้")
                resultID = 99
                Return False
            ' Only on-hold, empty-order and unpaid tables get past the status check. Every other
            ' status, including empty and reserved, is refused.
            Case Else
                resultText = POSLanguageFunction.GetLanguageText(1, 58, "โต๊ะตัวนี้ไม่มีมีคนนั่งหรือจ่ายเงินแล้วจึงไม่สามารถให้เลือกโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
                resultID = 99
                Return False
        End Select

        'Authorize Staff Move Table or Order
        szStaffPermissionName = GetChangeCombineSplitCombinePermissionName(clsVariable, moveDataType)
        ' No prior authorization means the staff is prompted for the move permission, or checked
        ' without a prompt from the web service. If the printed-bill step already authorized
        ' someone, that staff member only needs the move permission, so a second prompt is
        ' avoided.
        If authorize.AuthorizeStaffID <= 0 Then
            If clsVariable.FromWebService = False Then
                authorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID, szStaffPermissionName, POSLanguageFunction.GetLanguageText(1, 13, "ไม่อนุญาตให้ย้ายหรือรวมโต๊ะ"), POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์"), False, False, False, -1)
                If authorize.AuthorizeStaffID = -1 Then
                    resultID = 99
                    Return False
                Else
                    moveTableStaffID = authorize.AuthorizeStaffID
                End If
            Else
                If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID, szStaffPermissionName, "", "", False) = False Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์")
                    resultID = 99
                    Return False
                End If
            End If
        Else
            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, authorize.AuthorizeStaffID, szStaffPermissionName, "", "", False) = False Then
                resultText = POSLanguageFunction.GetLanguageText(1, 14, "ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์")
                resultID = 99
                Return False
            End If
        End If

        ' The lock is checked only after authorization, and another computer's hold replaces
        ' resultText with a refusal about changes.
        If IsTableAlreadyAccessByOtherComputer(clsVariable, fromTableID, resultText) = True Then
            resultText = POSLanguageFunction.GetLanguageText(1, 15, "มีเครื่องอื่นใช้งานโต๊ะตัวนี้อยู่ ไม่อนุญาตให้ทำการเปลี่ยนแปลงรายการได้")
            resultID = 99
            Return False
        End If

        ' Marks this computer as the table's current accessor. Every failure path after this point
        ' sets the value back to 0 before returning.
        Call UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, clsUtilData.POSComputerID, True) 'Set Current table lock

        ' Both Open and Reserve transactions are searched by passing the two status values as a
        ' comma-separated list.
        dtTransaction = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, CStr(POSTypeClass.TransStatus.Open) & ", " & CStr(POSTypeClass.TransStatus.Reserve), clsUtilData.POSShopID)
        ' With no transaction found, the table is closed through the empty-order path and its lock
        ' released. The caller still gets False with a message.
        If dtTransaction.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 56, "ไม่พบรายการของโต๊ะที่เลือก อาจเป็นไปได้ที่รายการของโต๊ะตัวนี้ถูกปิดโดยเครื่องอื่น" & " หรือสถานะของโต๊ะค้างไว้ โปรแกรมจะทำการปิดโต๊ะตัวนี้")

            'Auto pos close this transaction link to this table.
            CloseSelectTableInThisTransaction(clsVariable, TableStatus.emptyorder_table, fromTableID)

            ' Set Current table release lock
            Call UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0, True)

            resultID = 99
            Return False
        End If

        fromTransID = dtTransaction.Rows(0)("TransactionID")
        fromTransComID = dtTransaction.Rows(0)("ComputerID")

        ' A split transaction may not be merged (type 2) or moved (type 3). Other types, such as
        ' split-combine (4), carry on.
        Dim bIsSplitTrans As Boolean = IsThisSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
        If bIsSplitTrans = True Then
            Select Case moveDataType
                Case 2 'Combine
                    resultText = POSLanguageFunction.GetLanguageText(1, 16, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้รวมโต๊ะได้")
                    Call UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0, True)
                    resultID = 99
                    Return False
                Case 3 'Move or Change
                    resultText = POSLanguageFunction.GetLanguageText(1, 90, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้ย้ายรายการได้")
                    Call UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0, True)
                    resultID = 99
                    Return False
            End Select
        End If

        ' The source sale date is returned with resultID 0, and the caller keeps the lock.
        fromTransSaleDate = GetTransactionSaleDate(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)

        resultText = ""
        resultID = 0
        Return True
    End Function
    ''' <summary>
    ''' Loads table detail rows for the given IDs through GetTable and
    ''' InsertTableFromDataTableToList without a status filter. When isRemoveTableSameTransction is
    ''' True, rows of the given transaction are dropped, and each other transaction is cut to its
    ''' first row. An empty ID array returns True with an empty list.
    ''' </summary>
    Private Function GetTableListDetailForCombineOrMove(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer(), ByVal isRemoveTableSameTransction As Boolean, ByVal removeThisTransID As Integer, ByVal removeThisTransComID As Integer, ByRef tableList As List(Of Data_TableDetail), ByRef resultText As String) As Boolean
        tableList = New List(Of Data_TableDetail)
        Dim listOfTableStatus As TableStatus()
        Dim dtTable As DataTable
        Dim dtAllTableNoForOrder As DataTable
        Dim iIsPrintTableNo As Integer = 0
        Dim tableRows As DataRow()
        Dim szTableIDString As String = ""
        Dim iIndex As Integer
        Dim i As Integer

        If tableID.Length = 0 Then
            resultText = ""
            Return True
        End If

        ' Zero IDs are skipped, so the placeholders left by the move and split functions never
        ' reach the query.
        For iIndex = 0 To tableID.Length - 1
            If tableID(iIndex) <> 0 Then
                szTableIDString = szTableIDString & tableID(iIndex) & ", "
            End If
        Next
        If szTableIDString <> "" Then
            szTableIDString = Mid(szTableIDString, 1, Len(szTableIDString) - 2)
        Else
            ' When every ID was zero, "-1" is sent, so the query still gets a non-empty list.
            szTableIDString = "-1"
        End If

        dtAllTableNoForOrder = New DataTable
        dtTable = GetTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, -1, szTableIDString, clsUtilData.POSComputerID, dtAllTableNoForOrder, iIsPrintTableNo)
        ' A temporary IsRemove column marks the rows to drop. The rows are removed only after the
        ' marking pass, so no row is removed while rows are still being compared.
        If isRemoveTableSameTransction = True Then
            dtTable.Columns.Add("IsRemove", Type.GetType("System.Int32"))
            For iIndex = 0 To dtTable.Rows.Count - 1
                If IsDBNull(dtTable.Rows(iIndex)("TransactionID")) = True Then dtTable.Rows(iIndex)("TransactionID") = 0
                If IsDBNull(dtTable.Rows(iIndex)("ComputerID")) = True Then dtTable.Rows(iIndex)("ComputerID") = 0
                If IsDBNull(dtTable.Rows(iIndex)("IsRemove")) = True Then dtTable.Rows(iIndex)("IsRemove") = 0

                ' Rows with no transaction (both IDs 0) are never marked.
                If Not (dtTable.Rows(iIndex)("TransactionID") = 0 And dtTable.Rows(iIndex)("ComputerID") = 0) Then
                    ' Every table already linked to the excluded transaction is dropped, so moving
                    ' onto a table that already shares the source transaction does nothing.
                    If dtTable.Rows(iIndex)("TransactionID") = removeThisTransID And dtTable.Rows(iIndex)("ComputerID") = removeThisTransComID Then
                        dtTable.Rows(iIndex)("IsRemove") = 1
                    ElseIf dtTable.Rows(iIndex)("IsRemove") = 0 Then
                        'Remove Dummy Table that is move to the same transaction we don't want to display
                        tableRows = dtTable.Select("TransactionID = " & dtTable.Rows(iIndex)("TransactionID") & " AND ComputerID = " & dtTable.Rows(iIndex)("ComputerID") & " AND TableID <> " & dtTable.Rows(iIndex)("TableID"))
                        ' For another transaction, the first row seen is kept and its other tables
                        ' are marked. For example, tables 5 and 6 sharing one transaction leave
                        ' only table 5, so each transaction is processed once.
                        For i = 0 To tableRows.Length - 1
                            tableRows(i)("IsRemove") = 1
                        Next
                    End If
                End If
            Next

            For iIndex = 0 To dtTable.Rows.Count - 1
                ' The For bound was fixed at the start, so after removals the index can reach the
                ' new row count. The check exits then, and the index is stepped back after each
                ' RemoveAt.
                If iIndex = dtTable.Rows.Count Then Exit For
                If dtTable.Rows(iIndex)("IsRemove") = 1 Then
                    dtTable.Rows.RemoveAt(iIndex)
                    iIndex = iIndex - 1
                End If
            Next
        End If

        listOfTableStatus = {}
        Return InsertTableFromDataTableToList(clsVariable, tableList, dtTable, dtAllTableNoForOrder, listOfTableStatus, resultText)
    End Function
    ''' <summary>
    ''' Moves the source transaction to the target tables (Change or Assign) or merges it with them
    ''' (Combine). Every target is checked first: no reserved or paid target, none held by another
    ''' computer, none with a printed bill when that is not allowed, and no split transaction. Each
    ''' target then updates table links, statuses, history, kitchen data and the transaction links.
    ''' The source carries on from each result to the next target. The final transaction and table
    ''' are returned, and the transaction's discount and summary are recalculated.
    ''' </summary>
    Friend Function ChangeOrCombineOrAssignTableProcess(ByVal clsVariable As ClassGlobalVariable, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromTableID As Integer, ByVal fromTableStatus As TableStatus, ByVal toTableID As Integer(), ByVal moveTableStaffID As Integer, ByVal processTableType As MoveOrMergeTableType, ByVal fromWebMoveReason As Data_POSAuthorize, ByRef afterProcessTransID As Integer, ByRef afterProcessTransComID As Integer, ByRef afterProcessTableID As Integer, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim bIsDummyFromTable, bIsNoPrintBill As Boolean
        Dim transDetail As Data_TransactionDetail
        Dim listOfMovedOrderDetailID As Integer() = {}
        Dim fromTotalPrice As Decimal
        Dim dtTableNo As DataTable
        Dim dtTransaction As DataTable
        Dim historyReasonID As Integer
        Dim iMaxHistoryTrackNo As Integer
        Dim iRunningFromTable As Short
        Dim iIndex As Integer
        Dim dtTransOpenTime As DateTime
        Dim dtCurrentDateTime As DateTime
        Dim moveTableAuthorize As Data_POSAuthorize

        'Staff data used for Print Change Order
        Dim szChangeOrderStaffCode As String
        Dim szChangeOrderStaffFirstName As String
        Dim szChangeOrderStaffLastName As String

        Dim listOfNewTableID As Integer() = {}
        Dim szNewTransName As String

        'Check if user select -Select Table- it will be remove in list to move.
        ReDim Preserve toTableID(toTableID.Length)
        ' ReDim Preserve on the ByVal array gives a new array, so the caller's array is untouched.
        ' Appending fromTableID and then zeroing every copy of it makes the count at least 1. For
        ' example, toTableID {7} from table 3 becomes {7, 3}, then {7, 0}, with a count of 1 out
        ' of 2, so processing goes on.
        toTableID(toTableID.Length - 1) = fromTableID
        Dim iNoChoosedTable As Short = 0
        For iRunningFromTable = 0 To toTableID.Length - 1
            If toTableID(iRunningFromTable) = fromTableID Then
                toTableID(iRunningFromTable) = 0
                iNoChoosedTable = iNoChoosedTable + 1
            End If
        Next
        ' When every entry was the source table, including an empty toTableID, nothing moves. True
        ' is returned with the source IDs unchanged.
        If iNoChoosedTable = toTableID.Length Then
            afterProcessTransID = fromTransID
            afterProcessTransComID = fromTransComID
            afterProcessTableID = fromTableID
            resultID = 0
            resultText = ""
            Return True
        End If

        moveTableAuthorize = New Data_POSAuthorize
        ' A reason is needed only for Change and Combine when RequiredNoteMoveTableAndOrder is 1.
        ' At the POS an empty reason text with no reason IDs refuses with 99, while the web
        ' service takes the reason it was given.
        Select Case processTableType
            Case MoveOrMergeTableType.ChangeTable, MoveOrMergeTableType.CombineTable
                If clsVariable.FromWebService = False Then
                    If clsUtilData.POSShopProperty("RequiredNoteMoveTableAndOrder") = 1 Then
                        moveTableAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, ReasonType.MoveTable_MoveOrder_VoidBill_LogoutWithoutCheckBill)
                        If moveTableAuthorize.ReasonText = "" And moveTableAuthorize.ReasonID.Length = 0 Then
                            resultText = POSLanguageFunction.GetLanguageText(1, 81, "กรุณาใส่เหตุผลก่อน")
                            resultID = 99
                            Return False
                        End If
                    End If
                Else
                    If clsUtilData.POSShopProperty("RequiredNoteMoveTableAndOrder") = 1 Then
                        moveTableAuthorize = fromWebMoveReason
                    End If
                End If
        End Select

        dtTransOpenTime = Nothing
        fromTotalPrice = 0
        ' Open time and total price are read only when the move-history table has a TotalPrice
        ' field. Otherwise the history gets Nothing and 0.
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(clsUtilData.dtHistoryOfMoveTableField, "TotalPrice") = True Then
            Call GetTransactionOpenTimeAndTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, dtTransOpenTime, fromTotalPrice)
        End If
        ' The source transaction's calculated prices are deleted before its orders move.
        Call POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)

        ' A source table ID of 0 is never looked up and is treated as not dummy.
        If fromTableID <> 0 Then
            bIsDummyFromTable = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
        Else
            bIsDummyFromTable = False
        End If

        ' bIsNoPrintBill is True when the source transaction's printed-bill count is above zero.
        ' It decides which history reason ID is used below.
        If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True) > 0 Then
            bIsNoPrintBill = True
        Else
            bIsNoPrintBill = False
        End If

        ' One server time is taken for the whole operation, so every history and reason row of
        ' this move shares it.
        dtCurrentDateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        Dim tableList As New List(Of Data_TableDetail)
        ' Targets already linked to the source transaction are dropped here, and each other
        ' transaction keeps only its first table.
        If GetTableListDetailForCombineOrMove(clsVariable, toTableID, True, fromTransID, fromTransComID, tableList, resultText) = False Then
            resultID = 99
            Return False
        End If

        ' All targets are checked before any change is made, so a refusal here leaves the data
        ' untouched.
        For Each table As Data_TableDetail In tableList
            Select Case table.TableStatus
                Case TableStatus.ReserveTable, TableStatus.finishpaid_table
                    resultText = POSLanguageFunction.GetLanguageText(1, 44, "โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้")
                    resultID = 99
                    Return False
            End Select

            ' A target held by another computer is refused, and the message includes that
            ' computer's name and the table name when the name is known.
            If table.iCurrentAccessComputer <> 0 And table.iCurrentAccessComputer <> clsUtilData.POSComputerID Then
                Dim szComName As String = GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, table.iCurrentAccessComputer)

                If szComName <> "" Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 45, "โต๊ะตัวนี้กำลังถูกใช้งานโดย") & szComName & "(" & table.szTableName & ") " & POSLanguageFunction.GetLanguageText(1, 46, "จึงไม่สามารถดำเนินการต่อได้")
                Else
                    resultText = POSLanguageFunction.GetLanguageText(1, 47, "โต๊ะที่เลือกกำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถดำเนินการต่อได้")
                End If

                resultID = 99
                Return False
            End If

            ' For Change and Combine, a target with a printed bill is refused when
            ' AllowMoveOrderAfterPrintBillDetail is 0. Assign skips this check.
            Select Case processTableType
                Case MoveOrMergeTableType.ChangeTable, MoveOrMergeTableType.CombineTable
                    If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 Then
                        If table.iNumberPrintBill > 0 Then
                            Select Case processTableType
                                Case MoveOrMergeTableType.ChangeTable
                                    resultText = POSLanguageFunction.GetLanguageText(1, 51, "ไม่สามารถให้ย้ายโต๊ะได้เพราะโต๊ะที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                                Case MoveOrMergeTableType.CombineTable
                                    resultText = POSLanguageFunction.GetLanguageText(1, 52, "ไม่สามารถให้รวมโต๊ะได้เพราะโต๊ะที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                                Case Else
                                    resultText = ""
                            End Select

                            resultID = 99
                            Return False
                        End If
                    End If
            End Select

            ' A target on a split transaction is refused for all three types, each with its own
            ' message.
            If table.bIsSplitTransaction = True Then
                Select Case processTableType
                    Case MoveOrMergeTableType.ChangeTable
                        resultText = POSLanguageFunction.GetLanguageText(1, 90, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้ย้ายรายการได้")
                    Case MoveOrMergeTableType.CombineTable
                        resultText = POSLanguageFunction.GetLanguageText(1, 16, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้รวมโต๊ะได้")
                    Case MoveOrMergeTableType.AssignTableToTransaction
                        resultText = POSLanguageFunction.GetLanguageText(1, 121, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้เลือกโต๊ะนี้ได้")
                    Case Else
                        resultText = ""
                End Select

                resultID = 99
                Return False
            End If
        Next

        'Start Move Table Process
        Select Case processTableType
            ' Change and Assign share one loop. Each target either receives the source transaction
            ' (empty target) or absorbs it (occupied target).
            Case MoveOrMergeTableType.ChangeTable, MoveOrMergeTableType.AssignTableToTransaction
                Dim printChangeOrder As Boolean
                Select Case processTableType
                    Case MoveOrMergeTableType.AssignTableToTransaction
                        printChangeOrder = False
                    Case Else
                        ' The change order is printed only when the computer prints to the
                        ' kitchen. PrintMoveOrderOption 0 asks at the POS and always prints
                        ' through the web service, 1 always prints and 2 never prints. Another
                        ' value leaves printing off.
                        If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            Try
                                Select Case clsUtilData.POSComputerProperty("PrintMoveOrderOption")
                                    Case 0
                                        If clsVariable.FromWebService = False Then
                                            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(1, 48, "รายการที่มีการย้าย ต้องการให้พิมพ์รายการด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(1, 49, "พิมพ์ย้ายรายการ")) = Windows.Forms.DialogResult.Yes Then
                                                printChangeOrder = True
                                            Else
                                                printChangeOrder = False
                                            End If
                                        Else
                                            printChangeOrder = True
                                        End If
                                    Case 1
                                        printChangeOrder = True
                                    Case 2
                                        printChangeOrder = False
                                End Select
                            Catch ex As Exception
                                ' If reading the print option fails, the change order is printed.
                                printChangeOrder = True
                            End Try
                        Else
                            printChangeOrder = False
                        End If
                End Select

                ' Holds the order-detail IDs for the kitchen printout. An empty-target move fills
                ' it from GetListOfOrderDetailID, an occupied-target move from MoveTransactionTo.
                Dim szListOfCallKitchenOrderDetailID As String = ""

                For iRunningFromTable = 0 To tableList.Count - 1
                    Dim tableDetail As Data_TableDetail = tableList(iRunningFromTable)

                    ' History reason 48 is used for Assign. Otherwise 11 is used when the source
                    ' has a printed bill and 8 when it has none.
                    Select Case processTableType
                        Case MoveOrMergeTableType.AssignTableToTransaction
                            historyReasonID = 48
                        Case Else
                            If bIsNoPrintBill = True Then
                                historyReasonID = 11
                            Else
                                historyReasonID = 8
                            End If
                    End Select

                    Select Case tableDetail.TableStatus
                        Case TableStatus.emptytable_or_available
                            ' For an empty target, the track number is the source's current
                            ' maximum, taken before any new rows are added.
                            iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID) 'Get List Table No of From Transaction
                            If dtTableNo.Rows.Count > 0 Then
                                ' A new set of table links is written at that track, with the
                                ' source table replaced by the target and other linked tables
                                ' kept. For example, links {3, 4} moving from 3 to 9 give {9, 4}.
                                For iIndex = 0 To dtTableNo.Rows.Count - 1
                                    If dtTableNo.Rows(iIndex)("TableID") = fromTableID Then
                                        AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID, iMaxHistoryTrackNo)
                                    Else
                                        AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)
                                    End If
                                Next
                            Else
                                AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID, iMaxHistoryTrackNo)
                            End If

                            ' The move history records source and target with the same
                            ' transaction. Reason detail rows are written only when reason IDs
                            ' were chosen.
                            Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtHistoryOfMoveTableField, fromTransID, fromTransComID, fromTableID, fromTransID, fromTransComID, tableDetail.iTableID, fromTotalPrice, moveTableStaffID, clsUtilData.POSComputerID, dtTransOpenTime, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText)
                            If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, historyReasonID, dtCurrentDateTime)

                            'Update TableStatus for not use this table.
                            Dim szTransactionName As String = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            ' The source table is emptied and released (access 0). The target
                            ' takes the transaction name and this computer as accessor.
                            Call UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, TableStatus.emptytable_or_available, "", 0)
                            ' A paid source keeps the target paid, and any other source status
                            ' puts the target on hold.
                            Select Case fromTableStatus
                                Case TableStatus.finishpaid_table
                                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, TableStatus.finishpaid_table, szTransactionName, clsUtilData.POSComputerID)
                                Case Else
                                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, TableStatus.orderonhold_table, szTransactionName, clsUtilData.POSComputerID)
                            End Select

                            ' The source dummy table gets deleted flag 1 and a target dummy table
                            ' gets 0.
                            If bIsDummyFromTable = True Then
                                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
                            End If

                            If tableDetail.bIsDummy = True Then
                                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, 0)
                            End If

                            ' The source table's QR ordering code is removed, and the front row
                            ' now points at the target.
                            If clsUtilData.POSOrderingFromWebAPIFeature = True Then OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
                            Call UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID) 'Move Table

                            ' With a checker system, orders are moved to the new table: modes 1
                            ' and 2 use the order-process table and mode 3 uses the KDS table.
                            ' Finished orders are left where they are unless the source was paid.
                            If clsUtilData.POSShopProperty("HasCheckerSystem") <> 0 Then
                                Dim bIsExcludeFinishOrder As Boolean
                                If fromTableStatus = TableStatus.finishpaid_table Then bIsExcludeFinishOrder = False Else bIsExcludeFinishOrder = True

                                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                                    Case 1, 2
                                        Call SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID, clsUtilData.POSShopID, bIsExcludeFinishOrder)
                                    Case 3
                                        Call KDS_SetTableIDToKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID, True)
                                End Select
                            End If

                            ' Program property 127 turns on an extra move-order history row for
                            ' this move.
                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 127, 0) <> 0 Then
                                Call InsertMoveOrderHistoryForCombineEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, fromTableID, tableDetail.iTableID, moveTableStaffID, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                            End If

                            afterProcessTransID = fromTransID
                            afterProcessTransComID = fromTransComID
                            ' GetListOfOrderDetailID is passed "1,5" as its starting value, and
                            ' its result is the order-detail list for the kitchen printout.
                            If printChangeOrder = True Then
                                szListOfCallKitchenOrderDetailID = "1,5"
                                szListOfCallKitchenOrderDetailID = GetListOfOrderDetailID(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, "", szListOfCallKitchenOrderDetailID)
                            End If

                        ' An occupied target must have a transaction. Both IDs must be non-zero,
                        ' otherwise 99 is returned, and because this is inside the loop, earlier
                        ' targets have already been processed.
                        Case TableStatus.orderonhold_table, TableStatus.emptyorder_table, TableStatus.Unpaid_table
                            '-----This Table is aleary has transaction then we take transaction on this table to combine with old transaction.
                            If tableDetail.iTransactionID = 0 Or tableDetail.iComputerID = 0 Then
                                'ไม่พบรายการของโต๊ะที่เลือก
                                resultText = POSLanguageFunction.GetLanguageText(1, 50, "ไม่พบรายการของโต๊ะที่เลือก กรุณาเลือกโต๊ะใหม่")
                                resultID = 99
                                Return False
                            End If

                            ' Under this main-system company setting, a source bill that fails the
                            ' close-or-cancel check cannot move onto an occupied table.
                            If clsUtilData.POSMainSystemCompany = MainSystemForCompany.SYREBEXINDONESIA Then
                                dtTransaction = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True)
                                If dtTransaction.Rows.Count > 0 Then
                                    If SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtTransaction) = False Then
                                        resultText = POSLanguageFunction.GetLanguageText(1, 106, "Can not move to this table because this bill is already print bill.")

                                        resultID = 99
                                        Return False
                                    End If
                                End If
                            End If

                            ' The target's transaction becomes the result, and the source's orders
                            ' are moved into it.
                            afterProcessTransID = tableDetail.iTransactionID
                            afterProcessTransComID = tableDetail.iComputerID

                            ' The source's table links are read before the move, since
                            ' RemoveThisTransactionFromTableForOrder deletes them afterwards.
                            dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID) 'Update From Transaction To New Table (Move Transaction)
                            ' With buffet enabled, the target takes the source's buffet times when
                            ' the source began earlier.
                            If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)

                            Try
                                ' MoveTransactionTo moves the orders and returns the order-detail
                                ' list for the kitchen printout. It also fills the moved-order and
                                ' new-table arrays used by the KDS step.
                                szListOfCallKitchenOrderDetailID = MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, tableDetail.iTableID, moveTableStaffID, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                                RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            Catch ex As Exception
                                resultText = "Error When Move Table To Occupied Table. For TransactionID = " & fromTransID & ", ComputerID = " & fromTransComID & vbLf & ex.ToString
                                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                                ' A failed move is logged and returns resultID 10000 instead of
                                ' 99.
                                resultID = 10000
                                Return False
                            End Try

                            ' The new links use one track below the target's current maximum.
                            iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID) - 1

                            szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID)
                            ' The source table is emptied. Every other table linked to the source
                            ' is linked to the target, put on hold under the target's name and
                            ' held by this computer.
                            For iIndex = 0 To dtTableNo.Rows.Count - 1
                                If dtTableNo.Rows(iIndex)("TableID") = fromTableID Then
                                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.emptytable_or_available, "", 0)
                                Else
                                    AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)

                                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                                End If
                            Next

                            If bIsDummyFromTable = True Then
                                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
                            End If

                            If tableDetail.bIsDummy = True Then
                                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, 0)
                            End If

                            If clsUtilData.POSOrderingFromWebAPIFeature = True Then OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)

                            ' The history records the move from the source transaction to the
                            ' target transaction.
                            Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtHistoryOfMoveTableField, fromTransID, fromTransComID, fromTableID, afterProcessTransID, afterProcessTransComID, tableDetail.iTableID, fromTotalPrice, moveTableStaffID, clsUtilData.POSComputerID, dtTransOpenTime, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText)
                            If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, historyReasonID, dtCurrentDateTime)

                            ' Checker modes 1 and 2 set the target table on the target's orders.
                            ' Mode 3 moves the KDS rows using the arrays filled by
                            ' MoveTransactionTo.
                            Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                                Case 1, 2
                                    Call SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, tableDetail.iTableID, clsUtilData.POSShopID)
                                Case 3
                                    Call KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, tableDetail.iTableID, clsUtilData.POSShopID, clsUtilData.POSCurrentDate, True)
                            End Select
                            ' When program property 1075 is 2, the question-define details of the
                            ' two transactions are combined.
                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                                UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)
                            End If
                            ' Program property 35 set to 1 moves the credit-card temp rows to the
                            ' target transaction.
                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 35, 0) = 1 Then
                                UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                            End If
                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                                UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)
                            End If
                            ' Discounts from redeemed points follow the orders to the target
                            ' transaction.
                            If clsUtilData.POSDiscountFromRedeemPoint = True Then
                                SetTransactionIDForDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                            End If
                        Case Else
                            resultText = POSLanguageFunction.GetLanguageText(1, 43, "Unknown Table Status.")
                            resultID = 99
                            Return False
                    End Select

                    ' The printout names the staff who moved the orders. That is the logged-in
                    ' staff when it was them, otherwise the staff row loaded by ID.
                    If printChangeOrder = True Then
                        If clsUtilData.POSStaffData.iStaffID = moveTableStaffID Then
                            szChangeOrderStaffCode = clsUtilData.POSStaffData.szStaffCode
                            szChangeOrderStaffFirstName = clsUtilData.POSStaffData.szStaffFirstName
                            szChangeOrderStaffLastName = clsUtilData.POSStaffData.szStaffLastName
                        Else
                            ' Only the first staff row is read. The ID comes from the
                            ' authorization step.
                            dtTransaction = GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID)
                            szChangeOrderStaffCode = dtTransaction.Rows(0)("StaffCode")
                            szChangeOrderStaffFirstName = dtTransaction.Rows(0)("StaffFirstName")
                            szChangeOrderStaffLastName = dtTransaction.Rows(0)("StaffLastName")
                        End If

                        clsVariable.clsManageOrder.PrintChangeOrder(afterProcessTransID, afterProcessTransComID, fromTableID, tableDetail.iTableID, historyReasonID, szListOfCallKitchenOrderDetailID, moveTableStaffID, szChangeOrderStaffCode, szChangeOrderStaffFirstName, szChangeOrderStaffLastName, moveTableAuthorize.AllReasonText, resultText)
                    End If

                    afterProcessTableID = tableDetail.iTableID
                    'Update New FromTable for Run Transaction in next loop
                    fromTableID = tableDetail.iTableID
                    ' The target becomes the next source, so several targets are chained. For
                    ' example, from 3 with targets 7 and 8, table 3 moves to 7 and then 7 moves to
                    ' 8, leaving table 8 as the result.
                    fromTransID = afterProcessTransID
                    fromTransComID = afterProcessTransComID
                Next

            ' Combine keeps the source table and adds each target to one transaction. History
            ' reason 12 is used when the source has a printed bill, otherwise 9.
            Case MoveOrMergeTableType.CombineTable
                For iRunningFromTable = 0 To tableList.Count - 1
                    Dim tableDetail As Data_TableDetail = tableList(iRunningFromTable)

                    If bIsNoPrintBill = True Then
                        historyReasonID = 12
                    Else
                        historyReasonID = 9
                    End If

                    Select Case tableDetail.TableStatus
                        Case TableStatus.emptytable_or_available
                            ' An empty target is linked to the source transaction at one below its
                            ' maximum track and put on hold under its name. A dummy target gets
                            ' flag 0.
                            iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID) - 1
                            szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)

                            AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, tableDetail.iTableID, iMaxHistoryTrackNo)
                            UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                            If tableDetail.bIsDummy = True Then
                                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableDetail.iTableID, 0)
                            End If

                            ' An empty target keeps the source transaction as the result, and
                            ' property 127 adds the extra history row.
                            afterProcessTransID = fromTransID
                            afterProcessTransComID = fromTransComID
                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 127, 0) <> 0 Then
                                Call InsertMoveOrderHistoryForCombineEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, fromTableID, tableDetail.iTableID, moveTableStaffID, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                            End If
                        Case Else
                            ' An occupied target needs a transaction. Its ID pair becomes the
                            ' transaction that the source is merged into.
                            If tableDetail.iTransactionID = 0 Or tableDetail.iComputerID = 0 Then
                                'ไม่พบรายการของโต๊ะที่เลือก
                                resultText = POSLanguageFunction.GetLanguageText(1, 50, "Can not find transaction for selected table. Please select new table.")
                                resultID = 99
                                Return False
                            End If

                            afterProcessTransID = tableDetail.iTransactionID
                            afterProcessTransComID = tableDetail.iComputerID

                            If clsUtilData.POSMainSystemCompany = MainSystemForCompany.SYREBEXINDONESIA Then
                                dtTransaction = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True)
                                If dtTransaction.Rows.Count > 0 Then
                                    If SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtTransaction) = False Then
                                        resultText = POSLanguageFunction.GetLanguageText(1, 107, "Can not merge to this table because this bill is already print bill.")

                                        resultID = 99
                                        Return False
                                    End If
                                End If
                            End If

                            ' The source's table links are read before the merge. The source's
                            ' front row keeps fromTableID rather than the target table.
                            dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, fromTableID)
                            If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)
                            'Update From Transaction To New Table (Move Transaction)

                            'Get listOfMovedOrderDetailID to Update Foreign Key in KDS_OrderProcessDetail Table
                            Try
                                ' The merge runs inside Try. On failure all table locks are
                                ' released and 10000 is returned.
                                MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, tableDetail.iTableID, moveTableStaffID, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                                RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                            Catch ex As Exception
                                UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)

                                resultText = "Error When Combine Table. For TransactionID = " & fromTransID & ", ComputerID = " & fromTransComID & vbLf & ex.ToString
                                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableAuthorize.AllReasonText)
                                resultID = 10000
                                Return False
                            End Try

                            ' Every table of the source is linked to the target transaction at one
                            ' below its maximum track and put on hold under its name. For example,
                            ' source tables {3, 4} merged into table 7's transaction give links 3,
                            ' 4 and 7.
                            iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID) - 1

                            szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID)
                            For iIndex = 0 To dtTableNo.Rows.Count - 1
                                AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)
                                UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                            Next

                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 35, 0) = 1 Then
                                UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                            End If

                            Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                                Case 3
                                    ' KDS rows are moved only when the source and result
                                    ' transactions differ.
                                    If fromTransID <> afterProcessTransID Or fromTransComID <> afterProcessTransComID Then
                                        Call KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, tableDetail.iTableID, clsUtilData.POSShopID, clsUtilData.POSCurrentDate, False)
                                    End If
                            End Select

                            If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                                UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)
                            End If

                            If clsUtilData.POSDiscountFromRedeemPoint = True Then
                                SetTransactionIDForDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                            End If
                    End Select

                    ' Each target, empty or occupied, gets one move-history row, plus reason rows
                    ' when reason IDs exist.
                    Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtHistoryOfMoveTableField, fromTransID, fromTransComID, fromTableID, afterProcessTransID, afterProcessTransComID, tableDetail.iTableID, fromTotalPrice, moveTableStaffID, clsUtilData.POSComputerID, dtTransOpenTime, dtCurrentDateTime, historyReasonID, moveTableAuthorize.AllReasonText)
                    If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, historyReasonID, dtCurrentDateTime)

                    If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)

                    ' Combine returns the original source table. fromTableID never changes in this
                    ' loop, while the transaction carries on to the next target.
                    afterProcessTableID = fromTableID
                    fromTransID = afterProcessTransID
                    fromTransComID = afterProcessTransComID
                Next

                'Find After Process TableID
                For Each table As Data_TableDetail In tableList
                    ' The front table becomes the smallest ID among the source table and all
                    ' targets. For example, source 12 with targets 5 and 9 gives table 5.
                    If afterProcessTableID > table.iTableID Then
                        afterProcessTableID = table.iTableID
                    End If
                Next
                Call UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, afterProcessTableID)

                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case 3
                        Dim szListOfToTableID As String = ""
                        ' The KDS update gets every toTableID entry, including the zeroed
                        ' placeholders, followed by fromTableID. For example, {7, 0} with source 3
                        ' gives "7, 0, 3".
                        For iIndex = 0 To toTableID.Length - 1
                            szListOfToTableID = szListOfToTableID & toTableID(iIndex) & ", "
                        Next
                        szListOfToTableID = szListOfToTableID & fromTableID
                        KDS_SetTableIDToKDSOrderProcessDetailFrontForSplitOrCombineTable(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, szListOfToTableID, afterProcessTableID, False, False)
                End Select
        End Select

        ' The table status is checked after the move. Any text it returns is logged to the error
        ' table, while the function still succeeds.
        moveTableAuthorize.ReasonText = CheckCurrentTableStatusAfterMoveTable(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTableID, afterProcessTransID, afterProcessTransComID, clsUtilData.POSComputerID, clsUtilData.POSShopID)

        'Move Data
        transDetail = New Data_TransactionDetail
        ' The final transaction is reloaded and its discounts and summary are recalculated, so the
        ' merged totals are current.
        Call RefreshTransactionDetail(clsVariable, afterProcessTransID, afterProcessTransComID, transDetail, iIndex, resultText)
        Call clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, transDetail)

        If moveTableAuthorize.ReasonText <> "" Then InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableAuthorize.ReasonText)

        resultText = ""
        resultID = 0
        Return True
    End Function
    ''' <summary>
    ''' Handles a single target table: isChangeTable chooses a move or a merge. It checks the
    ''' target's status and lock and asks for a reason when required, always through the POS dialog.
    ''' It then rewrites links, statuses, history and kitchen data much like
    ''' ChangeOrCombineOrAssignTableProcess. The history gets an empty field table, a total of 0 and
    ''' no open time.
    ''' </summary>
    Friend Function ChangeOrCombineTableProcessOldVersion(ByVal clsVariable As ClassGlobalVariable, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer, ByVal moveTableStaffID As Integer, ByVal isChangeTable As Boolean, ByRef afterProcessTransID As Integer, ByRef afterProcessTransComID As Integer, ByRef afterProcessTableID As Integer, ByRef resultText As String) As Boolean
        Dim iIndex As Integer
        Dim bIsDummyFromTable, bIsDummyToTable, bIsNoPrintBill As Boolean
        Dim dtTableNo As DataTable
        Dim dtResult As DataTable
        Dim dtTransaction As DataTable
        Dim szNewTransName As String
        Dim iTableStatus As TableStatus
        Dim iHistoryReasonID As Integer
        Dim iMaxHistoryTrackNo As Integer
        Dim listOfMovedOrderDetailID As Integer() = {}
        Dim listOfNewTableID As Integer() = {}

        Call POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
        bIsDummyFromTable = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
        bIsDummyToTable = IsDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)
        If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True) > 0 Then bIsNoPrintBill = True Else bIsNoPrintBill = False

        Dim dtCurrentDateTime As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' A reserved or paid target is refused before anything is changed.
        iTableStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSShopID)
        Select Case iTableStatus
            Case TableStatus.ReserveTable, TableStatus.finishpaid_table
                resultText = POSLanguageFunction.GetLanguageText(1, 44, "โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้")
                Return False
            Case TableStatus.emptytable_or_available
        End Select

        Dim iAccessComp As Integer
        ' A target held by another computer is refused, naming that computer when its name is
        ' known.
        iAccessComp = GetCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)
        If iAccessComp <> 0 And iAccessComp <> clsUtilData.POSComputerID Then
            Dim szComName As String = GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, iAccessComp)
            If szComName <> "" Then
                resultText = POSLanguageFunction.GetLanguageText(1, 45, "โต๊ะตัวนี้กำลังถูกใช้งานโดย") & szComName & " " & POSLanguageFunction.GetLanguageText(1, 46, "จึงไม่สามารถดำเนินการต่อได้")
            Else
                resultText = POSLanguageFunction.GetLanguageText(1, 47, "โต๊ะที่เลือกกำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถดำเนินการต่อได้")
            End If
            Return False
        End If

        Dim moveTableAuthorize As New Data_POSAuthorize
        ' With required reasons on, the reason dialog always appears. An empty answer returns
        ' False.
        If clsUtilData.POSShopProperty("RequiredNoteMoveTableAndOrder") = 1 Then
            moveTableAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, ReasonType.MoveTable_MoveOrder_VoidBill_LogoutWithoutCheckBill)
            If moveTableAuthorize.ReasonText = "" And moveTableAuthorize.ReasonID.Length = 0 Then
                resultText = POSLanguageFunction.GetLanguageText(1, 81, "กรุณาใส่เหตุผลก่อน")
                Return False
            End If
        End If

        If isChangeTable = True Then
            Dim printChangeOrder As Boolean

            ' Printing the change order follows the computer's kitchen and print-option settings,
            ' and a dialog is always used for option 0.
            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                Try
                    Select Case clsUtilData.POSComputerProperty("PrintMoveOrderOption")
                        Case 0
                            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(1, 48, "รายการที่มีการย้าย ต้องการให้พิมพ์รายการด้วยหรือไม่"), POSLanguageFunction.GetLanguageText(1, 49, "พิมพ์ย้ายรายการ")) = Windows.Forms.DialogResult.Yes Then
                                printChangeOrder = True
                            Else
                                printChangeOrder = False
                            End If
                        Case 1
                            printChangeOrder = True
                        Case 2
                            printChangeOrder = False
                    End Select
                Catch ex As Exception
                    printChangeOrder = True
                End Try
            Else
                printChangeOrder = False
            End If

            Dim szListOfCallKitchenOrderDetailID As String = ""
            ' The target's status is read again just before acting on it.
            iTableStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSShopID)
            If bIsNoPrintBill = True Then
                iHistoryReasonID = 11
            Else
                iHistoryReasonID = 8
            End If
            Select Case iTableStatus
                ' For an empty target, the links are rewritten at the source's maximum track with
                ' the source table swapped for the target. Unlike the multi-target version, a
                ' transaction with no links gets no link here.
                Case TableStatus.emptytable_or_available
                    iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                    dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID) 'Get List Table No of From Transaction
                    For iIndex = 0 To dtTableNo.Rows.Count - 1
                        If dtTableNo.Rows(iIndex)("TableID") = fromTableID Then
                            AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID, iMaxHistoryTrackNo)
                        Else
                            AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)
                        End If
                    Next
                    ' The history is written with an empty field table, a total of 0 and no open
                    ' time.
                    Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, New DataTable, fromTransID, fromTransComID, fromTableID, fromTransID, fromTransComID, toTableID, 0, moveTableStaffID, clsUtilData.POSComputerID, Nothing, dtCurrentDateTime, iHistoryReasonID, moveTableAuthorize.AllReasonText)
                    If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, iHistoryReasonID, dtCurrentDateTime)

                    'Update TableStatus for not use this table.
                    szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                    Call UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, TableStatus.emptytable_or_available, "", 0)
                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)

                    If bIsDummyFromTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
                    If bIsDummyToTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)

                    If clsUtilData.POSOrderingFromWebAPIFeature = True Then OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)

                    Call UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID) 'Move Table

                    Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                        Case 1, 2
                            Call SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID, clsUtilData.POSShopID)
                        Case 3
                            Call KDS_SetTableIDToKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID, True)
                    End Select

                    afterProcessTransID = fromTransID
                    afterProcessTransComID = fromTransComID
                    If printChangeOrder = True Then
                        szListOfCallKitchenOrderDetailID = "1,5"
                        szListOfCallKitchenOrderDetailID = GetListOfOrderDetailID(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, "", szListOfCallKitchenOrderDetailID)
                    End If
                Case TableStatus.orderonhold_table, TableStatus.emptyorder_table, TableStatus.Unpaid_table '-----This Table is aleary has transaction then we take transaction on this table to combine with old transaction.
                    ' For an occupied target, its open transaction is looked up. No match returns
                    ' False before anything has changed.
                    dtTransaction = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, CStr(TransStatus.Open), clsUtilData.POSShopID)

                    If dtTransaction.Rows.Count = 0 Then
                        'ไม่พบรายการของโต๊ะที่เลือก
                        resultText = POSLanguageFunction.GetLanguageText(1, 50, "ไม่พบรายการของโต๊ะที่เลือก กรุณาเลือกโต๊ะใหม่")
                        Return False
                    Else
                        afterProcessTransID = dtTransaction.Rows(0)("TransactionID")
                        afterProcessTransComID = dtTransaction.Rows(0)("ComputerID")

                        ' When moving after a printed bill is not allowed, a target whose
                        ' transaction has a printed bill is refused.
                        If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 Then
                            If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, True) > 0 Then
                                resultText = POSLanguageFunction.GetLanguageText(1, 51, "ไม่สามารถให้ย้ายโต๊ะได้เพราะโต๊ะที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                                Return False
                            End If
                        End If

                        ' The source's links are read before the move. The source front row is
                        ' pointed at the target, and buffet times are aligned.
                        dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                        UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID) 'Update From Transaction To New Table (Move Transaction)
                        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                            UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID)
                        End If

                        Try
                            szListOfCallKitchenOrderDetailID = MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, toTableID, moveTableStaffID, dtCurrentDateTime, iHistoryReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                            RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                        Catch ex As Exception
                            resultText = "Error When Move Table To Occupied Table. For TransactionID = " & fromTransID & ", ComputerID = " & fromTransComID & vbLf & ex.ToString
                            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableAuthorize.AllReasonText)

                            Return False
                        End Try

                        iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID) - 1

                        szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID)
                        ' The source table is emptied, and every other source table is linked to
                        ' the target transaction and put on hold under the target's name.
                        For iIndex = 0 To dtTableNo.Rows.Count - 1
                            If dtTableNo.Rows(iIndex)("TableID") = fromTableID Then
                                Call UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.emptytable_or_available, "", 0)
                            Else
                                AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)

                                UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                            End If
                        Next

                        If bIsDummyFromTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
                        If bIsDummyToTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)
                        If clsUtilData.POSOrderingFromWebAPIFeature = True Then OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)

                        Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, New DataTable, fromTransID, fromTransComID, fromTableID, afterProcessTransID, afterProcessTransComID, toTableID, 0, moveTableStaffID, clsUtilData.POSComputerID, Nothing, dtCurrentDateTime, iHistoryReasonID, moveTableAuthorize.AllReasonText)
                        If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, iHistoryReasonID, dtCurrentDateTime)

                        Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                            Case 1, 2
                                Call SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, toTableID, clsUtilData.POSShopID)
                            Case 3
                                Call KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, toTableID, clsUtilData.POSShopID, clsUtilData.POSCurrentDate, True)
                        End Select
                    End If
                    ' Program property 35 set to 1 moves the credit-card temp rows. This runs
                    ' after the occupied-target move succeeds.
                    If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 35, 0) = 1 Then
                        UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                    End If
                Case Else
                    resultText = POSLanguageFunction.GetLanguageText(1, 43, "Unknown Table Status.")
                    Return False
            End Select

            ' The staff name on the printout comes from the logged-in staff, or from a staff
            ' lookup by ID when another staff member authorized.
            If printChangeOrder = True Then
                Dim szChangeOrderStaffCode As String
                Dim szChangeOrderStaffFirstName As String
                Dim szChangeOrderStaffLastName As String
                If clsUtilData.POSStaffData.iStaffID = moveTableStaffID Then
                    szChangeOrderStaffCode = clsUtilData.POSStaffData.szStaffCode
                    szChangeOrderStaffFirstName = clsUtilData.POSStaffData.szStaffFirstName
                    szChangeOrderStaffLastName = clsUtilData.POSStaffData.szStaffLastName
                Else
                    dtResult = GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableStaffID)
                    szChangeOrderStaffCode = dtResult.Rows(0)("StaffCode")
                    szChangeOrderStaffFirstName = dtResult.Rows(0)("StaffFirstName")
                    szChangeOrderStaffLastName = dtResult.Rows(0)("StaffLastName")
                End If

                clsVariable.clsManageOrder.PrintChangeOrder(afterProcessTransID, afterProcessTransComID, fromTableID, toTableID, iHistoryReasonID, szListOfCallKitchenOrderDetailID, moveTableStaffID, szChangeOrderStaffCode, szChangeOrderStaffFirstName, szChangeOrderStaffLastName, moveTableAuthorize.AllReasonText, resultText)
            End If
            ' A move returns the target table, while a merge below returns the source table.
            afterProcessTableID = toTableID
        Else
            If bIsNoPrintBill = True Then
                iHistoryReasonID = 12
            Else
                iHistoryReasonID = 9
            End If
            ' The merge uses history reason 12 when the source has a printed bill and 9 otherwise,
            ' and it uses the status read at the start.
            Select Case iTableStatus
                Case TableStatus.emptytable_or_available
                    ' An empty target is added to the source transaction at one below its maximum
                    ' track and put on hold.
                    iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID) - 1
                    szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)

                    AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, toTableID, iMaxHistoryTrackNo)
                    UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                    If bIsDummyToTable = True Then SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)

                    afterProcessTransID = fromTransID
                    afterProcessTransComID = fromTransComID
                Case Else
                    ' An occupied target's open transaction absorbs the source, after the
                    ' printed-bill check on the target.
                    dtTransaction = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, CStr(TransStatus.Open), clsUtilData.POSShopID)
                    If dtTransaction.Rows.Count = 0 Then
                        resultText = POSLanguageFunction.GetLanguageText(1, 50, "Can not find transaction for selected table. Please select new table.")
                        Return False
                    Else
                        afterProcessTransID = dtTransaction.Rows(0)("TransactionID")
                        afterProcessTransComID = dtTransaction.Rows(0)("ComputerID")

                        If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 Then
                            If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, True) > 0 Then
                                resultText = POSLanguageFunction.GetLanguageText(1, 52, "ไม่สามารถให้รวมโต๊ะได้เพราะโต๊ะที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                                Return False
                            End If
                        End If

                        dtTableNo = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                        ' The source front row keeps its own table, and buffet times are aligned
                        ' before the move.
                        UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, fromTableID)
                        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, afterProcessTransID, afterProcessTransComID, fromTransID, fromTransComID) 'Update From Transaction To New Table (Move Transaction)

                        Try
                            MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, listOfMovedOrderDetailID, fromTableID, afterProcessTransID, afterProcessTransComID, listOfNewTableID, toTableID, moveTableStaffID, dtCurrentDateTime, iHistoryReasonID, moveTableAuthorize.AllReasonText, clsUtilData.POSComputerID)
                            RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)
                        Catch ex As Exception
                            UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)

                            resultText = "Error When Combine Table. For TransactionID = " & fromTransID & ", ComputerID = " & fromTransComID & vbLf & ex.ToString
                            InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableAuthorize.AllReasonText)

                            Return False
                        End Try

                        iMaxHistoryTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID) - 1

                        szNewTransName = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID)
                        For iIndex = 0 To dtTableNo.Rows.Count - 1
                            AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, dtTableNo.Rows(iIndex)("TableID"), iMaxHistoryTrackNo)
                            UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtTableNo.Rows(iIndex)("TableID"), TableStatus.orderonhold_table, szNewTransName, clsUtilData.POSComputerID)
                        Next
                        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 35, 0) = 1 Then
                            UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)
                        End If
                    End If
            End Select

            ' A merge writes a single history row, and reason rows when reason IDs exist, after
            ' either case.
            Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, New DataTable, fromTransID, fromTransComID, fromTableID, afterProcessTransID, afterProcessTransComID, toTableID, 0, moveTableStaffID, clsUtilData.POSComputerID, Nothing, dtCurrentDateTime, iHistoryReasonID, moveTableAuthorize.AllReasonText)
            If moveTableAuthorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, moveTableStaffID, moveTableAuthorize.ReasonID, iHistoryReasonID, dtCurrentDateTime)

            ' The final table status check is logged when it returns text, and the function
            ' returns True even then.
            afterProcessTableID = fromTableID
        End If

        moveTableAuthorize.ReasonText = CheckCurrentTableStatusAfterMoveTable(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTableID, afterProcessTransID, afterProcessTransComID, clsUtilData.POSComputerID, clsUtilData.POSShopID)

        If moveTableAuthorize.ReasonText <> "" Then InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveTableAuthorize.ReasonText)

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Removes the chosen tables from a combined transaction. It checks the SplitMoveTable
    ''' permission and marks the table links to release. At least one table is always kept. The kept
    ''' tables are relinked at the current track, and the released ones are emptied and recorded in
    ''' history. The front and kitchen data are pointed at the smallest kept table ID. Selections
    ''' that match none of the transaction's tables return True without changes.
    ''' </summary>
    Friend Function SplitTableFromCombineProcess(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal splitTableID As Integer(), ByVal fromWebMoveReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim dtTransaction As DataTable
        Dim transDetail As New Data_TransactionDetail
        Dim staffID As Integer
        Dim bIsNoPrintBill As Boolean
        Dim historyReasonID As Integer
        Dim iIndex As Short
        Dim dtCurrentDateTime As DateTime
        Dim authorize As Data_POSAuthorize
        Dim lastTableID As Integer
        Dim searchRows As DataRow()
        Dim itemCount As Integer = 0
        Dim tableList As List(Of Data_TableDetail)
        Dim table As Data_TableDetail
        Dim historyTrackNo As Integer
        ''----Pre-Process
        If RefreshTransactionDetail(clsVariable, transID, transComID, transDetail, resultID, resultText) = False Then
            resultID = 99
            Return False
        Else
            ' CanUseThisFunction checks the operation and gives back the staff ID used for history
            ' and reasons.
            If CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.SplitMoveTable, staffID, resultText) = False Then
                resultID = 99
                Return False
            End If
        End If

        ''----Load Value 
        authorize = New Data_POSAuthorize
        ' At the POS no reason is asked for here, so an empty authorization is used. The web
        ' service uses the reason it was given when required.
        If clsUtilData.POSShopProperty("RequiredNoteMoveTableAndOrder") = 1 Then
            If clsVariable.FromWebService = False Then
            Else
                authorize = fromWebMoveReason
            End If
        End If

        ' History reason 34 is used when the bill has been printed and 33 when it has not.
        If GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True) > 0 Then
            bIsNoPrintBill = True
        Else
            bIsNoPrintBill = False
        End If

        Dim dtTransactionAndTable As DataTable
        dtTransactionAndTable = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        ' A transaction with no table links, or no transaction row, returns True and does nothing.
        If dtTransactionAndTable.Rows.Count = 0 Then
            resultID = 0
            resultText = ""
            Return True
        End If

        dtTransaction = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        If dtTransaction.Rows.Count = 0 Then
            resultID = 0
            resultText = ""
            Return True
        End If

        ' A temporary ForRemove column marks the links to release. Unmarked cells stay DBNull
        ' until the relink loop treats them as 0.
        dtTransactionAndTable.Columns.Add("ForRemove", Type.GetType("System.Int32"))
        lastTableID = 0

        ' Each chosen table found in the links is marked. A table that is not found is set to 0 in
        ' splitTableID and counted, so it is skipped later.
        For iIndex = 0 To splitTableID.Length - 1
            searchRows = dtTransactionAndTable.Select("TableID = " & splitTableID(iIndex))
            If searchRows.Length = 0 Then   'เพื่อป้องกันกรณีที่เลือก default เป็น TableNo ที่ root Check แล้ว ก็จะไม่พบรายการอะไร
                splitTableID(iIndex) = 0
                itemCount = itemCount + 1
            Else
                searchRows(0)("ForRemove") = 1
            End If
        Next

        ' When none of the chosen tables belongs to the transaction, nothing is split.
        If itemCount = splitTableID.Length Then
            resultID = 0
            resultText = ""
            Return True
        End If

        ' When the marked count equals the number of links, every table was chosen. The first link
        ' is then kept and its ID zeroed in the split list. For example, choosing both 3 and 4
        ' keeps 3 and releases 4.
        If dtTransactionAndTable.Rows.Count = splitTableID.Length - itemCount Then   'จำนวนที่เหลือ ต้องเท่ากับ เหมือนเวลาเลือกให้มัน remove
            dtTransactionAndTable.Rows(0)("ForRemove") = 0
            For iIndex = 0 To splitTableID.Length - 1
                If splitTableID(iIndex) = dtTransactionAndTable.Rows(0)("TableID") Then
                    splitTableID(iIndex) = 0
                End If
            Next
        End If

        tableList = New List(Of Data_TableDetail)
        ' Details of the released tables are loaded without removing rows for the same
        ' transaction. The zeroed IDs are left out of the query.
        If GetTableListDetailForCombineOrMove(clsVariable, splitTableID, False, 0, 0, tableList, resultText) = False Then
            resultID = 99
            Return False
        End If

        ''----Start Split Table Process
        dtCurrentDateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        If bIsNoPrintBill = True Then
            historyReasonID = 34
        Else
            historyReasonID = 33
        End If

        ' The kept links are added again at the current maximum track, without subtracting one.
        historyTrackNo = GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        lastTableID = 0
        For iIndex = 0 To dtTransactionAndTable.Rows.Count - 1
            'add tableno
            If IsDBNull(dtTransactionAndTable.Rows(iIndex)("ForRemove")) = True Then dtTransactionAndTable.Rows(iIndex)("ForRemove") = 0
            If dtTransactionAndTable.Rows(iIndex)("ForRemove") = 0 Then
                AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTransactionAndTable.Rows(iIndex)("TableID"), historyTrackNo)
                ' lastTableID ends as the smallest kept table ID. For example, kept tables 8 and 5
                ' give 5.
                If lastTableID = 0 Then
                    lastTableID = dtTransactionAndTable.Rows(iIndex)("TableID")
                ElseIf lastTableID > dtTransactionAndTable.Rows(iIndex)("TableID") Then
                    lastTableID = dtTransactionAndTable.Rows(iIndex)("TableID")
                End If
            End If
        Next

        ' Each released table is emptied and freed, a dummy table gets flag 1 and a web-API QR
        ' code is removed. The history row has no target (0, 0, 0) and uses the subtotal and open
        ' time.
        For Each table In tableList
            UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, table.iTableID, TableStatus.emptytable_or_available, "", 0)
            If table.bIsDummy = True Then
                SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, table.iTableID, 1)
            End If

            If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, table.iTableID)
            End If

            Call InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.dtHistoryOfMoveTableField, transID, transComID, table.iTableID, 0, 0, 0, transDetail.TransactionSummary.fSubTotalPrice, staffID, clsUtilData.POSComputerID, transDetail.OpenTime, dtCurrentDateTime, historyReasonID, authorize.AllReasonText)
            If authorize.ReasonID.Length > 0 Then InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, staffID, authorize.ReasonID, historyReasonID, dtCurrentDateTime)
        Next

        ' The transaction's front table becomes the smallest kept table.
        Call UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, lastTableID)

        Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
            Case 1, 2
                ' Checker modes 1 and 2 update the orders only when the front table changed.
                If dtTransaction.Rows(0)("TableID") <> lastTableID Then
                    Call SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, lastTableID, clsUtilData.POSShopID)
                End If
            Case 3
                ' KDS mode 3 gets the non-zero split IDs as a comma list. With no such IDs, the
                ' KDS update is skipped.
                Dim szSplitTableIDList As String = ""
                For iIndex = 0 To splitTableID.Length - 1
                    If Not splitTableID(iIndex) = 0 Then szSplitTableIDList = szSplitTableIDList & splitTableID(iIndex) & ", "
                Next
                If szSplitTableIDList <> "" Then
                    szSplitTableIDList = Mid(szSplitTableIDList, 1, Len(szSplitTableIDList) - 2)
                    Call KDS_SetTableIDToKDSOrderProcessDetailFrontForSplitOrCombineTable(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, szSplitTableIDList, lastTableID, False, True)
                End If
        End Select

        resultID = 0
        resultText = ""
        Return True
    End Function
#End Region

#Region "Update Other Field of Order Transaction when Move or Combine transaction"
    ''' <summary>
    ''' Copies the buffet begin, end and print-warning times and the print-begin value from one
    ''' transaction onto another. DBNull times become the text "NULL". It reads row 0 without
    ''' checking, so the source transaction must exist.
    ''' </summary>
    Friend Sub UpdateBuffetTimeFromOtherTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer)
        Dim dtFromTransaction As DataTable = GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True)
        Dim fromBeginTime, fromEndTime, fromPrintWarningTime As String
        Dim iFromPrintBeginTime As Integer

        If IsDBNull(dtFromTransaction.Rows(0)("BeginTime")) = False Then
            fromBeginTime = FormatDateTimeForMySQL(dtFromTransaction.Rows(0)("BeginTime"))
        Else
            fromBeginTime = "NULL"
        End If

        If IsDBNull(dtFromTransaction.Rows(0)("EndTime")) = False Then
            fromEndTime = FormatDateTimeForMySQL(dtFromTransaction.Rows(0)("EndTime"))
        Else
            fromEndTime = "NULL"
        End If

        If IsDBNull(dtFromTransaction.Rows(0)("PrintWarningTime")) = False Then
            fromPrintWarningTime = FormatDateTimeForMySQL(dtFromTransaction.Rows(0)("PrintWarningTime"))
        Else
            fromPrintWarningTime = "NULL"
        End If
        iFromPrintBeginTime = dtFromTransaction.Rows(0)("PrintBeginTime")

        Call UpdateBeffetStartEndAndPrintTimeInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID, fromBeginTime, fromEndTime, fromPrintWarningTime, iFromPrintBeginTime)
    End Sub
    ''' <summary>
    ''' Keeps the earlier buffet start when two transactions meet. Only when transID began after
    ''' otherTransID, and otherTransID has a begin time, are otherTransID's buffet times and
    ''' print-begin value copied onto transID. For example, a target begun at 19:00 takes the times
    ''' of a source begun at 18:30, but not the reverse.
    ''' </summary>
    Friend Sub UpdateBuffetTimeBetween2TransactionForMoveTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal otherTransID As Integer, ByVal otherTransComID As Integer)
        Dim dtTransaction As DataTable = GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        Dim dtOtherTransaction As DataTable = GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, otherTransID, otherTransComID, True)
        Dim dtBeginTime, dtOtherBeginTime As DateTime
        Dim iOtherPrintBeginTime As Integer
        Dim otherBeginTime, otherEndTime, otherPrintWarningTime As String

        ' When either transaction row is missing, nothing is changed.
        If dtTransaction.Rows.Count = 0 Or dtOtherTransaction.Rows.Count = 0 Then Exit Sub

        If IsDBNull(dtTransaction.Rows(0)("BeginTime")) = False Then
            dtBeginTime = dtTransaction.Rows(0)("BeginTime")
        Else
            dtBeginTime = Nothing
        End If
        If IsDBNull(dtOtherTransaction.Rows(0)("BeginTime")) = False Then
            dtOtherBeginTime = dtOtherTransaction.Rows(0)("BeginTime")
        Else
            dtOtherBeginTime = Nothing
        End If

        ' A missing begin time is Nothing, which is DateTime's minimum value. A target with no
        ' begin time is therefore never later and is left unchanged.
        If dtBeginTime > dtOtherBeginTime And dtOtherBeginTime <> Nothing Then
            If IsDBNull(dtOtherTransaction.Rows(0)("BeginTime")) = False Then
                otherBeginTime = FormatDateTimeForMySQL(dtOtherTransaction.Rows(0)("BeginTime"))
            Else
                otherBeginTime = "NULL"
            End If

            If IsDBNull(dtOtherTransaction.Rows(0)("EndTime")) = False Then
                otherEndTime = FormatDateTimeForMySQL(dtOtherTransaction.Rows(0)("EndTime"))
            Else
                otherEndTime = "NULL"
            End If

            If IsDBNull(dtOtherTransaction.Rows(0)("PrintWarningTime")) = False Then
                otherPrintWarningTime = FormatDateTimeForMySQL(dtOtherTransaction.Rows(0)("PrintWarningTime"))
            Else
                otherPrintWarningTime = "NULL"
            End If
            iOtherPrintBeginTime = dtOtherTransaction.Rows(0)("PrintBeginTime")

            Call UpdateBeffetStartEndAndPrintTimeInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, otherBeginTime, otherEndTime, otherPrintWarningTime, iOtherPrintBeginTime)
        End If
    End Sub
    ''' <summary>
    ''' Passes only transID and transComID on to the question-define insert for a new transaction.
    ''' </summary>
    Friend Sub UpdateCustomerNoForMelvilorWhenCreatNewTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromTransID As Integer, ByVal fromTransComID As Integer)
        Call Melvilor_InsertQuestionDefineDetailForNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
    End Sub
    ''' <summary>
    ''' The argument order is turned around here: the source pair goes first and the merged target
    ''' pair second in the question-define combine call.
    ''' </summary>
    Friend Sub UpdateCustomerNoForMelvilorWhenCombineTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromTransID As Integer, ByVal fromTransComID As Integer)
        Call Melvilor_CombineQuestionDefineDetailForConbineTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, transID, transComID)
    End Sub
#End Region

End Module
