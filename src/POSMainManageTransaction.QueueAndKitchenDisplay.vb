' Handles two front-end flows on the shared POS state in clsVariable and clsUtilData: customers
' waiting in a queue, and orders sent to a kitchen display system (KDS). Queue methods look up the
' queue row with QueueCustomerSQL.GetQueueCustomerDetail, then create or load its transaction, add
' products, seat it at a table, or cancel it, with RefreshTransactionDetail loading the
' transaction into a Data_TransactionDetail. The KDS web-service path builds a transaction and its
' orders through KDS_AddNewTransactionAndOrder, then either holds it for the kitchen or pays it
' from a member's prepaid balance. Dates written to the database come from the server clock, not
' the local clock. With Option Strict Off, DataRow values such as TransactionID are converted to
' Integer implicitly at run time.
Option Strict Off
Option Explicit On

Imports System.Data
Imports MySql.Data.MySqlClient
Imports POSTypeClass
Imports POSMySQL.POSMySQL.POSDBSQL
Imports pRoMiSeIDAndCode.pRoMiSeIDAndCode
Imports FrontCenterObjectLib.FrontCenterObject
Imports pRoMiSeUtil.pRoMiSeUtil

Imports FrontUtil
Imports POSDBSQLFront
Imports POSLinkToOtherSystem

Imports POSManageOrderModule.POSManageOrderModule

Partial Public Class POSMainManageTransaction

