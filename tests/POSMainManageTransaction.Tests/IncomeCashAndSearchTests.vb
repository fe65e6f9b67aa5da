''' <summary>Other income of a bill, cash in, cash out and shop expense, and viewing and searching orders, through the public class.</summary>
Public Class IncomeCashAndSearchTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose disposes this FrontDatabase last, after it has reset the shared clsUtilData settings
    ''' that the tests change.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The view, display and print tests check only the lines of standInLog. They look for
    ''' DisplayCurrentOrderDetail, DisplayOrderDetailForCompleteTransaction or
    ''' PrintTransactionReferenceNo, together with the TransactionID, ComputerID, TableName or
    ''' NoOfPrint that goes with the call.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()

    Public Sub New()
        ' Products 1 to 3 are active, not deleted, and in department 1. The search tests depend on
        ' two of the names starting with Fried (F01 and F02) and one not starting with it (S01).
        ' AddOrder adds the open item Fried egg later.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductActivate, Deleted) " &
                   "Values(1, 'F01', 'Fried rice', 1, 1, 0), (2, 'F02', 'Fried noodle', 1, 1, 0), (3, 'S01', 'Soup', 1, 1, 0)")
    End Sub

    '---- other income -------------------------------------------------------------------------

    <Fact>
    Public Sub OtherIncome_AddEditOtherIncome_SavesNewAndChangedIncomesOfTheBill()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim hasUpdate As Boolean
        ' resultText starts as x, so the later check for an empty string proves that the method
        ' cleared it on success.
        Dim resultText As String = "x"

        ' The dialog adds Corkage at 100, selects the first list entry and saves it again at 150,
        ' then adds Delivery at 30 and closes. Only two rows come back, so saving after a
        ' selection changes that entry instead of adding a third.
        Assert.True(Answering(Function() manager.OtherIncome_AddEditOtherIncome(detail, hasUpdate, resultText),
                              Answer("frmOtherIncome", Sub(f)
                                                           Control(Of TextBox)(f, "txtIncomeName").Text = "Corkage"
                                                           Control(Of TextBox)(f, "txtAmount").Text = "100"
                                                           Control(Of Button)(f, "btnSave").PerformClick()
                                                           Control(Of ListBox)(f, "lstIncome").SelectedIndex = 0
                                                           Control(Of TextBox)(f, "txtAmount").Text = "150"
                                                           Control(Of Button)(f, "btnSave").PerformClick()
                                                           Control(Of TextBox)(f, "txtIncomeName").Text = "Delivery"
                                                           Control(Of TextBox)(f, "txtAmount").Text = "30"
                                                           Control(Of Button)(f, "btnSave").PerformClick()
                                                           Control(Of Button)(f, "btnClose").PerformClick()
                                                       End Sub)), resultText)

        Assert.True(hasUpdate)
        Assert.Equal("", resultText)
        ' The expected order, Corkage before Delivery, depends on IncomeID following the order in
        ' which the incomes were first saved.
        Dim rows As DataTable = db.Query("Select IncomeName, IncomeAmount, StaffID From OtherIncomeDetailFront Where TransactionID = @p0 AND ComputerID = @p1 Order By IncomeID",
                                         detail.TransactionID, detail.ComputerID)
        Assert.Equal({"Corkage", "Delivery"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r("IncomeName").ToString()).ToArray())
        Assert.Equal({150D, 30D}, rows.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("IncomeAmount"))).ToArray())
        ' Each saved income row records the logged-in staff as StaffID.
        Assert.Equal(FrontDatabase.StaffID, CInt(rows.Rows(0)("StaffID")))
        ' OtherIncome on the bill is the total of the incomes that remain: 150 + 30 = 180, not 100
        ' + 150 + 30 = 280. The in-memory detail must show the same total and count, so the call
        ' updates detail as well as the tables.
        Assert.Equal(180D, CDec(db.Query("Select OtherIncome From OrderTransactionFront Where TransactionID = @p0", detail.TransactionID).Rows(0)(0)))
        Assert.Equal(2, detail.OtherIncomeList.Count)
        Assert.Equal(180D, detail.TransactionSummary.fOtherIncomeSummary)
    End Sub

    <Fact>
    Public Sub OtherIncome_AddEditOtherIncome_RefusesAfterTheEndOfDay()
        ' An IsEndDay row for today and this shop, with the session date set to the current date,
        ' means the day is closed when the method runs.
        db.Execute("Insert Into SessionEndDayDetail(SessionDate, ProductLevelID, IsEndDay) Values(CurDate(), @p0, 1)", FrontDatabase.ShopID)
        clsUtilData.POSCurrentSessionDate = clsUtilData.POSCurrentDate
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim hasUpdate As Boolean
        Dim resultText As String = ""

        ' This is called without any dialog answer. The refusal returns False, leaves hasUpdate
        ' False and puts the end-of-day text in resultText.
        Assert.False(manager.OtherIncome_AddEditOtherIncome(detail, hasUpdate, resultText))

        Assert.StartsWith("ได้มีการปิดรอบวัน(End Day)", resultText)
        Assert.False(hasUpdate)
        ' The refusal leaves the logged-in staff in clsUtilData as the test staff.
        Assert.Equal(FrontDatabase.StaffID, clsUtilData.POSStaffData.iStaffID)
    End Sub

    '---- cash in, cash out, shop expense --------------------------------------------------------

    <Fact>
    Public Sub CashInOut_ManageCashIn_RecordsTheEntryOfTheSession()
        ' POSHasCashOutFeature gates Cash In as well as Cash Out. It is shown to do so by
        ' CashInOutAndExpense_AreRefusedWithoutTheirFeature.
        clsUtilData.POSHasCashOutFeature = True
        ' Session ID 3 has to appear in the row that gets written.
        clsUtilData.POSCurrentSessionID = 3
        db.GrantPermission("POS_CashInOut")
        Dim resultText As String = "x"

        ' AddingCash types 500 with the note Float into frmCashInOut.
        Assert.True(Answering(Function() db.NewManager().CashInOut_ManageCashIn(resultText), AddingCash("500", "Float")), resultText)

        ' The table starts empty, so its single row is the entry that was just made.
        Dim row As DataRow = db.Query("Select * From CashInOutDetail").Rows(0)
        ' All three kinds of entry go into CashInOutDetail, told apart by CashType: 0 here for
        ' cash in, 1 for cash out and 2 for shop expense in the tests that follow.
        Assert.Equal(0, CInt(row("CashType")))
        Assert.Equal(500D, CDec(row("CashAmount")))
        Assert.Equal("Float", row("Note").ToString())
        Assert.Equal(FrontDatabase.StaffID, CInt(row("StaffID")))
        Assert.Equal(3, CInt(row("SessionID")))
        Assert.Equal(FrontDatabase.ComputerID, CInt(row("ComputerID")))
        Assert.Equal(FrontDatabase.ShopID, CInt(row("ShopID")))
        ' SaleDate keeps only the date part of POSCurrentDate.
        Assert.Equal(clsUtilData.POSCurrentDate.Date, CDate(row("SaleDate")))
    End Sub

    <Fact>
    Public Sub CashInOut_ManageCashOut_IsRecordedUnderTheStaffWhoAuthorized()
        clsUtilData.POSHasCashOutFeature = True
        db.GrantPermission("POS_CashInOut")
        ' Staff 2 (code S2, password pw) is given role 1, and the logged-in staff is moved to role
        ' 0.
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, StaffRoleID) Values(2, 'S2', 'pw', 'Manee', 'Mana', 1)")
        db.Execute("Update Staffs Set StaffRoleID = 0 Where StaffID = @p0", FrontDatabase.StaffID)
        Dim resultText As String = "x"

        ' Two dialogs are answered in this order: frmPOSAuthorize with the code and password of
        ' S2, then frmCashInOut with 200.
        Assert.True(Answering(Function() db.NewManager().CashInOut_ManageCashOut(resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtStaffCode").Text = "S2"
                                                            Control(Of TextBox)(f, "txtPassword").Text = "pw"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub),
                              AddingCash("200", "Change for the bank")), resultText)

        Dim row As DataRow = db.Query("Select * From CashInOutDetail").Rows(0)
        Assert.Equal(1, CInt(row("CashType")))
        Assert.Equal(200D, CDec(row("CashAmount")))
        ' The cash-out row names staff 2, who authorized it, and not the logged-in staff.
        Assert.Equal(2, CInt(row("StaffID")))
    End Sub

    <Fact>
    Public Sub ShopExpense_ManageExpense_RecordsTheExpense()
        ' Shop expense has its own feature flag and its own permission, separate from cash in and
        ' cash out.
        clsUtilData.POSHasShopExpenseFeature = True
        db.GrantPermission("POS_ShopExpense")
        Dim resultText As String = "x"

        Assert.True(Answering(Function() db.NewManager().ShopExpense_ManageExpense(resultText), AddingCash("80", "Ice")), resultText)

        Dim row As DataRow = db.Query("Select * From CashInOutDetail").Rows(0)
        ' CashType 2 marks a shop expense in the same table that holds cash in and cash out.
        Assert.Equal(2, CInt(row("CashType")))
        Assert.Equal(80D, CDec(row("CashAmount")))
        Assert.Equal("Ice", row("Note").ToString())
    End Sub

    <Fact>
    Public Sub CashInOutAndExpense_AreRefusedWithoutTheirFeature()
        ' No feature flag is set here, because Dispose resets them to False after each test.
        Dim manager = db.NewManager()
        Dim resultText As String = ""

        ' Each of the three refuses with a text naming its own feature. Each call overwrites the
        ' same resultText.
        Assert.False(manager.CashInOut_ManageCashIn(resultText))
        Assert.Equal("ไม่สามารถเรียกระบบ Cash In ได้เนื่องจากไม่มีสิทธิ์ใช้", resultText)
        Assert.False(manager.CashInOut_ManageCashOut(resultText))
        Assert.Equal("ไม่สามารถเรียกระบบ Cash Out ได้เนื่องจากไม่มีสิทธิ์ใช้", resultText)
        Assert.False(manager.ShopExpense_ManageExpense(resultText))
        Assert.Equal("ไม่สามารถเรียกระบบ Expense ได้เนื่องจากไม่มีสิทธิ์ใช้", resultText)
    End Sub

    <Fact>
    Public Sub CashInOut_WritesNothingWhenNobodyAuthorizes()
        ' The feature is on but no permission is granted, so frmPOSAuthorize appears and is
        ' cancelled.
        clsUtilData.POSHasCashOutFeature = True
        Dim resultText As String = "x"

        ' A cancelled authorization still returns True, with an empty text and no row written.
        ' This is what separates it from a refusal, which returns False with a message.
        Assert.True(Answering(Function() db.NewManager().CashInOut_ManageCashIn(resultText),
                              Press("frmPOSAuthorize", "btnCancel")))

        Assert.Equal("", resultText)
        Assert.Equal(0, db.Query("Select * From CashInOutDetail").Rows.Count)
    End Sub

    '---- view, display and print --------------------------------------------------------------

    <Fact>
    Public Sub ViewOrderDetail_ByTable_ShowsTheBillOnTheTable()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' The overload that takes a table number finds the open bill on table 5 and logs it with
        ' the table name T5.
        Assert.True(manager.ViewOrderDetail(5, resultText), resultText)

        Assert.Equal("", resultText)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("DisplayCurrentOrderDetail") AndAlso l.Contains("TransactionID=" & detail.TransactionID) AndAlso l.Contains("TableName=T5"))
    End Sub

    <Fact>
    Public Sub ViewOrderDetail_ByTable_ClosesATableLeftInUseWithNoBill()
        ' Table 6 is marked as in use (Status 1) but has no bill on it.
        db.AddTable(6)
        db.Execute("Update TableNo Set Status = 1 Where TableID = 6")
        Dim resultText As String = ""

        ' The call refuses with the not-found text and puts Status back to 0. It logs no display
        ' of the order.
        Assert.False(db.NewManager().ViewOrderDetail(6, resultText))

        Assert.StartsWith("ไม่พบรายการของโต๊ะที่เลือก", resultText)
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo Where TableID = 6").Rows(0)(0)))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("DisplayCurrentOrderDetail"))
    End Sub

    <Fact>
    Public Sub ViewOrderDetail_ByTable_RefusesATableWhoseBillWasPaidMovedAndClosed()
        db.AddCashAndReceipt()
        Dim manager = db.NewManager()
        Dim bill As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' The 40 order is written straight to OrderDetailFront, so the bill is read again before
        ' it is paid.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 1, 1, 40, 40, 1, 1)", bill.TransactionID, bill.ComputerID)
        bill = db.Refresh(manager, 5)
        Dim resultText As String = ""
        ' The steps run in this order: pay, move the completed bill, close the table. Afterwards
        ' table 5 has no bill, and viewing it gives the same not-found text as an empty table.
        Assert.True(manager.FastPayTransaction(bill, New Data_PaymentResult, False, resultText), resultText)
        Assert.True(manager.MoveCompleteTransaction(bill.TransactionID, bill.ComputerID, resultText), resultText)
        Assert.True(manager.CloseTable(5, resultText), resultText)

        Assert.False(manager.ViewOrderDetail(5, resultText))

        Assert.StartsWith("ไม่พบรายการของโต๊ะที่เลือก", resultText)
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("DisplayCurrentOrderDetail"))
    End Sub

    <Fact>
    Public Sub ViewOrderDetail_ByTransaction_ShowsTheBillOrTheClosedBillsForMinusOne()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)

        ' With a TransactionID and ComputerID the method shows that bill. With -1 as the
        ' TransactionID it shows the closed bills instead, logged as
        ' DisplayOrderDetailForCompleteTransaction.
        Assert.True(manager.ViewOrderDetail(detail.TransactionID, detail.ComputerID, ""))
        Assert.True(manager.ViewOrderDetail(-1, 0, ""))

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("DisplayCurrentOrderDetail") AndAlso l.Contains("TransactionID=" & detail.TransactionID) AndAlso l.Contains("ComputerID=" & detail.ComputerID))
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("DisplayOrderDetailForCompleteTransaction"))
    End Sub

    <Fact>
    Public Sub PrintTransactionReferenceNo_PrintsOneCopy()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' Printing the reference number logs one copy, as NoOfPrint=1, and clears resultText.
        Assert.True(manager.PrintTransactionReferenceNo(detail.TransactionID, detail.ComputerID, resultText))

        Assert.Equal("", resultText)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintTransactionReferenceNo") AndAlso l.Contains("TransactionID=" & detail.TransactionID) AndAlso l.Contains("NoOfPrint=1"))
    End Sub

    <Fact>
    Public Sub DisplayOrder_CurrentTransactionDetail_ShowsTheBillWithItsTableName()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' The table name T5 that is logged comes from the table the bill was opened on.
        Assert.True(manager.DisplayOrder_CurrentTransactionDetail(detail, resultText))

        Assert.Equal("", resultText)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("DisplayCurrentOrderDetail") AndAlso l.Contains("TransactionID=" & detail.TransactionID) AndAlso l.Contains("TableName=T5"))
    End Sub

    <Fact>
    Public Sub DisplayOrder_CurrentOrderSummary_AcceptsABillWithOrders()
        ' PrintBillDetail is set to 3 in ComputerName and LoadFrontState reads it again. This bill
        ' has an order, so it passes under the setting that refuses the empty bill in the next
        ' test.
        db.Execute("Update ComputerName Set PrintBillDetail = 3")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 2, 50)
        ' AddOrder writes straight to the table, so the detail is read again to include order 1 (2
        ' x 50).
        detail = db.Refresh(manager, 5)
        Dim resultText As String = "x"

        Assert.True(manager.DisplayOrder_CurrentOrderSummary(detail, resultText))

        Assert.Equal("", resultText)
    End Sub

    <Fact>
    Public Sub DisplayOrder_CurrentOrderSummary_RefusesAnEmptyBillOnlyWithPrintBillDetail3()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' With the default setting, an empty bill is accepted.
        Assert.True(manager.DisplayOrder_CurrentOrderSummary(detail, resultText))

        db.Execute("Update ComputerName Set PrintBillDetail = 3")
        db.LoadFrontState()
        ' Once PrintBillDetail is 3 and reloaded, the same empty bill is refused, yet resultText
        ' is set to empty, so this refusal carries no message.
        Assert.False(manager.DisplayOrder_CurrentOrderSummary(detail, resultText))
        Assert.Equal("", resultText)
    End Sub

    '---- search -------------------------------------------------------------------------------

    <Fact>
    Public Sub SearchOrder_CurrentOrderDetailByCode_FindsTheOrdersOfTheMatchingProducts()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' Order 1 is 2 fried rice at 50, order 2 is soup, order 3 is fried noodle and order 4 is
        ' the open item Fried egg with product 0. Searching for Fried has to return orders 1, 3
        ' and 4 and skip the soup.
        AddOrder(detail, 1, 1, 2, 50)
        AddOrder(detail, 2, 3, 1, 40)
        AddOrder(detail, 3, 2, 1, 60)
        AddOrder(detail, 4, 0, 1, 10, "Fried egg")
        Dim found As List(Of Data_SearchProductInOrderResult) = Nothing
        Dim resultText As String = "x"

        Assert.True(manager.SearchOrder_CurrentOrderDetailByCode("Fried", found, resultText), resultText)

        ' The expected order follows product name, not OrderDetailID (which would give rice,
        ' noodle, egg). That is why found(2) is the fried rice of order 1.
        Assert.Equal({"Fried egg", "Fried noodle", "Fried rice"}, found.Select(Function(r) r.szProductName).ToArray())
        Dim rice As Data_SearchProductInOrderResult = found(2)
        Assert.Equal(detail.TransactionID, rice.iTransactionID)
        Assert.Equal(1, rice.iOrderDetailID)
        Assert.Equal(2D, rice.fAmount)
        Assert.Equal("T5", rice.szTableName)
        ' S1 and POS 1 are the names of the staff and computer that AddOrder stores as
        ' OrderStaffID and OrderComputerID.
        Assert.Equal("S1", rice.szStaffCode)
        Assert.Equal("POS 1", rice.szComputerName)
    End Sub

    <Fact>
    Public Sub SearchOrder_CurrentOrderDetailByCode_AsksForSomethingToSearch()
        Dim found As List(Of Data_SearchProductInOrderResult) = Nothing
        Dim resultText As String = ""

        ' An empty search text is refused with a request to enter a product name, and found stays
        ' Nothing.
        Assert.False(db.NewManager().SearchOrder_CurrentOrderDetailByCode("", found, resultText))

        Assert.Equal("กรุณาใส่ชื่อสินค้าที่ต้องการค้นหาก่อน", resultText)
        Assert.Null(found)
    End Sub

    <Fact>
    Public Sub SearchOrder_ByOrderBookRecord_FindsTheOrdersOfTheBookAndNumber()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 2, 50)
        AddOrder(detail, 2, 0, 1, 10, "Fried egg")
        AddOrder(detail, 3, 3, 1, 40)
        ' Book B1 number 7 holds orders 1 and 2, and number 8 holds order 3. Searching B1 7
        ' returns fried rice and then Fried egg.
        db.Execute("Insert Into OrderBookRecordFront(TransactionID, ComputerID, OrderBookNo, OrderDetailID, OrderNumber) Values(@p0, @p1, 'B1', 1, 7), (@p0, @p1, 'B1', 2, 7), (@p0, @p1, 'B1', 3, 8)",
                   detail.TransactionID, detail.ComputerID)
        Dim found As List(Of Data_SearchProductInOrderResult) = Nothing
        Dim resultText As String = "x"

        Assert.True(manager.SearchOrder_ByOrderBookRecord("B1", 7, found, resultText), resultText)

        Assert.Equal({"Fried rice", "Fried egg"}, found.Select(Function(r) r.szProductName).ToArray())
        Assert.Equal("T5", found(0).szTableName)
        ' A book with no records, B2, still succeeds, and returns an empty list rather than
        ' Nothing.
        Assert.True(manager.SearchOrder_ByOrderBookRecord("B2", 7, found, resultText))
        Assert.Empty(found)
    End Sub

    '---- barcode and paid bills ---------------------------------------------------------------

    <Fact>
    Public Sub GetTransactionIDComputerIDFromBarCodeString_FindsTheReceipt()
        ' The closed receipt has TransactionID 41 and ComputerID 2. The barcode text is built by
        ' the library call from the same values 2, 8, 2024, 5 and 12, so the lookup maps it back
        ' to 41 and 2.
        AddClosedReceipt(41, 2, 8, 2024, 5, 12)
        Dim barCode As String = pRoMiSeUtil.pRoMiSeUtil.CreateStringForPrintDepositDeliveryBarCode(2, 8, "2024", 5, 12)
        Dim transID, comID As Integer
        Dim resultText As String = "x"

        Assert.True(db.NewManager().GetTransactionIDComputerIDFromBarCodeString(barCode, transID, 1, comID, resultText), resultText)

        Assert.Equal(41, transID)
        Assert.Equal(2, comID)
        Assert.Equal("", resultText)
    End Sub

    <Fact>
    Public Sub GetTransactionIDComputerIDFromBarCodeString_RefusesABadFormatAndAnUnknownReceipt()
        AddClosedReceipt(41, 2, 8, 2024, 5, 12)
        Dim manager = db.NewManager()
        ' transID and comID start at 99 so the test can see what each failure writes back.
        Dim transID As Integer = 99
        Dim comID As Integer = 99
        Dim resultText As String = ""

        ' Text that does not fit the barcode format is refused with the format message and leaves
        ' transID at 99.
        Assert.False(manager.GetTransactionIDComputerIDFromBarCodeString("R-12", transID, 1, comID, resultText))
        Assert.Equal("รหัสไม่ถูกต้องตาม format", resultText)
        Assert.Equal(99, transID)

        ' This code is well formed but its last value is 13, which matches no receipt. It gets the
        ' not-found message and sets transID to -1.
        Dim unknown As String = pRoMiSeUtil.pRoMiSeUtil.CreateStringForPrintDepositDeliveryBarCode(2, 8, "2024", 5, 13)
        Assert.False(manager.GetTransactionIDComputerIDFromBarCodeString(unknown, transID, 1, comID, resultText))
        Assert.Equal("ไม่พบใบเสร็จที่มีรหัสอ้างอิงนี้ กรุณาใส่รหัสอ้างอิงใหม่", resultText)
        Assert.Equal(-1, transID)
    End Sub

    <Fact>
    Public Sub DisplayPaidOrderDetailAndPaymentList_ListsTheOrdersThenThePayments()
        ' Two orders and a voided one, paid in cash; leaving the paid table moves the bill to the real tables.
        db.AddCashAndReceipt()
        db.AddProduct(4, "G01", "Green curry", 120D)
        db.AddProduct(5, "S02", "Spring rolls", 65D)
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""
        ' AddNewProduct adds 2 green curry (2 x 120 = 240). Later it adds 3 spring rolls (3 x 65 =
        ' 195).
        Assert.True(manager.AddNewProduct(4, 2D, 0, detail, resultText), resultText)
        ' Voided order 90 sits between the two products and must not appear in the paid list.
        AddOrder(detail, 90, 3, 1, 40, status:=CInt(OrderStatus.Void))
        Assert.True(manager.AddNewProduct(5, 3D, 0, detail, resultText), resultText)
        ' FastPayTransaction is given an empty Data_PaymentResult and pays the whole 240 + 195 =
        ' 435.
        Assert.True(manager.FastPayTransaction(detail, New Data_PaymentResult, False, resultText), resultText)
        Assert.True(manager.LeaveTableAfterAccess(detail, resultText), resultText)

        ' The list comes back with the order lines first and the payment lines after them, the
        ' payments flagged by bIsPayment.
        Dim lines As List(Of Data_PaidOrderDetail) = manager.DisplayPaidOrderDetailAndPaymentList(detail.TransactionID, detail.ComputerID)

        ' A payment of pay type 1 is written as cash plus its amount, and any other type as ?. An
        ' order line is written as name=total, so a stray void line or a different pay type would
        ' change the array.
        Assert.Equal({"Green curry=240", "Spring rolls=195", "cash 435"},
                     lines.Select(Function(l) If(l.bIsPayment, If(l.iPayTypeID = 1, "cash ", "?") & CInt(l.fPayPrice), l.szProductName & "=" & CInt(l.fTotalPrice))).ToArray())
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>An order sent to the kitchen by the test staff on this computer; product 0 with otherFoodName is an open item.</summary>
    Private Sub AddOrder(ByVal detail As Data_TransactionDetail, ByVal orderID As Integer, ByVal productID As Integer, ByVal amount As Decimal,
                         ByVal price As Decimal, Optional ByVal otherFoodName As String = Nothing, Optional ByVal status As Integer = 1)
        ' RetailPrice gets the same value as Price (@p6). OrderTableID is the bill's table, and
        ' the staff and computer come from FrontDatabase; the search tests read these back as T5,
        ' S1 and POS 1. The status defaults to 1, and a caller passes OrderStatus.Void for a
        ' voided line.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, OtherFoodName, Amount, Price, RetailPrice, OrderStatusID, SaleMode, " &
                   "OrderTableID, OrderStaffID, OrderComputerID, SubmitOrderDateTime) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p6, @p7, 1, @p8, @p9, @p10, Now())",
                   orderID, detail.TransactionID, detail.ComputerID, productID, otherFoodName, amount, price, status, detail.TableID, FrontDatabase.StaffID, FrontDatabase.ComputerID)
    End Sub

    Private Sub AddClosedReceipt(ByVal transID As Integer, ByVal closeComID As Integer, ByVal docType As Integer, ByVal year As Integer, ByVal month As Integer, ByVal receiptID As Integer)
        ' The row goes straight into OrderTransaction, not the front table. It has
        ' TransactionStatusID 2, CloseComputerID equal to ComputerID, today's SaleDate and this
        ' shop. The barcode tests find the receipt among these rows.
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, TransactionStatusID, CloseComputerID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, SaleMode, SaleDate, ShopID) " &
                   "Values(@p0, @p1, 2, @p1, @p2, @p3, @p4, @p5, 1, CurDate(), @p6)", transID, closeComID, docType, year, month, receiptID, FrontDatabase.ShopID)
    End Sub

    ''' <summary>Adds one entry (amount, note) in the cash-in/out dialog and closes it.</summary>
    Private Shared Function AddingCash(ByVal amount As String, ByVal note As String) As KeyValuePair(Of String, Action(Of Form))
        ' The amount is passed as text typed into the box. Add is pressed once, so exactly one
        ' entry is made, and then Close ends the dialog.
        Return Answer("frmCashInOut", Sub(f)
                                          Control(Of TextBox)(f, "txtAmount").Text = amount
                                          Control(Of TextBox)(f, "txtNote").Text = note
                                          Control(Of Button)(f, "btnAdd").PerformClick()
                                          Control(Of Button)(f, "btnClose").PerformClick()
                                      End Sub)
    End Function


    ''' <summary>
    ''' clsUtilData holds shared settings that outlive this instance. Each flag and session value
    ''' that a test sets is reset here, so it cannot carry into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        clsUtilData.POSHasCashOutFeature = False
        clsUtilData.POSHasShopExpenseFeature = False
        clsUtilData.POSCurrentSessionID = 0
        clsUtilData.POSCurrentSessionDate = Nothing
        db.Dispose()
    End Sub
End Class
