' Public entry points for reprinting and returning orders, printing bill details, moving,
' combining and splitting tables, moving orders, handling orders from the web or API, listing
' tables and listing fast comments. Most public methods are thin wrappers that fill in defaults
' and forward to a module function or to clsVariable.clsManageOrder. The defaults are an empty
' Data_POSAuthorize, a literal 0 for the ByRef resultID, a one-element table array or an empty
' list. The shared clsVariable carries the database utility, the connection and the order manager
' into every call. Each WebService_ variant differs from its front-end twin by passing the
' caller's reason and handing back resultID. Results come back as a Boolean, with the message in
' resultText.
Imports POSTypeClass
Imports POSTypeClass.Common.CommonTranslate
Imports POSMySQL.POSControl
Imports System.Data.SqlClient
Imports pRoMiSeIDAndCode.pRoMiSeID
Imports pRoMiSeIDAndCode.pRoMiSeCode
Imports pRoMiSeUtil.pRoMiSeUtil
Imports AdjustFormAndControl.ClassFormAndControl
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSCalculateGPOrderModule.POSFrontModule
Imports POSMySQL.POSUtility

Partial Public Class POSMainManageTransaction

#Region "Re-Print Receipt"
    ''' <summary>
    ''' Runs the permission check first and returns False with its message when the operation is
    ''' refused. If allowed, it reprints either after a fresh staff authorization or directly under
    ''' the staff ID that the check returned.
    ''' </summary>
    Public Function ReprintOrder(ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim canUseThisFunction As Boolean, response As Data_POSAuthorize
        Dim authorizeStaffID As Integer
        ' Besides gating the operation, the check fills authorizeStaffID through ByRef. That ID is
        ' used below whenever no extra authorization is demanded.
        canUseThisFunction = TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.ReprintOrder, authorizeStaffID, resultText)
        If canUseThisFunction = False Then Return False
        response = New Data_POSAuthorize
        ' A computer property RePrintOrderOption of 2 demands a separate staff authorization for
        ' the reprint. Any other value reuses the staff ID from the permission check and leaves
        ' the reasons at the defaults of a new Data_POSAuthorize.
        If FrontUtil.clsUtilData.POSComputerProperty.Item("RePrintOrderOption") = 2 Then
            response = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, authorizeStaffID, "RePrintOrderDetail", FrontUtil.POSLanguageFunction.GetLanguageText(1, 8, "ไม่อนุญาตให้พิมพ์รายการ"), FrontUtil.POSLanguageFunction.GetLanguageText(1, 9, "ไม่สามารถให้พิมพ์รายการซ้ำได้เพราะท่านไม่มีสิทธิ์"), True, False, False, AuthorizeType.ReprintReceipt)
            ' An AuthorizeStaffID of -1 marks a refused or cancelled authorization. resultText is
            ' blanked rather than filled, so this failure carries no message.
            If response.AuthorizeStaffID = -1 Then
                resultText = ""
                Return False
            End If
        Else
            ' Only the staff ID is copied into the fresh response; AllReasonText keeps whatever a
            ' new Data_POSAuthorize holds.
            response.AuthorizeStaffID = authorizeStaffID
        End If
        ' Whichever branch ran, its reason text and staff ID are handed to the order manager's
        ' reprint.
        Call clsVariable.clsManageOrder.ReprintOrder(transDetail, response.AllReasonText, response.AuthorizeStaffID)
        resultText = ""
        Return True
    End Function
#End Region

#Region "Return Product"
    ''' <summary>
    ''' The permission check comes first. On success, the return and its resultText come from the
    ''' order manager, using the staff ID that the check produced.
    ''' </summary>
    Public Function ReturnProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim authorizeStaffID As Integer, canUseThisFunction As Boolean
        canUseThisFunction = TransactionModule.CanUseThisFunction(clsVariable, transDetail, POSTypeClass.ManageOrderOperation.ReturnProduct, authorizeStaffID, resultText)
        If canUseThisFunction = False Then Return False
        Return clsVariable.clsManageOrder.ReturnProduct(transDetail, authorizeStaffID, resultText)
    End Function
#End Region

#Region "Support Print Billl Detail Function"

    Public Function GetDisplayTransactionSummaryPriceFullList(transDetail As Data_TransactionDetail) As List(Of Data_DisplayColumnAndValue)
        ' The True argument selects the full-list form of the order manager's summary price
        ' display.
        Return clsVariable.clsManageOrder.GetDisplaySummaryPriceList(transDetail, True)
    End Function

    ''' <summary>
    ''' Print (and update print) from Manage POSTransactionPrinting
    ''' </summary>
    Public Function PrintBillDetailFromPrintManager(transactionID As Integer, computerID As Integer, printStaffID As Integer, printerName As String, printBillReasonText As String, printBillReasonID() As Integer, ByRef resultText As String) As Boolean
        ' This overload names the printer by string. The integer overload below names it by
        ' printer ID; both go to PrintBillDetailFromPrintManagerProcess.
        Return PrintBillDetailFromPrintManagerProcess(clsVariable, transactionID, computerID, printStaffID, printerName, printBillReasonText, printBillReasonID, resultText)
    End Function

    ''' <remarks>Print (and update print) from Manage POSTransactionPrinting</remarks>
    Public Function PrintBillDetailFromPrintManager(transactionID As Integer, computerID As Integer, printStaffID As Integer, printerID As Integer, printBillReasonText As String, printBillReasonID() As Integer, ByRef resultText As String) As Boolean
        ' Same as the printer-name overload, except that the printer is identified by its integer
        ' ID.
        Return PrintBillDetailFromPrintManagerProcess(clsVariable, transactionID, computerID, printStaffID, printerID, printBillReasonText, printBillReasonID, resultText)
    End Function

    ''' <summary>
    ''' Print (and update print) from Manage Transaction
    ''' </summary>
    Public Function PrintBillDetail(transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Front-end print: source PrintBillFrom.Front, both boolean flags False, an empty
        ' receipt-order list and no pre-supplied authorization. The literal 0 in the ByRef
        ' resultID slot means no result code reaches the caller.
        Return PrintBillDetailProcess(clsVariable, transDetail, False, New Data_POSAuthorize, PrintBillFrom.Front, False, False, New List(Of PrintReceiptOrder_Data), 0, resultText)
    End Function

    Public Function WebService_CheckAuthorizeForPrintBillDetail(transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        '20170504
        Return PrintBillDetailProcess(clsVariable, transDetail, False, New Data_POSAuthorize, PrintBillFrom.WebService, True, False, New List(Of PrintReceiptOrder_Data), resultID, resultText)
    End Function

#End Region

#Region "Web Service Get Transaction order detail and Process Data for display"

    'WebService_GetTransactionOrderAndProcessListFromTransactionID
    '20170808
    Public Function WebService_GetTransactionOrderAndProcessListFromTransactionID(transID As Integer, transComID As Integer, _
                                                                                  ByRef orderDetailAndProcessList As List(Of Data_OrderAndProcessDetail), _
                                                                                  ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' A transaction is identified by the pair of transaction ID and computer ID. The module
        ' fills orderDetailAndProcessList and reports through resultID and resultText.
        Return ManageTransactionForWebServiceModule.GetLastTransactionOrderAndProcessListFromTransactionID(clsVariable, transID, transComID, orderDetailAndProcessList, resultID, resultText)
    End Function

    'WebService_GetLastTransactionOrderAndProcessListFromTableID
    Public Function WebService_GetLastTransactionOrderAndProcessListFromTableID(tableID As Integer, isListAllProcessDataInThisTable As Boolean, ByRef orderDetailAndProcessList As List(Of Data_OrderAndProcessDetail), ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Looks the data up by table rather than by transaction. The
        ' isListAllProcessDataInThisTable flag is forwarded unchanged.
        Return ManageTransactionForWebServiceModule.GetLastTransactionOrderAndProcessListFromTableID(clsVariable, tableID, isListAllProcessDataInThisTable, orderDetailAndProcessList, resultID, resultText)
    End Function

#End Region

#Region "Move or Combine Table"
    Public Function MoveTableFromTableID(ByVal fromTableID As Integer, ByVal toTableID As Integer, ByRef resultText As String) As Boolean
        ' A move is the single-target case of the shared change/combine routine with isChangeTable
        ' True. The front path supplies an empty reason and drops resultID through the literal 0.
        Return ChangeOrCombineTableFromTableID(fromTableID, {toTableID}, True, New Data_POSAuthorize, 0, resultText)
    End Function

    Public Function CombineTableFromTableID(ByVal combineFromTableID As Integer, ByVal combineWithTableID As Integer, ByRef resultText As String) As Boolean
        ' Wraps the single table ID in a one-element array and defers to the array overload.
        Return CombineTableFromTableID(combineFromTableID, {combineWithTableID}, resultText)
    End Function

    Public Function CombineTableFromTableID(ByVal combineFromTableID As Integer, ByVal combineWithTableID() As Integer, ByRef resultText As String) As Boolean
        ' A combine passes isChangeTable False, and every ID in combineWithTableID is forwarded as
        ' a target.
        Return ChangeOrCombineTableFromTableID(combineFromTableID, combineWithTableID, False, New Data_POSAuthorize, 0, resultText)
    End Function

    'WebService_MoveTableFromTableID
    '20170511
    Public Function WebService_MoveTableFromTableID(fromTableID As Integer, toTableID As Integer, moveReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Same as MoveTableFromTableID, but it carries the caller's reason and returns resultID.
        Return ChangeOrCombineTableFromTableID(fromTableID, {toTableID}, True, moveReason, resultID, resultText)
    End Function

    Public Function WebService_CombineTableFromTableID(combineFromTableID As Integer, combineWithTableID() As Integer, moveReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Web counterpart of the array combine, with the caller's reason and a returned resultID.
        Return ChangeOrCombineTableFromTableID(combineFromTableID, combineWithTableID, False, moveReason, resultID, resultText)
    End Function

    Private Function ChangeOrCombineTableFromTableID(fromTableID As Integer, toTableID() As Integer, isChangeTable As Boolean, fromWebMoveReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Finds the open transaction on fromTableID, checks that the table allows the operation,
        ' then runs ChangeOrCombineOrAssignTableProcess. For example, moving table 5 to table 8
        ' yields code 1 and ChangeTable, while combining 5 with {8, 9} yields code 2 and
        ' CombineTable.
        Dim posAuth As New Data_POSAuthorize
        Dim sourceTableStatus As TableStatus, transID As Integer, transComID As Integer
        Dim ordOpenTime As Date, ordAdjUpID As Integer
        Dim moveOrmergeType As Integer
        Dim moveOrMergeTable As ManageTableModule.MoveOrMergeTableType
        Dim afterProcessTransID As Integer
        Dim afterProcessTransComID As Integer, afterProcessTableID As Integer

        '20170508: Add : Check that can do this function
        '20170707: Change transaction status to use outside variable by change to call function "CanChangeOrCombineOrMoveFromThisTableID" instead of "GetTransactionDetailFromTableID"
        If isChangeTable = True Then
            ' The integer code and the enum are set together and must describe the same operation.
            ' The code goes to the permission check and the enum goes to the process.
            moveOrmergeType = 1
            moveOrMergeTable = ManageTableModule.MoveOrMergeTableType.ChangeTable

        Else
            moveOrmergeType = 2
            moveOrMergeTable = ManageTableModule.MoveOrMergeTableType.CombineTable

        End If
        ' Besides answering yes or no, this call fills transID, transComID, ordOpenTime,
        ' ordAdjUpID and sourceTableStatus through ByRef. Everything after depends on those
        ' values, so it must run first. ordAdjUpID then fills the argument slot that the
        ' transaction-detail path fills with the authorizing staff ID.
        If ManageTableModule.CanChangeOrCombineTableOrMoveOrderFromTableID(clsVariable, fromTableID, moveOrmergeType, transID, transComID, ordOpenTime, ordAdjUpID, sourceTableStatus, resultID, resultText) = False Then
            Return False
        End If

        If ChangeOrCombineOrAssignTableProcess(clsVariable, transID, transComID, fromTableID, sourceTableStatus, toTableID, ordAdjUpID, moveOrMergeTable, fromWebMoveReason, afterProcessTransID, afterProcessTransComID, afterProcessTableID, resultID, resultText) = False Then
            ' Resets the source table's current access computer to 0, so a failed move or combine
            ' does not leave the table held by this computer.
            Call POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0, True)
            Return False

        End If

        ' Only web-service calls reset the access computer of the resulting table; front-end calls
        ' leave it as the process set it.
        If clsVariable.FromWebService = True Then
            Call POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTableID, 0, True)

        End If

        resultText = ""
        Return True

    End Function

#End Region

#Region "Split Combined Table"

    Public Function SplitCombinedTableFromTableID(transactionID As Integer, computerID As Integer, splitTableID As Integer, ByRef resultText As String) As Boolean
        ' Wraps the single table ID in a one-element array for the array overload.
        Return SplitCombinedTableFromTableID(transactionID, computerID, {splitTableID}, resultText)
    End Function

    Public Function SplitCombinedTableFromTableID(transactionID As Integer, computerID As Integer, splitTableID() As Integer, ByRef resultText As String) As Boolean
        ' The combined transaction is named by transactionID and computerID, and splitTableID
        ' lists the tables to separate. The front path passes an empty reason and a literal 0 for
        ' resultID.
        Return SplitTableFromCombineProcess(clsVariable, transactionID, computerID, splitTableID, New Data_POSAuthorize, 0, resultText)
    End Function

    Public Function WebService_SplitCombinedTableFromTableID(transactionID As Integer, computerID As Integer, splitTableID() As Integer, moveReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Web variant: forwards the caller's reason and returns resultID.
        Return SplitTableFromCombineProcess(clsVariable, transactionID, computerID, splitTableID, moveReason, resultID, resultText)
    End Function

#End Region

#Region "Update other income For list"
    ''' <summary>
    ''' Add or update other income for list. Always update total price of transDetail after add/update is done
    ''' </summary>
    ''' <remarks>Updated total price in transDetail</remarks>
    Public Function WebService_AddEditOtherIncomeForList(ByRef transDetail As Data_TransactionDetail, addOtherIncomeList As List(Of Data_AddEditOtherIncome), ByRef resultText As String) As Boolean
        ' All the work is done by the order manager, including the failure text; this wrapper adds
        ' no checks of its own.
        Return clsVariable.clsManageOrder.OtherIncome_AddOrUpdateOtherIncomeFromList(transDetail, addOtherIncomeList, resultText)
    End Function
#End Region

#Region "Buffet"

    Public Sub WebService_Buffet_SetNoOfCustomerByBuffetProduct(transID As Integer, transComID As Integer) '20170314
        ' VB And evaluates both operands, so both settings are read even when the first is 0. The
        ' method runs only when the shop has the buffet feature and the buffet customer-count
        ' setting is non-zero; otherwise it silently does nothing.
        If FrontUtil.clsUtilData.POSShopProperty.Item("HasBuffetFeature") <> 0 And FrontUtil.clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
            clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(transID, transComID)

        End If

    End Sub

#End Region

#Region "NotUseWithFullService"
    '20160627: Combine by use code from Fast food
    Private Function FastFood_CombineTransactionProcess(ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal combineStaffID As Integer, ByRef afterProcessTransID As Integer, ByRef afterProcessTransComID As Integer, ByRef resultText As String) As Boolean
        ' Merges the source transaction into the target, whose IDs become the result. The order of
        ' steps is: read the open time and total, delete the source's calculated prices, choose
        ' the move type by print status, and refuse if another computer holds the target. Then it
        ' asks for a reason if the shop requires one, locks the target, refuses if the target has
        ' printed bill details and the shop forbids that, moves the transaction, writes history
        ' and unlocks.
        Dim afterMoveReason As New Data_POSAuthorize
        ' Empty arrays (upper bound -1), so MoveTransactionTo receives no specific product codes
        ' or quantities.
        Dim afterMoveProductCode(-1) As Integer, afterMoveProductQuantity(-1) As Integer
        Dim moveTransType As Integer, currentServerDatetime As Date
        Dim hasPrintBillDetail As Boolean, toTransAccessComputerID As Short
        Dim moveOrderHaveBeenPrintBill As Boolean
        Dim sourceTransOrderDetailAccessComputerName As String
        ' These stay Nothing and 0 when the history table has no TotalPrice column, and are
        ' written to history that way.
        Dim ordOpenTime As Date = Nothing
        Dim ordTotalPrice As Decimal = 0

        ' The open time and total are only fetched when the move-history table has a TotalPrice
        ' field, because they exist to fill that history row.
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(FrontUtil.clsUtilData.dtHistoryOfMoveTableField, "TotalPrice") = True Then
            Call POSTransactionSQL.GetTransactionOpenTimeAndTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, ordOpenTime, ordTotalPrice)

        End If

        ' This runs before any of the checks below, so the source's calculated price data is
        ' deleted even when the combine is later refused.
        Call POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID)

        'Check that source transaction have been print bill detail
        If POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, True) > 0 Then
            hasPrintBillDetail = True
        Else
            hasPrintBillDetail = False
        End If

        ' One server timestamp is reused for the move, the history row and the reason rows, so all
        ' of them carry the same time.
        currentServerDatetime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        '20160509
        toTransAccessComputerID = POSTransactionSQL.GetCurrentAccessComputerInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID)
        ' A target held by a different computer blocks the combine. A value of 0 means no holder,
        ' and this computer's own ID is let through. The message names the holding computer when
        ' its name is found, and uses a generic text otherwise.
        If toTransAccessComputerID <> 0 And toTransAccessComputerID <> FrontUtil.clsUtilData.POSComputerID Then
            sourceTransOrderDetailAccessComputerName = POSTransactionSQL.GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, toTransAccessComputerID)
            If sourceTransOrderDetailAccessComputerName <> "" Then
                'Not allow to move the transaction because the datail have been opening by other computerName
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 53, "รายการนี้กำลังถูกใช้งานโดย") & sourceTransOrderDetailAccessComputerName & " " & FrontUtil.POSLanguageFunction.GetLanguageText(1, 54, "จึงไม่สามารถดำเนินการต่อได้")

            Else
                'Not allow to move the transaction because the datail have been opening by other computerName
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 55, "รายการที่ถูกเลือกกำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถดำเนินการต่อได้")

            End If

            Return False
        End If

        ' When the shop requires a note for moves, a reason prompt is shown. An empty reason text
        ' with no reason IDs counts as a cancel, which returns False with resultText untouched.
        If FrontUtil.clsUtilData.POSShopProperty.Item("RequiredNoteMoveTableAndOrder") = 1 Then
            'Check authorize this function
            afterMoveReason = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, AuthorizeType.MoveOrder)
            If afterMoveReason.ReasonText = "" And afterMoveReason.ReasonID.Length = 0 Then
                Return False

            End If

        End If

        '20160628: Combine table only
        If hasPrintBillDetail = True Then
            ' A printed source is combined as a whole transaction; an unprinted one is combined as
            ' an order transaction.
            moveTransType = MoveTransactionType.CombineTransaction

        Else
            moveTransType = MoveTransactionType.CombineOrderTransaction

        End If

        ' The target is locked to this computer before the remaining checks and the move. Every
        ' exit from here on unlocks it: the refusal, the error path and the normal end.
        Call POSTransactionSQL.UpdateTransactionCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID, FrontUtil.clsUtilData.POSComputerID)                        'Lock transaction
        ' Combining keeps the target's identity, so the result IDs are simply the target's IDs.
        afterProcessTransID = toTransID
        afterProcessTransComID = toTransComID

        ' When moves after a printed bill are not allowed, the target is checked for bill-detail
        ' prints, through the result IDs just set to the target. On a hit, the target is unlocked
        ' before returning.
        If FrontUtil.clsUtilData.POSShopProperty.Item("AllowMoveOrderAfterPrintBillDetail") = 0 Then
            '20160523
            moveOrderHaveBeenPrintBill = POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, afterProcessTransID, afterProcessTransComID, True) > 0
            If moveOrderHaveBeenPrintBill = True Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 18, "ไม่สามารถให้รวมรายการทั้งสองได้เพราะรายการที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                Call POSTransactionSQL.UpdateTransactionCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID, 0)                        'unLock transaction
                Return False
            End If

        End If

        ' Only the move itself is guarded. On an exception, UnLockAllTable is called, the error
        ' with the source IDs is stored through InsertErrorDetail, and the target is unlocked
        ' before returning False.
        Try
            'Start Move transaction process
            Call POSTransactionSQL.MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterMoveProductCode, 0, afterProcessTransID, afterProcessTransComID, afterMoveProductQuantity, 0, combineStaffID, currentServerDatetime, moveTransType, afterMoveReason.AllReasonText, FrontUtil.clsUtilData.POSComputerID)

        Catch ex As Exception
            POSDBSQLFront.POSUtilSQL.UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
            resultText = "Error When Combine Transaction. For TransactionID = " & fromTransID & ", ComputerID = " & fromTransComID & vbLf & ex.ToString

            Call POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Call POSTransactionSQL.UpdateTransactionCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID, 0)                        'unLock transaction
            Return False

        End Try

        '20160902
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, ProgramPropertyType.AllowToCollectCreditCardDataWhenPayOrder, 0) = 1 Then
            ' When the program property for collecting card data at payment is 1, the temporary
            ' card rows are re-pointed from the source transaction IDs to the target's.
            Call POSTransactionSQL.UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, afterProcessTransID, afterProcessTransComID)

        End If

        ' The history row records source and target with 0 in both table slots. It also stores the
        ' total captured at the start (0 if it was not captured), the open time, the shared server
        ' time and the move type.
        Call POSDBSQLFront.POSManageTransactionHistory.InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtHistoryOfMoveTableField, _
                                                                              fromTransID, fromTransComID, 0, afterProcessTransID, afterProcessTransComID, 0, ordTotalPrice, combineStaffID, _
                                                                              FrontUtil.clsUtilData.POSComputerID, ordOpenTime, currentServerDatetime, moveTransType, afterMoveReason.AllReasonText)
        ' Reason rows are written only when reason IDs were chosen, and they are keyed to the
        ' source transaction.
        If afterMoveReason.ReasonID.Length > 0 Then
            Call POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransID, fromTransComID, combineStaffID, afterMoveReason.ReasonID, moveTransType, currentServerDatetime)

        End If

        ' Releases the lock taken on the target before the move.
        Call POSTransactionSQL.UpdateTransactionCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTransID, toTransComID, 0)                        'unLock transaction

        resultText = ""
        Return True

    End Function
