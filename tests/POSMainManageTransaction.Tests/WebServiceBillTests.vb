''' <summary>The web service's bill calls (refresh, discounts, table barcode, order process lists, bill printing, payment), through the class as the web service creates it.</summary>
Public Class WebServiceBillTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh database for each test, released in Dispose.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction
    ''' <summary>
    ''' Collects the lines logged during a test. Tests search it for the calls made into the
    ''' discount engine and into receipt printing.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()
    ''' <summary>
    ''' Filled by the calls under test, together with tableInfo, and reused across the calls within
    ''' one test.
    ''' </summary>
    Private detail As New Data_TransactionDetail
    Private tableInfo As New Data_TableDetail
    ''' <summary>
    ''' Starts at -5 so that an assert of 0 proves the call wrote it.
    ''' </summary>
    Private resultID As Integer = -5
    Private resultText As String = ""

    Public Sub New()
        ' Sets PrintBillDetail 1 on every computer and loads it into the front state before the
        ' manager is built.
        db.Execute("Update ComputerName Set PrintBillDetail = 1")
        db.LoadFrontState()
        ' Built directly from the database utility, the connection and True, as the web service
        ' creates it, rather than through NewManager.
        manager = New Global.POSMainManageTransaction.POSMainManageTransaction(db.DbUtil, db.Conn, True)
    End Sub

    <Fact>
    Public Sub WebService_RefreshTransactionDetail_ByTableAndByBillReadsTheBillAndItsTable()
        Dim bill As Data_TransactionDetail = BillOfTable5()
        ' Computer 2 holds table 5 before the table is read.
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 5")

        Assert.True(manager.WebService_RefreshTransactionDetail(5, detail, tableInfo, resultID, resultText), resultText)
        ' 0 means success, and both of the bill's orders are read.
        Assert.Equal({0, 2}, {resultID, detail.OrderList.Count})
        Assert.Equal(bill.TransactionID, detail.TransactionID)
        Assert.Equal(5, tableInfo.iTableID)
        ' A table in use on another computer is read, with that computer named as its lock.
        Assert.Equal("POS 2", tableInfo.szUserLockName)

        ' The second overload finds the same bill by transaction and computer ID: 2 x 25 + 1 x 30
        ' = 80.
        Assert.True(manager.WebService_RefreshTransactionDetail(bill.TransactionID, bill.ComputerID, detail, tableInfo, resultID, resultText), resultText)
        Assert.Equal(80D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub WebService_RefreshTransactionDetail_ReportsATableOrBillWithoutTransaction()
        db.AddTable(6)
        ' Table 6 exists but has no bill, which gives result 1.
        Assert.False(manager.WebService_RefreshTransactionDetail(6, detail, tableInfo, resultID, resultText))
        Assert.Equal({"1", "Transaction Not Found For This Table."}, {resultID.ToString(), resultText})
        ' An unknown transaction also gives result 1, with a shorter message.
        Assert.False(manager.WebService_CalculateTransactionCurrentDiscount(99, 1, detail, tableInfo, resultID, resultText))
        Assert.Equal({"1", "Transaction Not Found."}, {resultID.ToString(), resultText})
    End Sub

    <Fact>
    Public Sub WebService_CalculateTransactionCurrentDiscount_RecalculatesTheBill()
        Dim bill As Data_TransactionDetail = BillOfTable5()
        ' Price-calculation rows: order 7 is not on the bill, order 1 matches its amount of 2, and
        ' order 2 has 5 where the bill has 1.
        db.Execute("Insert Into OrderDetailPriceCalculateTemp(OrderID, TransactionID, ComputerID, FoodAmount) Values(7, @p0, @p1, 1), (1, @p0, @p1, 2), (2, @p0, @p1, 5)", bill.TransactionID, bill.ComputerID)

        ' This overload takes the table ID.
        Assert.True(manager.WebService_CalculateTransactionCurrentDiscount(5, detail, tableInfo, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal(80D, detail.TransactionSummary.fSubTotalPrice)
        ' The price-calculation rows of orders no longer on the bill, or of another amount, are removed.
        Assert.Equal({"1"}, db.Query("Select OrderID From OrderDetailPriceCalculateTemp").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub WebService_AppliedPromotionToTransaction_HandsThePromotionsToTheEngine()
        Dim bill As Data_TransactionDetail = BillOfTable5()

        ' Promotions 3 and 4, with codes A and B, are handed to the discount engine, and the log
        ' shows them joined as "PromotionID=3,4".
        Assert.True(manager.WebService_AppliedPromotionToTransaction(bill.TransactionID, bill.ComputerID, {3, 4}, {"A", "B"}, True, detail, tableInfo, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal(5, tableInfo.iTableID)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("AppliedDiscountForTransactionSummaryForWebService") AndAlso l.Contains("PromotionID=3,4"))
        ' For an unknown transaction this call reports 99, not the 1 used by the refresh and
        ' discount calls.
        Assert.False(manager.WebService_AppliedPromotionToTransaction(99, 1, {3}, {""}, False, detail, tableInfo, resultID, resultText))
        Assert.Equal(99, resultID)
    End Sub

    <Fact>
    Public Sub WebService_GetDiscountButtonList_ListsTheEnginesButtons()
        Dim bill As Data_TransactionDetail = BillOfTable5()
        Dim buttons As List(Of Data_DiscountButtonForMobilePOS) = Nothing

        ' The engine returns no buttons here, so the list is set but empty.
        Assert.True(manager.WebService_GetDiscountButtonList(bill.TransactionID, bill.ComputerID, buttons, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Empty(buttons)
    End Sub

    <Fact>
    Public Sub WebService_GetTableBarCodeAndTransactionOrderDetail_KeepsTheBarcodesOrdersAndCountsThoseWaiting()
        Dim bill As Data_TransactionDetail = BarcodeBill()
        Dim barcodeDetail As Data_TableBarCodeAndTransactionOrderDetail = Nothing

        Assert.True(manager.WebService_GetTableBarCodeAndTransactionOrderDetail("QR5", barcodeDetail, resultID, resultText), resultText)

        ' Barcode 3 maps to table 5 and its bill, with the limit of 10 orders set in BarcodeBill.
        Assert.Equal({0, 3, 5, bill.TransactionID, 10}, {resultID, barcodeDetail.iTableBarCodeID, barcodeDetail.iTableID, barcodeDetail.iTransactionID, barcodeDetail.iMaximumNoOfProcessOrder})
        ' Only the two orders on the barcode's seat 3 are listed, because order 3 has no seat.
        Assert.Equal(2, barcodeDetail.OrderAndProcessList.Count)
        ' Order 1, with amount 2, is the seat's only order without a process row.
        Assert.Equal(2D, barcodeDetail.NumberProcessForOrderList.Single().fNoProcessAmount)
    End Sub

    <Fact>
    Public Sub WebService_GetTableBarCodeAndTransactionOrderDetail_RefusesAnUnknownBarcodeAndATableWithoutBill()
        db.AddTable(6)
        db.Execute("Insert Into TableBarCodeForOrderMapping(TableBarCodeID, TableBarCode, TableID) Values(4, 'QR6', 6)")
        Dim barcodeDetail As Data_TableBarCodeAndTransactionOrderDetail = Nothing

        ' An unknown barcode gives result 2 and a table ID of -1.
        Assert.False(manager.WebService_GetTableBarCodeAndTransactionOrderDetail("NOPE", barcodeDetail, resultID, resultText))
        Assert.Equal({"2", "Table is not found for this barcode.", "-1"}, {resultID.ToString(), resultText, barcodeDetail.iTableID.ToString()})

        ' This barcode resolves to table 6, which has no bill, giving result 1 and a transaction
        ' ID of -1.
        Assert.False(manager.WebService_GetTableBarCodeAndTransactionOrderDetail("QR6", barcodeDetail, resultID, resultText))
        Assert.Equal({"1", "Transaction Not Found For This Table.", "-1"}, {resultID.ToString(), resultText, barcodeDetail.iTransactionID.ToString()})
    End Sub

    <Fact>
    Public Sub WebService_GetCurrentNoOfProcessOrderFromTableBarCodeID_CountsTheBarcodesOrdersNotProcessed()
        Dim bill As Data_TransactionDetail = BarcodeBill()

        ' The same 2 as the waiting count from the barcode detail call.
        Assert.Equal(2, manager.WebService_GetCurrentNoOfProcessOrderFromTableBarCodeID(bill.TransactionID, bill.ComputerID, 3))
    End Sub

    <Fact>
    Public Sub WebService_GetLastTransactionOrderAndProcessListFromTableID_ListsTheTablesLastBill()
        BarcodeBill()
        Dim list As List(Of Data_OrderAndProcessDetail) = Nothing

        ' All three orders of table 5's last bill, in order. Order 1 has amount 2, seat 3 and is
        ' not processed. Order 2 has amount 1, seat 3 and status 1 from its process row. Order 3
        ' has amount 4 and no seat.
        Assert.True(manager.WebService_GetLastTransactionOrderAndProcessListFromTableID(5, False, list, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal({"10:2:3:0", "10:1:3:1", "10:4:0:0"}, list.Select(Function(o) String.Join(":", o.iProductID, CInt(o.fAmount), o.iSeatID, o.iProcessStatus)).ToArray())
    End Sub

    <Fact>
    Public Sub WebService_GetTransactionOrderAndProcessListFromTransactionID_ListsTheBillsOrders()
        Dim bill As Data_TransactionDetail = BarcodeBill()
        Dim list As List(Of Data_OrderAndProcessDetail) = Nothing

        ' Lists every order of the bill, not only the orders on the barcode's seat.
        Assert.True(manager.WebService_GetTransactionOrderAndProcessListFromTransactionID(bill.TransactionID, bill.ComputerID, list, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal(3, list.Count)
        ' The second entry, order 2, carries status 1 from its process row.
        Assert.Equal(1, list(1).iProcessStatus)
    End Sub

    <Fact>
    Public Sub WebService_CheckAuthorizeForPrintBillDetail_ChecksWithoutPrinting()
        ' POS_CheckBill is the permission that printing the bill is checked against.
        db.GrantPermission("POS_CheckBill")
        Dim bill As Data_TransactionDetail = BillOfTable5()

        ' Only the authorization is checked: the bill's print count stays 0 and nothing reaches
        ' receipt printing.
        Assert.True(manager.WebService_CheckAuthorizeForPrintBillDetail(bill, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal(0, CInt(db.Query("Select NoPrintBillDetail From OrderTransactionFront").Rows(0)(0)))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("POSReceipt.PrintBillDetail"))
    End Sub

    <Fact>
    Public Sub WebService_PrintBillDetail_PrintsAndRecordsTheBill()
        db.GrantPermission("POS_CheckBill")
        Dim bill As Data_TransactionDetail = BillOfTable5()

        ' Printing raises NoPrintBillDetail to 1 and goes through receipt printing.
        Assert.True(manager.WebService_PrintBillDetail(bill, New Data_POSAuthorize, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.Equal(1, CInt(db.Query("Select NoPrintBillDetail From OrderTransactionFront").Rows(0)(0)))
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReceipt.PrintBillDetail"))
    End Sub

    <Fact>
    Public Sub WebService_PrintBillDetail_OnAComputerThatAlwaysAsksRecordsTheStaffWithTheReasonSent()
        ' Computer whose every bill print needs authorization (PrintBillDetail 4): the web service's staff holds it and sends the reason.
        db.Execute("Update ComputerName Set PrintBillDetail = 4")
        ' Reloaded so that PrintBillDetail 4 applies to the manager.
        db.LoadFrontState()
        db.GrantPermission("POS_CheckBill")
        db.GrantPermission("Print_ReceiptMorethanOnce", 2)
        Dim bill As Data_TransactionDetail = BillOfTable5()

        ' The reason travels inside the Data_POSAuthorize, and the history row records the
        ' printing staff together with that reason.
        Assert.True(manager.WebService_PrintBillDetail(bill, New Data_POSAuthorize With {.ReasonText = "Guest asked", .AllReasonText = "Guest asked"}, resultID, resultText), resultText)

        Assert.Equal({FrontDatabase.StaffID.ToString(), "Guest asked"}, db.Query("Select PrintStaffID, PrintReason From HistoryOfPrintBillDetail").Rows(0).ItemArray.Select(Function(v) v.ToString()))
    End Sub

    <Fact>
    Public Sub WebService_PrintBillDetail_RefusesAStaffWithoutThePermissionAndABillWithoutOrders()
        Dim bill As Data_TransactionDetail = BillOfTable5()
        ' Without POS_CheckBill, the print is refused with 99.
        Assert.False(manager.WebService_PrintBillDetail(bill, New Data_POSAuthorize, resultID, resultText))
        Assert.Equal(99, resultID)
        Assert.StartsWith("Can not use this function : ", resultText)

        db.GrantPermission("POS_CheckBill")
        ' Deletes the orders, and the refresh below re-reads the bill as an object with no orders,
        ' whereas the earlier bill object still lists two.
        db.Execute("Delete From OrderDetailFront")
        Assert.True(manager.WebService_RefreshTransactionDetail(5, detail, tableInfo, resultID, resultText), resultText)
        ' Refused with 99 and its own message.
        Assert.False(manager.WebService_PrintBillDetail(detail, New Data_POSAuthorize, resultID, resultText))
        Assert.Equal({"99", "No Order For This Transaction"}, {resultID.ToString(), resultText})
    End Sub

    <Fact>
    Public Sub WebService_GetPrintBillDetailList_ReturnsTheListToPrint()
        db.GrantPermission("POS_CheckBill")
        Dim bill As Data_TransactionDetail = BillOfTable5()
        Dim list As List(Of PrintReceiptOrder_Data) = Nothing

        ' Returns the lines to print, from receipt printing, instead of printing them.
        Assert.True(manager.WebService_GetPrintBillDetailList(bill, New Data_POSAuthorize, list, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Assert.NotNull(list)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReceipt.RetreivePrintBillDetailList"))
    End Sub

    <Fact>
    Public Sub WebService_Payment_PaysTheBillFromTheTabletAndFreesTheTable()
        ' Cash and receipt data and an open session are set up before paying.
        db.AddCashAndReceipt()
        db.OpenSession()
        Dim bill As Data_TransactionDetail = BillOfTable5()
        ' The tablet (computer 2) pays through its cashier computer.
        db.Execute("Update ComputerName Set CashierComputerIDForiOrder = @p0 Where ComputerID = @p1", FrontDatabase.ComputerID, FrontDatabase.ComputerID + 1)

        Assert.True(manager.WebService_Payment(bill, FrontDatabase.ComputerID + 1, 1, "Tablet", 0, 0, 0, 0, "", "", resultID, resultText), resultText)

        ' The paid bill has moved to the real tables.
        Assert.Empty(db.Query("Select * From OrderTransactionFront").Rows)
        ' The paid bill has status 2 and receipt 1.
        Dim paid As DataRow = db.Query("Select TransactionStatusID, ReceiptID From OrderTransaction").Rows(0)
        Assert.Equal({2, 1}, {CInt(paid("TransactionStatusID")), CInt(paid("ReceiptID"))})
        ' One payment line of type 1 for the full 80, paid by "Tablet".
        Assert.Equal({"1:80.0000:Tablet"}, db.Query("Select Concat(PayTypeID, ':', PayPrice, ':', PaidBy) From PayDetail").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
        ' The table is no longer held by any computer.
        Assert.Equal(0, CInt(db.Query("Select CurrentAccessComputer From TableNo Where TableID = 5").Rows(0)(0)))
        ' The link records tablet 2 paying through cashier computer 1.
        Assert.Equal({2, 1}, {CInt(db.Query("Select TabletComputerID From PayDetailFromTabletLink").Rows(0)(0)), CInt(db.Query("Select CashierComputerID From PayDetailFromTabletLink").Rows(0)(0))})
    End Sub

    <Fact>
    Public Sub WebService_Payment_RefusesAnUnknownPayType()
        db.OpenSession()
        Dim bill As Data_TransactionDetail = BillOfTable5()

        ' Pay type 7 is not a known pay type, and no front payment row is written.
        Assert.False(manager.WebService_Payment(bill, FrontDatabase.ComputerID, 7, "", 0, 0, 0, 0, "", "", resultID, resultText))

        Assert.Equal("Payment Not Found", resultText)
        Assert.Equal(0, db.Query("Select * From PayDetailFront").Rows.Count)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>A bill for 2 guests on table 5 with two orders of product 10 sent to the kitchen (2 x 25 and 1 x 30).</summary>
    Private Function BillOfTable5() As Data_TransactionDetail
        ' Product 10 is inserted here because this class's constructor does not insert it.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
        ' Opens table 5's bill through the manager.
        Dim opened As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' Order 1 is 2 x 25 and order 2 is 1 x 30, so the subtotal is 80. OrderStatusID 1 marks
        ' both as sent.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 10, 2, 25, 25, 1, 1), (2, @p0, @p1, 10, 1, 30, 30, 1, 1)", opened.TransactionID, opened.ComputerID)
        ' There is no Where clause, since table 5's bill is the only front bill.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1")
        ' Re-read so that the returned bill includes the two orders.
        Return db.Refresh(manager, 5)
    End Function

    ''' <summary>Table 5 on barcode QR5 (ID 3, at most 10 orders waiting): two of its orders on the barcode's seat, the second already processed, and a third order of another seat.</summary>
    Private Function BarcodeBill() As Data_TransactionDetail
        Dim bill As Data_TransactionDetail = BillOfTable5()
        ' Barcode QR5, with ID 3, on table 5, allowing at most 10 orders in process.
        db.Execute("Insert Into TableBarCodeForOrderMapping(TableBarCodeID, TableBarCode, TableID, MaximumNoOfOrderInProcess) Values(3, 'QR5', 5, 10)")
        ' Puts both existing orders on seat 3, the barcode's seat.
        db.Execute("Update OrderDetailFront Set SeatID = 3")
        ' Order 3, with amount 4, is written after the seat update, so it keeps no seat.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, OrderStatusID, SaleMode) Values(3, @p0, @p1, 10, 4, 25, 1, 1)", bill.TransactionID, bill.ComputerID)
        ' Only order 2 gets a process row, with status 1.
        db.Execute("Insert Into OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, ShopID, TableID, ProcessStatus) Values(@p0, @p1, 2, 1, 5, 1)", bill.TransactionID, bill.ComputerID)
        Return bill
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposes the log first, then the database.
        standInLog.Dispose()
        db.Dispose()
    End Sub
End Class