#Region "Queue Customer"
    ''' <summary>
    ''' Creates a new transaction for an existing queue entry, then adds the requested products to
    ''' it. Products go in through clsManageOrder.AddNewProductProcess against transDetail, and the
    ''' discount and summary are recalculated once at the end. The new IDs reach the caller only
    ''' when every step succeeds. If a product add fails partway, False is returned and any products
    ''' added before it stay in the transaction.
    ''' </summary>
    Public Function QueueCustomer_AddTransactionAndOrder(ByVal queueID As Integer, ByVal shopID As Integer, ByVal saleMode As Integer, ByVal addProductList As List(Of Data_AddProductInTransaction), ByRef transactionID As Integer, ByRef computerID As Integer, ByRef resultText As String) As Boolean
        Dim dtTransaction As DataTable = QueueCustomerSQL.GetQueueCustomerDetail(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, True)

        ' An unknown queue ID or shop ID stops the method before any transaction is created.
        If dtTransaction.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 21, "Queue Customer is not found.") 'ไม่พบ หมายเลขคิว นี้ในระบบ

            Return False
        End If

        Dim newTransID As Integer
        Dim newComID As Integer

        ' The transaction is built from the queue row and the given sale mode. Its new keys come
        ' back through newTransID and newComID.
        If QueueCustomerModule.QueueCustomer_AddNewTransaction(clsVariable, dtTransaction, saleMode, newTransID, newComID, resultText) = False Then
            Return False
        End If

        ' With an empty product list the order step is skipped, but the new transaction still
        ' exists and its IDs are still returned.
        If addProductList.Count > 0 Then
            Dim transDetail As New Data_TransactionDetail

            ' transDetail has to be loaded before any product is added, because
            ' AddNewProductProcess adds into this structure.
            If RefreshTransactionDetail(newTransID, newComID, transDetail, resultText) = False Then
                Return False
            End If

            'ถ้ามีการส่ง product list ลูกค้ามาใน table OrdeList ให้ทำการ add order โดยอ้างอิงจาก ProductID ตามที่ส่งมา

            Dim strProductList As String = ""
            For Each newProduct As Data_AddProductInTransaction In addProductList
                strProductList &= newProduct.iProductID & ", "
            Next
            ' Removes the trailing separator. For example, IDs 5 and 12 build "5, 12, ", which
            ' becomes "5, 12" for the product query.
            If strProductList <> "" Then strProductList = Mid(strProductList, 1, Len(strProductList) - 2) '-2 เพื่อตัด ", " ด้านหลานสุดออกไป

            ' All requested products are loaded in one query rather than one query per item.
            Dim dtProduct As DataTable = POSDBSQLFront.POSProductSQL.GetGroupOfProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strProductList)

            For Each newProduct As Data_AddProductInTransaction In addProductList
                Dim selectedIndex As Integer = -1

                ' A linear search over the returned rows. The first row whose ProductID matches is
                ' used.
                For i As Integer = 0 To dtProduct.Rows.Count - 1
                    If dtProduct.Rows(i)("ProductID") = newProduct.iProductID Then
                        selectedIndex = i

                        Exit For
                    End If
                Next

                ' A product ID with no matching row is skipped silently, and no error is reported
                ' for it.
                If selectedIndex <> -1 Then
                    Dim enableExpire As ProductEnableExpireForAdd_Data = ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(dtProduct.Rows(selectedIndex))

                    ' Fills a null ProductName1 from ProductName, so the add call gets a value in
                    ' both name arguments. The change is made only in the in-memory row.
                    If IsDBNull(dtProduct.Rows(selectedIndex)("ProductName1")) Then
                        dtProduct.Rows(selectedIndex)("ProductName1") = dtProduct.Rows(selectedIndex)("ProductName")
                    End If

                    ' The quantity comes from fAddAmount. Price-related settings such as VAT type,
                    ' service charge, printer and stock state are taken from the product row.
                    If clsVariable.clsManageOrder.AddNewProductProcess(0, 0, 0, 1, dtProduct.Rows(selectedIndex)("ProductSet"), dtProduct.Rows(selectedIndex)("ProductID"), dtProduct.Rows(selectedIndex)("ProductCode"), dtProduct.Rows(selectedIndex)("ProductName"), dtProduct.Rows(selectedIndex)("ProductName1"), dtProduct.Rows(selectedIndex)("VATType"), newProduct.fAddAmount, dtProduct.Rows(selectedIndex)("DurationTime"), dtProduct.Rows(selectedIndex)("HasServiceCharge"), dtProduct.Rows(selectedIndex)("PrinterID"), dtProduct.Rows(selectedIndex)("IsOutOfStock"), enableExpire, False, transDetail, resultText) = False Then
                        Return False
                    End If
                End If
            Next

            ' Recalculated once after the loop, so the summary covers all added products together.
            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)
        End If

        ' The ByRef outputs are assigned only here on the success path. Failure paths leave them
        ' unchanged.
        transactionID = newTransID
        computerID = newComID

        resultText = ""

        Return True
    End Function
    ''' <summary>
    ''' Loads the transaction already linked to the queue entry, using the TransactionID and
    ''' ComputerID stored in the queue row.
    ''' </summary>
    Public Function QueueCustomer_GetTransactionDetail(ByVal queueID As Integer, ByVal shopID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim dtTransaction As DataTable = QueueCustomerSQL.GetQueueCustomerDetail(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, True)

        If dtTransaction.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 21, "Queue Customer is not found.") 'ไม่พบ หมายเลขคิว นี้ในระบบ

            Return False
        End If

        Return RefreshTransactionDetail(dtTransaction.Rows(0)("TransactionID"), dtTransaction.Rows(0)("ComputerID"), transDetail, resultText)
    End Function
    ''' <summary>
    ''' Prints the queue ticket for the given queue and shop. A printing exception is turned into a
    ''' False result, with the full exception text in resultText.
    ''' </summary>
    Public Function QueueCustomer_PrintQueueReceipt(ByVal queueID As Integer, ByVal shopID As Integer, ByRef resultText As String) As Boolean
        Try
            clsVariable.clsPrintReceipt.PrintQueueCustomerRceipt(queueID, shopID, 1, True)

        Catch ex As Exception
            resultText = "Error At Print Queue Customer Detail" & vbLf & ex.ToString

            Return False
        End Try

        resultText = ""

        Return True
    End Function
    ''' <summary>
    ''' This overload seats the queue with the FastFood sale mode.
    ''' </summary>
    Public Function QueueCustomer_MoveQueueToTable(ByVal queueID As Integer, ByVal shopID As Integer, ByVal tableID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return QueueCustomer_MoveQueueToTable(queueID, shopID, tableID, EnumSaleMode.FastFood, transDetail, resultText)
    End Function
    ''' <summary>
    ''' Seats a queued customer at a table. Only a Free or Reserve table is accepted. If the queue
    ''' has no transaction yet, one is created first. The table is then linked to the order under
    ''' the table lock, and the queue is checked in. Next, pending orders may go to the kitchen and
    ''' the table's current-access marker is cleared. A reference number is printed when that
    ''' feature is on.
    ''' </summary>
    Public Function QueueCustomer_MoveQueueToTable(ByVal queueID As Integer, ByVal shopID As Integer, ByVal tableID As Integer, ByVal saleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim dtTransaction As DataTable = QueueCustomerSQL.GetQueueCustomerDetail(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, True)

        If dtTransaction.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 21, "Queue Customer is not found.") 'ไม่พบ หมายเลขคิว นี้ในระบบ

            Return False
        End If

        Dim TransactionID As Integer = dtTransaction.Rows(0)("TransactionID")
        Dim ComputerID As Integer = dtTransaction.Rows(0)("ComputerID")

        Dim dToday As Date = clsUtilData.POSCurrentDate
        ' The check-in time comes from the database server and is formatted for MySQL.
        Dim curDate As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' The table status is read with the terminal's shop ID from clsUtilData, not the shopID
        ' parameter.
        Dim _tableStatus As TableStatus = POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)

        Select Case _tableStatus
            Case TableStatus.Free, TableStatus.Reserve
                'ถ้าเป็นการสร้าง Transaction ใหม่ขึ้นมา ให้เพิ่ม Transaction เข้าไปก่อน
                If (TransactionID = 0 And ComputerID = 0) Then
                    If QueueCustomerModule.QueueCustomer_AddNewTransaction(clsVariable, dtTransaction, saleMode, TransactionID, ComputerID, resultText) = False Then
                        Return False
                    End If
                End If

                ' The lock is taken before the table status, table number and order link are
                ' written. Finally always releases it. An exception inside returns False with its
                ' text, before check-in.
                POSTransactionSQL.LockTableForOpenEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                Try
                    'เพิ่ม order transaciton ลงใน table order ที่ user เลือกไว้ โดยทำการเพิ่ม table status ลงก่อน
                    POSTransactionSQL.UpdateTableStatusWhenCreateNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSComputerID)
                    ' Links the transaction to the chosen table number. The status update before
                    ' it has already marked the table as taken by this computer.
                    POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, TransactionID, ComputerID, tableID, 0)
                    ' Also writes the table ID onto the order transaction itself, so both sides of
                    ' the link agree.
                    POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, TransactionID, ComputerID, tableID)

                Catch ex As Exception
                    resultText = ex.ToString

                    Return False
                Finally
                    POSDBSQLFront.POSUtilSQL.UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                End Try

                ' Check-in runs only after all three table writes succeed and the lock is
                ' released. A failed table write leaves the queue unchecked.
                QueueCustomerSQL.CheckInQueueCustomer(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, curDate)

                ' Reloads the transaction so that transDetail holds the table link and the current
                ' orders before any kitchen submit.
                If RefreshTransactionDetail(TransactionID, ComputerID, transDetail, resultText) = False Then
                    Return False
                End If

                ' Orders are sent to the kitchen only for interface values 1 and 3, only when the
                ' computer's PrintToKitchen property is 1, and only if orders exist. The result of
                ' the submit does not stop the move.
                Select Case clsUtilData.POSCurrentInterface
                    Case 1, 3
                        If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                            'พิมพ์ order ที่ยังไม่ได้ส่ง ลงครัว เพื่อเป็นการ submit order
                            If transDetail.OrderList.Count > 0 Then
                                TransactionModule.SubmitAndPrintOrder(clsVariable, True, transDetail, resultText)
                            End If
                        End If
                End Select

                ' Clears the current-access computer recorded for the table, so the table is not
                ' left held by this terminal.
                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, 0, False)

                ' The reference-number print runs only when the feature is set to Yes. Any text it
                ' leaves in resultText is overwritten just below.
                If clsUtilData.POSCreateReferenceNoForTransaction = YesNoStatus.Yes Then
                    PrintTransactionReferenceNo(transDetail.TransactionID, transDetail.ComputerID, resultText)
                End If

                resultText = ""

                Return True

            Case Else
                ' Any table status other than Free or Reserve is rejected, and nothing has been
                ' written at this point.
                resultText = POSLanguageFunction.GetLanguageText(1, 44, "โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้") 'โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้

                Return False
        End Select
    End Function
    ''' <summary>
    ''' Removes every order from the given transaction. It passes False to the delete, whereas
    ''' CancelQueue passes True.
    ''' </summary>
    Public Function QueueCustomer_ClearAllOrder(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(False, transDetail, resultText)
    End Function
    ''' <summary>
    ''' Cancels a queue entry. Any linked transaction has its orders deleted first, and then the
    ''' queue status is set to Cancel with the server time. A queue with no transaction only gets
    ''' the status change.
    ''' </summary>
    Public Function QueueCustomer_CancelQueue(ByVal queueID As Integer, ByVal shopID As Integer, ByRef resultText As String) As Boolean
        Dim transDetail As New Data_TransactionDetail

        Dim dtTransaction As DataTable = QueueCustomerSQL.GetQueueCustomerDetail(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, True)

        If dtTransaction.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 21, "Queue Customer is not found.") 'ไม่พบ หมายเลขคิว นี้ในระบบ

            Return False
        End If

        Dim TransactionID As Integer = dtTransaction.Rows(0)("TransactionID")
        Dim ComputerID As Integer = dtTransaction.Rows(0)("ComputerID")

        ' Both keys must be non-zero for the orders to be deleted. Otherwise the method goes
        ' straight to the status update.
        If TransactionID <> 0 And ComputerID <> 0 Then
            If RefreshTransactionDetail(TransactionID, ComputerID, transDetail, resultText) = False Then
                Return False
            End If

            ' If the order delete fails, False is returned and the queue status is left unchanged.
            If clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, transDetail, resultText) = False Then
                Return False
            End If
        End If

        Dim curDate As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        QueueCustomerSQL.UpdateQueueCustomerStatus(clsVariable.POSDBUtil, clsVariable.POSConn, queueID, shopID, QueueStatus.Cancel, curDate)

        resultText = ""

        Return True
    End Function
