''' <summary>
''' Deposits (paid receipts kept for a later pickup): counts, lists and product summaries by pickup and deposit date,
''' detail, and the pickup sale made from a deposit. Deposit receipts are written straight into the real tables.
''' </summary>
Public Class DepositTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit constructs this class anew for each test, so every test gets its own FrontDatabase,
    ''' which Dispose releases when the test ends.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    ''' <summary>
    ''' Seeds what every deposit test relies on: product 1 is the cake the deposits hold, and
    ''' product 2 is the product that DepositToProductID names. DocumentType 8 with header 'DP'
    ''' matches the DocType 8 that AddDeposit writes, which is why the detail test expects a receipt
    ''' number starting with "DP".
    ''' </summary>
    Public Sub New()
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate, Deleted) Values(1, 'C01', 'Cake', 1, 0), (2, 'DP1', 'Deposit paid', 1, 0)")
        ' DepositSaleMode_ConfigSetting is shared state on clsUtilData, so Dispose sets this back
        ' to 0 and it does not carry over into other tests. A pickup bill uses this product for
        ' its minus line, for example -100 for a 100 deposit.
        clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID = 2
        db.Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 1, 0, 'DP')")
    End Sub

    ''' <summary>A paid deposit receipt (transID, computer 1) with one line of 2 cakes, picked up daysAhead days after today.</summary>
    Private Sub AddDeposit(ByVal transID As Integer, ByVal daysAhead As Integer, ByVal status As Integer)
        ' The deposit receipt goes straight into the real OrderTransaction table with status 2,
        ' today's sale date and ReceiptID equal to transID, as if it had already been paid and
        ' moved.
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, TransactionStatusID, " &
                   "SaleDate, PaidStaffID, MemberDiscountID, NoCustomer) Values(@p0, 1, 1, 8, Year(CurDate()), Month(CurDate()), @p0, 2, CurDate(), 1, 0, 1)", transID)
        ' DepositPrice is always 100 and both the deposit date and the pickup base are today. For
        ' example, daysAhead 3 gives a pickup date three days from today, and status is written
        ' unchanged as DepositStatus.
        db.Execute("Insert Into DepositTransaction(TransactionID, ComputerID, ShopID, DepositDate, PickupDate, DepositStatus, DepositPrice, TransactionName, TransactionNote) " &
                   "Values(@p0, 1, 1, CurDate(), CurDate() + Interval @p1 Day, @p2, 100, 'Birthday', 'No nuts')", transID, daysAhead, status)
        ' The delivery row gives the detail call its customer address, which the detail test reads
        ' back as szCustomerAddress1.
        db.Execute("Insert Into OrderTransactionDeliveryDetail(TransactionID, ComputerID, DeliveryAddress1) Values(@p0, 1, '1 Main Rd')", transID)
        ' Every deposit carries the same single line: product 1, amount 2, unit price 250, total
        ' 500. The pickup bill copies Amount and Price from this row.
        db.Execute("Insert Into DepositOrderDetail(DepositOrderID, TransactionID, ComputerID, ProductID, Amount, Price, SalePrice, TotalPrice, TotalRetailPrice) " &
                   "Values(1, @p0, 1, 1, 2, 250, 500, 500, 500)", transID)
    End Sub

    <Fact>
    Public Sub CountsListsAndSummaries_ByPickupAndDepositDate()
        ' Deposit 10 is status 1 with pickup today, deposit 11 is status 1 with pickup in 3 days,
        ' and deposit 12 is status 4 with pickup today. All three are deposited today.
        AddDeposit(10, 0, 1)
        AddDeposit(11, 3, 1)
        AddDeposit(12, 0, 4)
        Dim manager = db.NewManager()
        Dim today As Date = clsUtilData.POSCurrentDate
        Dim list As New List(Of Data_DepositTransactionDetail)
        Dim products As New List(Of Data_DepositProductDetailByDate)
        ' Starting the text at "x" lets a test see whether a successful call resets it. The detail
        ' and create tests assert that it becomes "".
        Dim resultText As String = "x"

        ' Only deposit 10 counts here: 11 is picked up later and 12 has status 4, which the status
        ' filter "1" leaves out.
        Assert.Equal(1, manager.Deposit_GetNumberOfCurrentDepositByPickupDate(1, "1"))
        ' Every deposit was made today, so the deposit-date count is 2 for status "1". The
        ' comma-separated list "1, 4" also takes in 12, giving 3.
        Assert.Equal(2, manager.Deposit_GetNumberOfCurrentDepositByDepositDate(1, "1"))
        Assert.Equal(3, manager.Deposit_GetNumberOfCurrentDepositByDepositDate(1, "1, 4"))

        ' The window from today+1 to today+5 holds only deposit 11 (pickup at today+3). Deposit 10
        ' is picked up today, so it falls outside the window.
        Assert.True(manager.Deposit_ListDepositByPickupDate(1, "1", today.AddDays(1), today.AddDays(5), list, resultText), resultText)
        Assert.Equal({11}, list.Select(Function(d) d.iTransactionID))
        Assert.Equal("Birthday", list(0).szDepositName)
        Assert.Equal(today.AddDays(3), list(0).dPickUpDate)
        ' The same list held 11 from the previous call and now holds exactly 10 and 11, so each
        ' list call replaces the list's contents rather than appending to them.
        Assert.True(manager.Deposit_ListDepositByDepositDate(1, "1", today, today, list, resultText), resultText)
        Assert.Equal({10, 11}, list.Select(Function(d) d.iTransactionID))

        ' The summary gives one row per product per pickup date: C01 x2 today from deposit 10 and
        ' C01 x2 at today+3 from deposit 11. Deposit 12 is left out by status.
        Assert.True(manager.Deposit_ListSummaryDepositProductByPickupDate(1, "1", today, today.AddDays(5), products, resultText), resultText)
        Assert.Equal({"C01:2:" & today.ToShortDateString(), "C01:2:" & today.AddDays(3).ToShortDateString()},
                     products.Select(Function(p) p.szProductCode & ":" & CInt(p.fAmount) & ":" & p.dViewDate.ToShortDateString()))
        ' By deposit date, both status-1 deposits fall on today and merge into one row of 2 + 2 =
        ' 4. The row is flagged as not viewed by pickup date.
        Assert.True(manager.Deposit_ListSummaryDepositProductByDepositDate(1, "1", today, today, products, resultText), resultText)
        Assert.Equal({4}, products.Select(Function(p) CInt(p.fAmount)))
        Assert.False(products(0).bViewByPickupDate)
        ' Printing works from the summary rows just produced by the deposit-date call.
        Assert.True(manager.Deposit_PrintListDepositByProductToPrinter(products, resultText), resultText)
    End Sub

    <Fact>
    Public Sub GetDepositTransactionDetail_GivesTheDepositAndItsLines()
        ' The pickup is set two days ahead, so only the deposit's own data is under test here.
        AddDeposit(10, 2, 1)
        Dim detail As Data_DepositTransactionDetail = Nothing
        Dim lines As New List(Of Data_OrderDetail)
        Dim resultText As String = "x"

        ' This overload also fills the order lines. A later call uses the shorter overload without
        ' them.
        Assert.True(db.NewManager().Deposit_GetDepositTransactionDetail(10, 1, detail, lines, resultText), resultText)

        ' A successful call clears the "x" put in resultText.
        Assert.Equal("", resultText)
        ' 100 is the DepositPrice that AddDeposit always writes.
        Assert.Equal(100D, detail.fDepositPrice)
        Assert.Equal("No nuts", detail.szDepositNote)
        Assert.Equal("1 Main Rd", detail.CustomerAddressDetail.szCustomerAddress1)
        Assert.StartsWith("DP", detail.szReceiptNo)
        ' Each line is read back as name:amount:total, which is Cake:2:500 from the single
        ' DepositOrderDetail row.
        Assert.Equal({"Cake:2:500"}, lines.Select(Function(l) l.szProductName & ":" & CInt(l.fAmount) & ":" & CInt(l.fTotalPrice)))
        ' Deposit 99 does not exist, so the call returns False. The detail object that the earlier
        ' call filled is reset, and its TransactionID is 0 again.
        Assert.False(db.NewManager().Deposit_GetDepositTransactionDetail(99, 1, detail, resultText))
        Assert.Equal(0, detail.iTransactionID)
    End Sub

    <Fact>
    Public Sub CreateNewTransactionFromDeposit_OpensAPickupBillWithTheDepositLines()
        AddDeposit(10, 0, 1)
        Dim trans As Data_TransactionDetail = Nothing
        Dim resultText As String = "x"

        ' The call opens a new front bill for deposit 10 on computer 1 and returns it in trans.
        Assert.True(db.NewManager().Deposit_CreateNewTransactionFromDeposit(10, 1, 1, trans, resultText), resultText)

        Assert.Equal("", resultText)
        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront").Rows(0)
        ' The front bill points back to the deposit through FromDepositTransactionID and
        ' FromDepositComputerID, and opens with status 1.
        Assert.Equal({trans.TransactionID, 10, 1, 1}, {CInt(bill("TransactionID")), CInt(bill("FromDepositTransactionID")), CInt(bill("FromDepositComputerID")), CInt(bill("TransactionStatusID"))})
        Assert.Equal("Birthday", bill("TransactionName"))
        ' The goods come first (product 1, 2 at 250 from DepositOrderDetail). After them comes one
        ' line of product 2 at minus the deposit price, -100, so the paid deposit is taken off the
        ' pickup bill.
        Assert.Equal({"1:2:250", "2:1:-100"}, db.Query("Select ProductID, Amount, Price From OrderDetailFront Order By OrderDetailID").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0)) & ":" & CInt(r(1)) & ":" & CInt(r(2))))
    End Sub

    <Fact>
    Public Sub PayingABillInTheDepositSaleMode_KeepsItsGoodsAsADepositToPickUp()
        ' Product 3 is the one DepositProductID will name. It is added here only, because the
        ' other tests do not pay in deposit mode.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate, Deleted) Values(3, 'DP0', 'Deposit', 1, 0)")
        db.Execute("Insert Into PayType(PayTypeID, PayTypeName, IsStockOnly) Values(1, 'Cash', 0)")
        Dim manager = db.NewManager()
        Dim bill As New Data_TransactionDetail
        Dim resultText As String = ""
        Dim paid As New Data_PaymentResult
        Dim payComplete As Boolean
        ' Sale mode 4 is the mode this test pays in as a deposit, and the bill's line below uses
        ' the same SaleMode.
        Assert.True(manager.FastFood_NewTransaction(1, "Birthday", 0, 4, bill, resultText), resultText)
        ' The goods line is written directly as 2 at 250, so the bill is worth 500.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 1, 2, 250, 250, 1, 4)", bill.TransactionID, bill.ComputerID)
        ' HasOrder is set by hand because the line was inserted without the manager.
        ' RefreshTransactionDetail then loads the bill with its line into bill before payment.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1")
        Assert.True(manager.RefreshTransactionDetail(bill.TransactionID, bill.ComputerID, bill, resultText), resultText)

        ' Paying fails while DepositProductID is still 0, and the message contains the text
        ' checked next. Nothing has been set up for this setting yet.
        Assert.False(manager.FastPayTransaction(bill, 500D, paid, payComplete, resultText))
        Assert.Contains("มัดจำ", resultText)

        clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID = 3
        ' With DepositProductID set to 3, the same payment of 500 goes through.
        Assert.True(manager.FastPayTransaction(bill, 500D, paid, payComplete, resultText), resultText)

        Dim deposit As DataRow = db.Query("Select * From DepositTransaction").Rows(0)
        ' The deposit reuses the bill's TransactionID, gets status 1, and takes its price from the
        ' 500 paid.
        Assert.Equal({bill.TransactionID, 1, 500}, {CInt(deposit("TransactionID")), CInt(deposit("DepositStatus")), CInt(deposit("DepositPrice"))})
        ' The goods line is copied into DepositOrderDetail unchanged, as 2 at 250.
        Assert.Equal({"1:2:250"}, db.Query("Select ProductID, Amount, Price From DepositOrderDetail").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0)) & ":" & CInt(r(1)) & ":" & CInt(r(2))))
        ' After payment, the only front line with OrderStatusID above 0 is product 3 at 500. The
        ' goods no longer count on this bill.
        Assert.Equal({"3:500"}, db.Query("Select ProductID, Price From OrderDetailFront Where OrderStatusID > 0").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0)) & ":" & CInt(r(1))))

        ' The paid bill is moved to the real tables, where AddDeposit's receipts also sit, and
        ' then picked up like any other deposit.
        Assert.True(manager.MoveCompleteTransaction(bill.TransactionID, bill.ComputerID, resultText), resultText)
        Dim pickup As Data_TransactionDetail = Nothing
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(bill.TransactionID, bill.ComputerID, 1, pickup, resultText), resultText)
        ' The pickup bill carries the goods plus product 2 at -500, matching the 500 that was
        ' deposited.
        Assert.Equal({"1:2:250", "2:1:-500"}, db.Query("Select ProductID, Amount, Price From OrderDetailFront Where TransactionID = @p0", pickup.TransactionID).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0)) & ":" & CInt(r(1)) & ":" & CInt(r(2))))
    End Sub

    <Fact>
    Public Sub CreateNewTransactionFromDeposit_RefusesAVoidedOrFinishedDepositAndReopensAPickedUpOne()
        ' Deposit 10 has status 4, the status that voiding writes (see the void test). Deposit 11
        ' has status 2, and deposit 12 is open with status 1.
        AddDeposit(10, 0, 4)
        AddDeposit(11, 0, 2)
        AddDeposit(12, 0, 1)
        Dim manager = db.NewManager()
        Dim trans As Data_TransactionDetail = Nothing
        Dim resultText As String = ""

        ' Status 4 is refused, with a message containing the text checked next.
        Assert.False(manager.Deposit_CreateNewTransactionFromDeposit(10, 1, 1, trans, resultText))
        Assert.Contains("ยกเลิก", resultText)
        ' Status 2 is refused with a different message.
        Assert.False(manager.Deposit_CreateNewTransactionFromDeposit(11, 1, 1, trans, resultText))
        Assert.Contains("เรียบร้อย", resultText)
        Assert.False(manager.Deposit_CreateNewTransactionFromDeposit(99, 1, 1, trans, resultText))
        ' None of the three refusals, including unknown deposit 99, left a front bill behind.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)

        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(12, 1, 1, trans, resultText), resultText)
        ' Status 3 is what a pickup leaves on its deposit, as the delete test shows. Setting it
        ' here pins that state before the second call.
        db.Execute("Update DepositTransaction Set DepositStatus = 3 Where TransactionID = 12")
        Dim again As Data_TransactionDetail = Nothing
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(12, 1, 1, again, resultText), resultText)
        ' For a deposit already picked up, the call hands back the existing pickup bill instead of
        ' opening a second one, so there is still only one front bill.
        Assert.Equal(trans.TransactionID, again.TransactionID)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub PickupBillsFromDeposits_AreCountedAndListed()
        AddDeposit(10, 0, 1)
        AddDeposit(11, 2, 1)
        Dim manager = db.NewManager()
        Dim trans As Data_TransactionDetail = Nothing
        Dim resultText As String = "x"
        ' Both deposits are picked up, so computer 1 has two bills opened from deposits.
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(10, 1, 4, trans, resultText), resultText)
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(11, 1, 4, trans, resultText), resultText)
        Dim list As New List(Of Data_HoldTransaction)

        Assert.Equal(2, manager.Deposit_GetNumberOfTransactionFromDepositTransaction(1))
        ' An empty ordering string is accepted, and both pickup bills are listed.
        Assert.True(manager.Deposit_ListOfTransactionFromDepositTransaction("", 1, list, resultText), resultText)
        Assert.Equal(2, list.Count)
        ' Computer 2 picked nothing up, so its count is 0.
        Assert.Equal(0, manager.Deposit_GetNumberOfTransactionFromDepositTransaction(2))
    End Sub

    <Fact>
    Public Sub DeleteTransactionFromDeposit_ReopensTheDepositAndDropsThePickupBill_OnlyBeforeThePickupDate()
        ' Deposit 10 is picked up in two days and deposit 11 today. Only a pickup before the
        ' pickup date can be undone.
        AddDeposit(10, 2, 1)
        AddDeposit(11, 0, 1)
        Dim manager = db.NewManager()
        Dim later As Data_TransactionDetail = Nothing
        Dim today As Data_TransactionDetail = Nothing
        Dim resultText As String = "x"
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(10, 1, 4, later, resultText), resultText)
        Assert.True(manager.Deposit_CreateNewTransactionFromDeposit(11, 1, 4, today, resultText), resultText)

        ' For the later deposit, deleting drops the pickup bill and its lines and reopens the
        ' deposit.
        Assert.True(manager.Deposit_DeleteTransactionFromDepositAndResetStatus(later, resultText), resultText)
        ' For today's deposit, the delete is refused and resultText explains why.
        Assert.False(manager.Deposit_DeleteTransactionFromDepositAndResetStatus(today, resultText))

        Assert.NotEqual("", resultText)
        ' Deposit 10 is back to status 1 with no link (0). Deposit 11 keeps status 3 and
        ' DepositToTransactionID pointing at its pickup bill.
        Assert.Equal({"10:1:0", "11:3:" & today.TransactionID},
                     db.Query("Select TransactionID, DepositStatus, DepositToTransactionID From DepositTransaction Order By TransactionID").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & ":" & r(2)))
        ' Only today's pickup bill remains in the front table.
        Assert.Equal({today.TransactionID}, db.Query("Select TransactionID From OrderTransactionFront").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
        Assert.Equal(0, db.Query("Select * From OrderDetailFront Where TransactionID = @p0", later.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub VoidDepositTransaction_VoidsTheReceiptAndTheDeposit_WhichThenCannotBePickedUp()
        AddDeposit(10, 0, 1)
        Dim manager = db.NewManager()
        Dim resultText As String = "x"

        ' Voiding touches both tables: the receipt in OrderTransaction and the DepositTransaction
        ' row.
        Assert.True(manager.Deposit_VoidDepositTransaction(10, 1, resultText), resultText)

        ' The receipt gets TransactionStatusID 5.
        Assert.Equal(5, CInt(db.Query("Select TransactionStatusID From OrderTransaction Where TransactionID = 10").Rows(0)(0)))
        ' The deposit gets DepositStatus 4, the status that CreateNewTransactionFromDeposit then
        ' refuses.
        Assert.Equal(4, CInt(db.Query("Select DepositStatus From DepositTransaction Where TransactionID = 10").Rows(0)(0)))
        Dim trans As Data_TransactionDetail = Nothing
        Assert.False(manager.Deposit_CreateNewTransactionFromDeposit(10, 1, 4, trans, resultText))
        Assert.Contains("ยกเลิก", resultText)
        ' Unknown deposit 99 cannot be voided, and the call returns False.
        Assert.False(manager.Deposit_VoidDepositTransaction(99, 1, resultText))
    End Sub

    <Fact>
    Public Sub ReprintDepositTransaction_RecordsAReceiptPrint()
        AddDeposit(10, 0, 1)
        Dim resultText As String = "x"

        Assert.True(db.NewManager().Deposit_ReprintDepositTransaction(10, 1, resultText), resultText)

        ' One reprint writes one HistoryOfPrintBillDetail row for the receipt's TransactionID and
        ' ComputerID, with FrontFunctionID 4.
        Assert.Equal({"10:1:4"}, db.Query("Select TransactionID, ComputerID, FrontFunctionID From HistoryOfPrintBillDetail").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & ":" & r(2)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both deposit product settings are shared, so they go back to 0 before the database is
        ' disposed.
        clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID = 0
        clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID = 0
        db.Dispose()
    End Sub
End Class