#End Region

#Region "Move Order"

    Public Function MoveOrderToOtherTable(fromTableID As Integer, toTableID As Integer, ByRef afterMoveOrderTableID As Integer, ByRef resultText As String) As Boolean
        Dim afterMoveOrderTableData As New Data_TableDetail
        ' Returns only the table ID of the result, taken from the Data_TableDetail that the detail
        ' overload fills. On failure, afterMoveOrderTableID is left unchanged.
        If MoveOrderToOtherTable(fromTableID, toTableID, afterMoveOrderTableData, resultText) = False Then Return False
        afterMoveOrderTableID = afterMoveOrderTableData.iTableID
        resultText = ""
        Return True

    End Function

    Public Function MoveOrderToOtherTable(ByVal fromTableID As Integer, ByVal toTableID As Integer, ByRef afterMoveOrderTableData As Data_TableDetail, ByRef resultText As String) As Boolean
        ' Delegates with an empty moveOrderToList and passes the filled table detail back to the
        ' caller.
        Return MoveOrderToOtherTable(fromTableID, New List(Of Data_OrderAndAmount), toTableID, afterMoveOrderTableData, resultText)
    End Function

    'Only support list all order when source table is process table
    'MoveOrderToOtherTable
    '20170925
    Public Function MoveOrderToOtherTable(fromTableID As Integer, moveOrderToList As List(Of Data_OrderAndAmount), toTableID As Integer, ByRef afterMoveOrderTableData As Data_TableDetail, ByRef resultText As String) As Boolean
        ' Receives the module's result code for the call only; front-end callers never see it.
        Dim afterMoveOrderResultID As Integer

        Return MoveOrderModule.MoveOrderToOtherTableProcess(clsVariable, fromTableID, toTableID, moveOrderToList, New Data_POSAuthorize, afterMoveOrderTableData, afterMoveOrderResultID, resultText)

    End Function

    ''' <summary>
    ''' Only support list all order when source table is process table
    ''' </summary>
    Public Function WebService_MoveOrderToOtherTable(fromTableID As Integer, moveOrderToList As List(Of Data_OrderAndAmount), toTableID As Integer, moveReason As Data_POSAuthorize, ByRef afterMoveOrderTableData As Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Web variant: uses the caller's moveReason and returns the module's resultID.
        Return MoveOrderModule.MoveOrderToOtherTableProcess(clsVariable, fromTableID, toTableID, moveOrderToList, moveReason, afterMoveOrderTableData, resultID, resultText)

    End Function

#End Region

#Region "Move or Combine Table from Transaction Detail"
    '20170426
    Public Function MoveTableFromTransactionDetail(ByRef transDetail As Data_TransactionDetail, ByVal toTableID As Integer, ByRef resultText As String) As Boolean
        ' resultID is collected locally and dropped; front-end callers only see resultText.
        Dim resultID As Integer

        ' A move uses isChangeTable True and a single-element target array.
        Return ChangeOrCombineTableFromTransactionDetail(transDetail, {toTableID}, True, resultID, resultText)

    End Function

    '20170426
    Public Function CombineTableFromTransactionDetail(ByRef transDetail As Data_TransactionDetail, ByVal combineWithTableID As Integer, ByRef resultText As String) As Boolean
        Return CombineTableFromTransactionDetail(transDetail, {combineWithTableID}, resultText)
    End Function

    '20170426
    Public Function CombineTableFromTransactionDetail(ByRef transDetail As Data_TransactionDetail, ByVal combineWithTableID() As Integer, ByRef resultText As String) As Boolean
        Dim resultID As Integer

        ' A combine uses isChangeTable False, and every ID in combineWithTableID is a target.
        Return ChangeOrCombineTableFromTransactionDetail(transDetail, combineWithTableID, False, resultID, resultText)

    End Function

    '20170426
    Private Function ChangeOrCombineTableFromTransactionDetail(ByRef transDetail As Data_TransactionDetail, ByVal toTableID() As Integer, isChangeTable As Boolean, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Unlike the table-ID path, permission is checked against the caller's transDetail and the
        ' source status is read fresh from the table. After the process, transDetail is reloaded
        ' from the resulting transaction.
        Dim canUseThisFunction As Boolean, authorizeStaffID As Integer, sourceTableStatus As TableStatus
        Dim operationType As ManageTableModule.MoveOrMergeTableType
        Dim afterProcessTransID As Integer, afterProcessTransComID As Integer, afterProcessTableID As Integer

        If isChangeTable = True Then
            ' Change and combine carry separate ManageOrderOperation codes, so each has its own
            ' permission. The authorizeStaffID filled here is passed to the process as the staff
            ' ID.
            canUseThisFunction = TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.ChangeTable, authorizeStaffID, resultText)
            If canUseThisFunction = False Then Return False

            operationType = ManageTableModule.MoveOrMergeTableType.ChangeTable
        Else
            canUseThisFunction = TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.CombineTable, authorizeStaffID, resultText)
            If canUseThisFunction = False Then Return False

            operationType = ManageTableModule.MoveOrMergeTableType.CombineTable
        End If

        ' The status is read by table ID and shop ID rather than taken from transDetail.
        sourceTableStatus = POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID, FrontUtil.clsUtilData.POSShopID)

        ' An empty Data_POSAuthorize is passed as the move reason on this path.
        canUseThisFunction = ChangeOrCombineOrAssignTableProcess(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID, sourceTableStatus, toTableID, authorizeStaffID, operationType, New Data_POSAuthorize, afterProcessTransID, afterProcessTransComID, afterProcessTableID, resultID, resultText)
        If canUseThisFunction = False Then Return False

        ' Reloads transDetail from afterProcessTransID and afterProcessTransComID, the transaction
        ' the process reports ending on. The caller's ByRef transDetail then reflects the result
        ' instead of the state before the operation.
        canUseThisFunction = RefreshTransactionDetail(afterProcessTransID, afterProcessTransComID, transDetail, resultText)
        If canUseThisFunction = False Then Return False

        resultText = ""
        Return True

    End Function

#End Region

#Region "Order From Web and API"

    '20190611
    Public Function OrderFromWebAPI_GetTransactionFromWebAPIDetail(transID As Integer, transComID As Integer, ByRef transAPIDetail As Data_TransactionFromWebAPIDetail, ByRef resultText As String) As Boolean
        ' Fills transAPIDetail for the transaction named by its ID and computer ID.
        Return ManageOrderFromWebAPIModule.RetrieveTransactionFromWebAPIDetail(clsVariable, transID, transComID, transAPIDetail, resultText)

    End Function

    Public Function OrderFromWebAPI_SearchTransactionFromWebAPIDetailFromReferenceNo(referenceNo As String, ByRef transAPIDetail As Data_TransactionFromWebAPIDetail, ByRef resultText As String) As Boolean
        ' Finds the same kind of detail by its external reference number instead of by transaction
        ' IDs.
        Return ManageOrderFromWebAPIModule.SearchOrderFromWebDetailFromReferenceNo(clsVariable, referenceNo, transAPIDetail, resultText)

    End Function

    Public Function OrderFromWebAPI_AssignTableToTransactionDetail(transID As Integer, transComID As Integer, assignTableID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Assigning a table hands back the updated transaction through the ByRef transDetail.
        Return ManageOrderFromWebAPIModule.AssignTableForTransactionFromWebAPIProcess(clsVariable, transID, transComID, assignTableID, transDetail, resultText)
    End Function

    Public Sub OrderFromWebAPI_SetAcknowledgeTime(ByRef transAPIDetail As Data_TransactionFromWebAPIDetail)
        ' A Sub, so no success or failure reaches the caller; the module works on the passed
        ' detail object.
        Call ManageOrderFromWebAPIModule.SetAcknowledgeTimeForOrderWebAPI(clsVariable, transAPIDetail)

    End Sub

    '20190606
    'GetNumberRequestForQROrdering
    Public Function OrderFromWebAPI_GetNumberRequestForQROrdering() As Integer
        ' Returns the request count directly, with no resultText.
        Return ManageOrderFromWebAPIModule.GetNumberOfRequestForOrderingCodeForQROrdering(clsVariable)
    End Function

    '20190606
    'DisplayRequestForQROrderingDetail
    Public Sub OrderFromWebAPI_DisplayRequestForQROrderingDetail()
        Dim frm As New frmDisplayRequestOrderingCode(clsVariable)
        ' ShowDialog opens the form modally, so this call blocks until the form is closed.
        frm.ShowDialog()

    End Sub

#End Region

#Region "List available table"
    Public Function GetTableList(ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, listTableStatus() As TableStatus, ByRef resultText As String) As Boolean
        ' The zone lookup passes an empty ID-group string to the core overload.
        Return GetTableList(tableList, zoneID, "", listTableStatus, resultText)
    End Function

    Public Function GetTableList(ByRef tableList As List(Of Data_TableDetail), tableID() As Integer, listTableStatus() As TableStatus, ByRef resultText As String) As Boolean
        Dim groupOfTableID As String = ""

        ' Builds a comma-separated ID list for the core overload, which is called with zone -1.
        ' For example, {3, 7, 12} first builds "3, 7, 12, ", and Mid then trims the last two
        ' characters to give "3, 7, 12".
        For loopI As Integer = 0 To tableID.Length - 1
            groupOfTableID &= tableID(loopI) & ", "
        Next

        ' This guard keeps Mid from receiving a negative length when the array is empty. An empty
        ' array therefore passes an empty string.
        If groupOfTableID <> "" Then
            groupOfTableID = Mid(groupOfTableID, 1, Len(groupOfTableID) - 2)

        End If

        Return GetTableList(tableList, -1, groupOfTableID, listTableStatus, resultText)
    End Function

    Public Function GetTableList(ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, ByRef resultText As String) As Boolean
        ' Passes an empty status array to the overload that takes status filters.
        Return GetTableList(tableList, zoneID, New TableStatus() {}, resultText)
    End Function

    Public Function GetTableList(ByRef tableList As List(Of Data_TableDetail), tableID() As Integer, ByRef resultText As String) As Boolean
        Return GetTableList(tableList, tableID, New TableStatus() {}, resultText)
    End Function

    Public Function GetTableList(ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, groupOfTableID As String, listOfTableStatus() As TableStatus, ByRef resultText As String) As Boolean
        ' Every GetTableList overload ends here. The ID overloads arrive with zone -1 and an ID
        ' string; the zone overloads arrive with an empty string.
        Return ManageTableModule.ReturnTableList(clsVariable, tableList, zoneID, groupOfTableID, listOfTableStatus, resultText)
    End Function

#End Region

#Region "List available table For Assign"

    Public Function GetTableListForAssignTable(ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, ByRef resultText As String) As Boolean
        ' Listing for assignment fixes the status filter to Available only.
        Return ManageTableModule.ReturnTableList(clsVariable, tableList, zoneID, "", {TableStatus.Available}, resultText)
    End Function

#End Region

#Region "List available table For Change/Combine"

    Public Function GetTableListForChangeTable(transDetail As Data_TransactionDetail, ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, ByRef resultText As String) As Boolean
        ' isChangeTable True selects the change-table candidates; the combine wrapper below passes
        ' False.
        Return GetTableListForChangeOrCombineTable(transDetail, tableList, zoneID, True, resultText)

    End Function

    Public Function GetTableListForCombineTable(transDetail As Data_TransactionDetail, ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, ByRef resultText As String) As Boolean
        Return GetTableListForChangeOrCombineTable(transDetail, tableList, zoneID, False, resultText)

    End Function

    Private Function GetTableListForChangeOrCombineTable(transDetail As Data_TransactionDetail, ByRef tableList As List(Of Data_TableDetail), zoneID As Integer, isChangeTable As Boolean, ByRef resultText As String) As Boolean
        ' Lists candidate target tables with one query that receives the transaction IDs, the
        ' change/combine flag, the split and status values of transDetail, and this computer's ID.
        ' The rows are then converted into tableList, with no status ignored.
        Dim dt As DataTable
        Dim countResult As Integer
        Dim dtResult As DataTable
        Dim ignoreTableStatus() As TableStatus = {}

        ' Zone 0 is mapped to -1 before the query, so both values produce the same query.
        If zoneID = 0 Then zoneID = -1

        countResult = 0
        Try
            ' dt is filled by the query as well as the returned dtResult, and both go to the
            ' converter.
            dt = New DataTable
            '20190725
            dtResult = POSTransactionSQL.GetTableForChangeOrCombine(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, zoneID, transDetail.TransactionID, _
                                                                    transDetail.ComputerID, isChangeTable, transDetail.IsSplitTransaction, transDetail.TransactionStatus, _
                                                                    FrontUtil.clsUtilData.POSComputerID, dt, countResult)

            Return ManageTableModule.InsertTableFromDataTableToList(clsVariable, tableList, dtResult, dt, ignoreTableStatus, resultText)

        Catch ex As Exception
            ' A failure is stored through InsertErrorDetail as well as returned in resultText.
            resultText = ex.ToString
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
            Return False

        End Try

    End Function

#End Region

#Region "Get Table Current Data"

    Public Function GetTableCurrentData(ByRef tableData As Data_TableDetail, ByVal tableID As Integer, ByRef resultText As String) As Boolean
        ' Fills tableData from ManageTableModule for one table ID.
        Return ManageTableModule.GetTableDataFromTableID(clsVariable, tableID, tableData, resultText)
    End Function

#End Region

#Region "List Fast Comment"

    ''' <summary>
    ''' List fast comment adding (Ordering/Success) in POScommentNText
    ''' </summary>
    Public Function ListFastCommentForProduct(productID As Integer, productCode As String, ByRef commentList As List(Of Data_CommentProduct), ByRef resultText As String) As Boolean
        Dim dt As DataTable

        Try
            ' Queries comments with -1 in the first filter slot, the POS current date formatted
            ' for MySQL, and the product code.
            dt = POSTransactionSQL.ListComment(clsVariable.POSDBUtil, clsVariable.POSConn, -1, FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate), True, productCode, False)

        Catch ex As Exception
            ' Unlike the table listing, a query failure here is returned in resultText without
            ' being logged.
            resultText = ex.ToString
            Return False

        End Try

        ' Conversion into Data_CommentProduct entries, and any failure text from it, come from
        ' TransactionModule.
        Return TransactionModule.InsertCommentDataFromDataTableToList(clsVariable, commentList, dt, resultText)

    End Function

    ''' <summary>
    ''' List list available comment department for input product
    ''' </summary>
    ''' <param name="allCommentDeptList">All comment department list</param>
    ''' <param name="forProductID">Product ID that want to list available comment department</param>
    Public Function ListAvailaleCommentDeptForProduct(allCommentDeptList As List(Of FrontCenterObjectLib.clsProductDeptInfo), forProductID As Integer, forProductCode As String, ByRef resultCommentDeptList As List(Of FrontCenterObjectLib.clsProductDeptInfo), ByRef resultText As String) As Boolean
        ' Filtering of allCommentDeptList for the product, and the result list, come from
        ' TransactionModule.
        Return TransactionModule.InsertAvailaleCommentDeptForProduct(clsVariable, allCommentDeptList, forProductID, forProductCode, resultCommentDeptList, resultText)
    End Function

#End Region

End Class