#End Region

#Region "POSKitchenDisplaySystem(KDS)"
    ''' <summary>
    ''' Sends a transaction to the kitchen without payment by marking the current order as held,
    ''' stamped with the server time. It needs the KDS feature to be enabled. The bill-detail print
    ''' is optional, and a failed print stops the method before the hold.
    ''' </summary>
    Public Function KDS_SubmitAndHoldTransaction(ByRef transDetail As Data_TransactionDetail, ByVal isPrintBillDetail As Boolean, ByRef resultText As String) As Boolean
        If clsUtilData.POSHasKDSSystem = False Then
            resultText = POSLanguageFunction.GetLanguageText(1, 22, "ระบบไม่มี Kitchen Display System โปรแกรมไม่อนุญาตให้ใช้งาน function นี้ได้")

            Return False
        End If

        If isPrintBillDetail = True Then
            Dim printOrderList As New List(Of PrintReceiptOrder_Data)
            Dim printOrderCount As Integer = 0

            ' The print-order list and count that this call fills are not used afterwards.
            If TransactionModule.PrintBillDetailProcess(clsVariable, transDetail, True, New Data_POSAuthorize, PrintBillFrom.Front, False, False, printOrderList, printOrderCount, resultText) = False Then
                Return False
            End If
        End If

        Dim curDate As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        POSTransactionSQL.SetStatusHoldCurrentOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, curDate)

        resultText = ""

        Return True
    End Function
    ''' <summary>
    ''' Pays a KDS transaction in full from a member's prepaid balance. The steps run in order: a
    ''' staff permission check, saving the member ID, an empty-bill check, a check-bill
    ''' authorization, a summary refresh, the prepaid payment, FinalizeBill, and finally a KDS
    ''' record inside its own database transaction. The previous and current prepaid balances are
    ''' returned through the ByRef arguments.
    ''' </summary>
    Public Function KDS_SubmitAndPayTransactionWithPrepaid(ByVal memberID As Integer, ByVal isPrintReceipt As Boolean, ByRef prepaidPreviousAmount As Decimal, ByRef prepaidCurrentAmount As Decimal, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If clsUtilData.POSHasKDSSystem = False Then
            resultText = POSLanguageFunction.GetLanguageText(1, 22, "ระบบไม่มี Kitchen Display System โปรแกรมไม่อนุญาตให้ใช้งาน function นี้ได้")

            Return False
        End If

        Dim staffID As Integer = clsUtilData.POSStaffData.iStaffID
        'ตรวจสอบก่อนว่าในขั้นตอน Delete or update order ต่าง ๆ ที่ผ่านมา staff ที่ login เข้าระบบจะสามารถทำการ ชำระ bill ได้หรือไม่
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.SubmitAndPayPrepaid, staffID, resultText) = False Then
            Return False
        End If

        'บันทึก member ID
        POSTransactionSQL.UpdateMemberIDInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, memberID)
        transDetail.TransactionDiscountDetail.MemberDiscountID = memberID

        ' A bill with a zero subtotal and zero product amount returns False with an empty
        ' resultText. Callers cannot tell this case apart from other failures by the text.
        If transDetail.TransactionSummary.fSubTotalPrice = 0 And _
            transDetail.TransactionSummary.fTotalProductAmount = 0 Then

            resultText = ""

            Return False
        End If

        'ถ้าเป็นพนักงานมาจาก back office ต้องผ่านการ authorise ก่อน จึงจะ user confirm การเรียกเก็บ bill ได้ (ยกเว้น แตสตาฟที่ login ด้วยรหัสชตอร์เท่านั้น)
        If TransactionModule.IsTransactionCanCheckBill(clsVariable, ManageOrderOperation.CheckPrintBill, transDetail, resultText) = False Then
            Return False
        End If

        ' The discount and summary are recalculated after the member ID is set, so the member's
        ' discount is included before the prepaid amount is charged.
        clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)

        Dim paymentDetail As New List(Of PaymentDetail_Data)
        ' Deducts the bill from the member's prepaid balance. It fills paymentDetail, which
        ' FinalizeBill uses next.
        If clsVariable.clsPayment.PayByPreapaidTransaction(transDetail, memberID, True, prepaidPreviousAmount, prepaidCurrentAmount, paymentDetail, resultText) = False Then
            Return False
        End If

        Dim payResult As New Data_PaymentResult

        ' POSComputerID is passed in two positions, along with the current session ID. The receipt
        ' is printed only when isPrintReceipt is True.
        If TransactionModule.FinalizeBill(clsVariable, transDetail, paymentDetail, staffID, isPrintReceipt, YesNoStatus.No, False, clsUtilData.POSComputerID, clsUtilData.POSCurrentSessionID, clsUtilData.POSComputerID, payResult, resultText) = False Then
            Return False
        End If

        ' The payment is marked complete before the KDS insert. If that insert fails, False is
        ' returned even though the bill is already finalized.
        transDetail.IsPaymentComplete = True

        '*********KDS part**********
        Dim sqldb As MySqlTransaction

        ' A serializable transaction that wraps only the KDS detail insert.
        sqldb = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

        Dim curDate As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Try
            KDSSQL.InsertNewKDSDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqldb, transDetail.TransactionID, transDetail.ComputerID, clsUtilData.POSStaffData.iStaffID, curDate)

            sqldb.Commit()

        Catch ex As Exception
            resultText = ex.ToString

            ' The rollback undoes only the KDS insert. The payment finalized above is outside this
            ' transaction and stays in place.
            sqldb.Rollback()

            Return False
        End Try
        'end***KDS part***

        resultText = ""

        Return True
    End Function
    ''' <summary>
    ''' Builds the list of KDS transactions for a shop and sale date whose order status is Active,
    ''' Void or Pickup. The KDS rows are read first, and then the order lines of all of them are
    ''' loaded in one call. KDSSystemModule merges the two into KDStransList.
    ''' </summary>
    Public Function KDS_GetTransactionList(ByRef KDStransList As List(Of Data_KDSTransactionDetail), ByVal shopID As Integer, ByVal saleDate As Date, ByRef resultText As String) As Boolean
        ' A comma-separated status list for the SQL filter. The separators differ in spacing, but
        ' both forms are valid in a list.
        Dim strOrderStatus As String = OrderStatus.Active & ", " & OrderStatus.Void & "," & OrderStatus.Pickup
        Dim curDate As String = FormatDateForMySQL(saleDate)

        Try
            Dim dtKDStransaction As DataTable

            Dim dtForProductList As DataTable

            dtKDStransaction = KDSSQL.GetKDSTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, shopID, curDate, strOrderStatus)

            Dim TransID() As Integer = {}
            Dim ComID() As Integer = {}

            ' Grows both arrays by one per row, keeping them parallel. For example, three KDS rows
            ' give arrays of length 3, where TransID(i) and ComID(i) belong to the same row i.
            For times As Integer = 0 To dtKDStransaction.Rows.Count - 1
                ReDim Preserve TransID(TransID.Length)
                TransID(TransID.Length - 1) = dtKDStransaction.Rows(times)("TransactionID")
                ReDim Preserve ComID(ComID.Length)
                ComID(ComID.Length - 1) = dtKDStransaction.Rows(times)("ComputerID")
            Next

            ' If the order details fail to load, the error text is returned and the list is not
            ' built.
            Try
                ' The product names are loaded in the current language and in the language set for
                ' the second screen, using the computer's product fields.
                dtForProductList = POSDBSQLFront.POSManageTransaction.GetGroupOfTransactionOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, TransID, ComID, clsUtilData.GetCurrentLangIDForProductName, clsUtilData.POSLangIDForProductNameIn2dScreen, clsUtilData.dtProductField, clsUtilData.POSComputerID)

            Catch ex As Exception
                resultText = ex.ToString

                Return False
            End Try

            ' A merge failure passes its own resultText through unchanged.
            If KDSSystemModule.KDS_InsertDataIntoTransactionList(clsVariable, dtKDStransaction, dtForProductList, KDStransList, resultText) = False Then
                Return False
            End If

        Catch ex As Exception
            resultText = ex.ToString

            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Finishing a KDS transaction moves it to the Void order status.
    ''' </summary>
    Public Function KDS_FinishTransaction(ByRef KDSTransDetail As Data_KDSTransactionDetail, ByRef resultText As String) As Boolean
        Return KDSSystemModule.KDS_ChangeKDSStatusProcess(clsVariable, OrderStatus.Void, KDSTransDetail, resultText)
    End Function
    ''' <summary>
    ''' Picking up moves the KDS transaction to the Pickup order status.
    ''' </summary>
    Public Function KDS_PickupTransaction(ByRef KDSTransDetail As Data_KDSTransactionDetail, ByRef resultText As String) As Boolean
        Return KDSSystemModule.KDS_ChangeKDSStatusProcess(clsVariable, OrderStatus.Pickup, KDSTransDetail, resultText)
    End Function
    ''' <summary>
    ''' Cancelling moves the KDS transaction to the Cancel status. Cancel is not among the statuses
    ''' KDS_GetTransactionList shows.
    ''' </summary>
    Public Function KDS_CancelTransaction(ByRef KDSTransDetail As Data_KDSTransactionDetail, ByRef resultText As String) As Boolean
        Return KDSSystemModule.KDS_ChangeKDSStatusProcess(clsVariable, OrderStatus.Cancel, KDSTransDetail, resultText)
    End Function
    ''' <summary>
    ''' Creates a KDS transaction with a new queue number and adds the orders from dtOrder. When
    ''' refreshFrontUtil is True, the shared clsUtilData settings are first reloaded for comID and
    ''' shopID with staff type 2, and a fresh order manager replaces clsVariable.clsManageOrder. On
    ''' success, transDetail is a new object loaded from the database.
    ''' </summary>
    Private Function KDS_AddNewTransactionAndOrder(ByVal refreshFrontUtil As Boolean, ByVal shopID As Integer, ByVal comID As Integer, ByVal memberCode As String, ByVal noOfCustomer As Integer, ByVal saleMode As Integer, ByVal dtOrder As DataTable, ByRef queueNo As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If refreshFrontUtil = True Then
            Dim staffType As Integer = 2

            clsUtilData.SetPOSMainProperty(clsVariable.POSDBUtil, clsVariable.POSConn)
            clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(clsVariable.POSDBUtil, clsVariable.POSConn, comID, staffType)
            clsUtilData.SetShopPropertyAndOperateTimeVAT(clsVariable.POSDBUtil, clsVariable.POSConn, shopID, comID)
            clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffType)
            Dim serverDate As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' The operating day is worked out from the server time and the shop's open and close
            ' times, not the calendar date.
            clsUtilData.POSCurrentDate = GetOperateDay(serverDate, clsUtilData.POSShopOpenTime, clsUtilData.POSShopCloseTime)
            ' Turns off kitchen printing in the shared settings. Later code that checks
            ' PrintToKitchen, such as seating a queue at a table, will skip the kitchen submit.
            clsUtilData.POSComputerProperty("PrintToKitchen") = 0

            clsVariable.clsManageOrder = New POSManageOrderModule.POSManageOrderModule(clsVariable.POSDBUtil, clsVariable.POSConn, False)
        End If

        ' The KDS check comes after the refresh, so it uses the settings just reloaded.
        If clsUtilData.POSHasKDSSystem = False Then
            resultText = POSLanguageFunction.GetLanguageText(1, 22, "ระบบไม่มี Kitchen Display System โปรแกรมไม่อนุญาตให้ใช้งาน function นี้ได้")
            Return False
        End If

        Dim curDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)
        ' The queue number is obtained for the operating day and sale mode before the transaction
        ' exists, and is then passed into its creation.
        queueNo = POSDBSQLFront.POSManageTransaction.GetAndUpdateQueueNumberForFastFood(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, curDate, saleMode, 1, 0, False)

        Dim transactionID As Integer
        Dim computerID As Integer

        If KDSSystemModule.KDS_AddNewTransaction(clsVariable, memberCode, queueNo, noOfCustomer, saleMode, transactionID, computerID, resultText) = False Then
            ' The stage name is put in front of the module's own message, so the caller can see
            ' which step failed.
            resultText = "Error At KDS_AddNewTranaction" & vbLf & resultText
            Return False
        End If

        ' Replaces whatever transDetail the caller passed in.
        transDetail = New Data_TransactionDetail

        If RefreshTransactionDetail(transactionID, computerID, transDetail, resultText) = False Then
            Return False
        End If

        ' An empty dtOrder leaves a transaction with no orders and still returns True.
        If dtOrder.Rows.Count > 0 Then
            If KDSSystemModule.KDS_AddOrderFromDataTable(clsVariable, dtOrder, transDetail, resultText) = False Then
                resultText = "Error At KDS_AddOrderFromDataTable" & vbLf & resultText
                Return False
            End If
        End If

        resultText = ""

        Return True
    End Function
    ''' <summary>
    ''' This overload uses the FastFood sale mode.
    ''' </summary>
    Public Function KDSForWebService_AddTransactionAndOrder(ByVal shopID As Integer, ByVal comID As Integer, ByVal memberCode As String, ByVal noOfCustomer As Integer, ByVal dtOrder As DataTable, ByRef kdsDetail As Data_KDSDetailForWebService, ByRef resultText As String) As Boolean
        Return KDSForWebService_AddTransactionAndOrder(shopID, comID, memberCode, noOfCustomer, EnumSaleMode.FastFood, dtOrder, kdsDetail, resultText)
    End Function
    ''' <summary>
    ''' Web-service entry for creating a KDS order. A HoldBill sale mode, or a transaction without a
    ''' member, is held for the kitchen unpaid. A transaction with a member is paid from the prepaid
    ''' balance, with no receipt printed. The result is copied into kdsDetail.
    ''' </summary>
    Public Function KDSForWebService_AddTransactionAndOrder(ByVal shopID As Integer, ByVal comID As Integer, ByVal memberCode As String, ByVal noOfCustomer As Integer, ByVal saleMode As Integer, ByVal dtOrder As DataTable, ByRef kdsDetail As Data_KDSDetailForWebService, ByRef resultText As String) As Boolean
        Dim transDetail As New Data_TransactionDetail
        Dim queueNo As Integer

        If KDS_AddNewTransactionAndOrder(True, shopID, comID, memberCode, noOfCustomer, saleMode, dtOrder, queueNo, transDetail, resultText) = False Then
            Return False
        End If

        Dim prepaidPreviousAmount As Decimal = 0
        Dim prepaidCurrentAmount As Decimal = 0

        Select Case saleMode
            Case EnumSaleMode.HoldBill
                If KDS_SubmitAndHoldTransaction(transDetail, False, resultText) = False Then
                    Return False
                End If

            Case Else
                ' A member ID of 0 means no member is attached, so there is no prepaid balance to
                ' charge.
                If transDetail.CustomerDetail.iMemberID = 0 Then
                    If KDS_SubmitAndHoldTransaction(transDetail, False, resultText) = False Then 'แจ้งครัว แต่ยังไม่เก็บตังค์
                        Return False
                    End If

                Else
                    If KDS_SubmitAndPayTransactionWithPrepaid(transDetail.CustomerDetail.iMemberID, False, prepaidPreviousAmount, prepaidCurrentAmount, transDetail, resultText) = False Then
                        Return False
                    End If
                End If
        End Select

        kdsDetail = New Data_KDSDetailForWebService

        kdsDetail.TransactionID = transDetail.TransactionID
        kdsDetail.ComputerID = transDetail.ComputerID
        kdsDetail.SaleDate = transDetail.SaleDate
        kdsDetail.ShopID = clsUtilData.POSShopID
        kdsDetail.QueueNo = queueNo
        kdsDetail.ReferenceNo = transDetail.ReferenceNo
        kdsDetail.MemberID = transDetail.CustomerDetail.iMemberID
        ' The member names stay empty unless a member ID is set and its row is found.
        kdsDetail.MemberFirstName = ""
        kdsDetail.MemberLastName = ""

        If kdsDetail.MemberID > 0 Then
            Dim dtMember As DataTable = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, kdsDetail.MemberID)

            If dtMember.Rows.Count > 0 Then
                kdsDetail.MemberFirstName = dtMember.Rows(0)("MemberFirstName")
                kdsDetail.MemberLastName = dtMember.Rows(0)("MemberLastName")
            End If
        End If


        ' Both balances stay 0 when the hold path was taken, because only the prepaid payment
        ' fills them.
        kdsDetail.PreviousPrepaidAmount = prepaidPreviousAmount
        kdsDetail.CurrentPrepaidAmount = prepaidCurrentAmount

        resultText = ""

        Return True
    End Function
#End Region

    ''' <summary>
    ''' Each report Sub builds a new POSDisplayFrontReport from the current connection and logged-in
    ''' staff, so no report object is kept between calls.
    ''' </summary>
    Public Sub DisplayFrontReport()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayFrontReportForm()
    End Sub
    Public Sub Report_HistoryOfOrder()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayHistoryOfOrderReport()
    End Sub
    Public Sub Report_PrintBillDetail()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayPrintBillDetailReport()
    End Sub
    Public Sub Report_FrontStock()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayFrontStockReport()
    End Sub
    Public Sub Report_TelralixFrontStock()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayTelralixFrontStockReport()
    End Sub
    Public Sub Report_CompleteSession()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayCompleteSession()
    End Sub
    Public Sub Report_AllSessionInOneDay()
        Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

        clsReport.DisplayAllSessionInOneDay()
    End Sub

End Class
