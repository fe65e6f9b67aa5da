''' <summary>The kitchen display (KDS): orders from the web service, holding, the display list and its statuses, and the redirect of its jobs to a printer.</summary>
Public Class KitchenDisplayTests
    Implements IDisposable

    ''' <summary>
    ''' This is the exact text that each KDS entry point returns when POSHasKDSSystem is False.
    ''' </summary>
    Private Const NoKDSText As String = "ระบบไม่มี Kitchen Display System โปรแกรมไม่อนุญาตให้ใช้งาน function นี้ได้"
    ''' <summary>
    ''' Dispose disposes this FrontDatabase after turning POSHasKDSSystem off.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    Public Sub New()
        ' The KDS flag is on for every test. KDSJobs_AreRefusedWithoutAKitchenDisplaySystem
        ' switches it off itself, and Dispose switches it off after each test.
        clsUtilData.POSHasKDSSystem = True
        ' Staff 2 is the web service's staff; fried rice and iced tea sell in sale mode 1.
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffLastName) Values(2, 'WS', 'Web', 'Service')")
        ' The web-service orders name products by ProductCode, so F01 and D01 are how Orders
        ' refers to these two products.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, PrinterID, ProductActivate, Deleted) Values(1, 'F01', 'Fried rice', '', 1, 0), (2, 'D01', 'Iced tea', '', 1, 0)")
        ' Prices of 50 and 20 in sale mode 1 run from yesterday to tomorrow, so an order placed
        ' today finds a price at any hour.
        db.Execute("Insert Into ProductPrice(ProductID, ProductPrice, MainPrice, SaleMode, FromDate, ToDate) Values(1, 50, 1, 1, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day), " &
                   "(2, 20, 1, 1, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day)")
    End Sub

    <Fact>
    Public Sub KDSForWebService_AddTransactionAndOrder_OpensAHeldFastFoodBillWithItsQueueNumber()
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""

        ' The order table holds F01 x 2, D01 x 0 and the unknown code X99 x 1, and only the first
        ' line becomes an order. A second call opens a new bill, and queue numbers go up: the
        ' first bill gets 1 and the second 2.
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "", 2, Orders("F01", 2, "D01", 0, "X99", 1), kds, resultText), resultText)
        Dim second As Data_KDSDetailForWebService = Nothing
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "", 1, Orders("D01", 1), second, resultText), resultText)

        Assert.Equal({1, 2}, {kds.QueueNo, second.QueueNo})
        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows(0)
        Assert.Equal(CInt(TransactionStatus.HoldOrder), CInt(bill("TransactionStatusID")))
        ' TransactionName holds the queue number as text, and OpenStaffID is staff 2, the web
        ' service's staff.
        Assert.Equal("1", bill("TransactionName"))
        Assert.Equal(2, CInt(bill("OpenStaffID")))
        Assert.Equal(CInt(EnumSaleMode.FastFood), CInt(bill("SaleMode")))
        Assert.Equal(2, CInt(bill("NoCustomer")))
        ' The line of amount 0 and the unknown code add nothing.
        Dim lines As DataTable = db.Query("Select ProductID, Amount, Price From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID)
        Assert.Equal(1, lines.Rows.Count)
        Assert.Equal(1, CInt(lines.Rows(0)("ProductID")))
        Assert.Equal(2D, CDec(lines.Rows(0)("Amount")))
        ' With an empty member code the result has MemberID 0 and a prepaid amount of 0, and
        ' SaleDate is today.
        Assert.Equal(Date.Today, kds.SaleDate)
        Assert.Equal(0, kds.MemberID)
        Assert.Equal(0D, kds.CurrentPrepaidAmount)
    End Sub

    <Fact>
    Public Sub KDSForWebService_AddTransactionAndOrder_MakesTheBillOnTheComputerAsked()
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""

        ' A second argument of 2 puts the bill on computer 2. It also leaves
        ' clsUtilData.POSComputerID set to 2, which the test checks.
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 2, "", 1, Orders("F01", 1), kds, resultText), resultText)

        Assert.Equal({2, 2}, {kds.ComputerID, clsUtilData.POSComputerID})
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = 2", kds.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub KDSForWebService_AddTransactionAndOrder_ForHoldBillCountsItsOwnQueue()
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "", 1, Orders("F01", 1), kds, resultText), resultText)

        Dim hold As Data_KDSDetailForWebService = Nothing
        ' The overload that takes EnumSaleMode.HoldBill keeps its own queue. A fast-food bill
        ' already took number 1, yet the hold bill also gets 1, stored in QueueItemPPC under the
        ' HoldBill sale mode.
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "", 1, EnumSaleMode.HoldBill, Orders("F01", 1), hold, resultText), resultText)

        Assert.Equal(1, hold.QueueNo)
        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", hold.TransactionID, hold.ComputerID).Rows(0)
        Assert.Equal(CInt(EnumSaleMode.HoldBill), CInt(bill("SaleMode")))
        Assert.Equal(CInt(TransactionStatus.HoldOrder), CInt(bill("TransactionStatusID")))
        Assert.Equal(1, db.Query("Select QueueNumber From QueueItemPPC Where SaleMode = @p0", CInt(EnumSaleMode.HoldBill)).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub KDSJobs_AreRefusedWithoutAKitchenDisplaySystem()
        clsUtilData.POSHasKDSSystem = False
        Dim manager = db.NewManager()
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""

        ' With the flag off, each of the three calls refuses with NoKDSText and writes no bill.
        ' Even an empty Data_TransactionDetail does not get past the check.
        Assert.False(manager.KDSForWebService_AddTransactionAndOrder(1, 1, "", 1, Orders("F01", 1), kds, resultText))
        Assert.Equal(NoKDSText, resultText)
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)

        resultText = ""
        Assert.False(manager.KDS_SubmitAndHoldTransaction(New Data_TransactionDetail, False, resultText))
        Assert.Equal(NoKDSText, resultText)

        resultText = ""
        Assert.False(manager.KDS_SubmitAndPayTransactionWithPrepaid(7, False, 0D, 0D, New Data_TransactionDetail, resultText))
        Assert.Equal(NoKDSText, resultText)
    End Sub

    <Fact>
    Public Sub KDS_SubmitAndPayTransactionWithPrepaid_KeepsTheMemberAndPaysNothingOnAnEmptyBill()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' On a bill with no orders, member 7 is still saved as MemberDiscountID. The call returns
        ' False with an empty text, the bill stays open, and nothing reaches
        ' KDSTransactionDetailFront.
        Assert.False(manager.KDS_SubmitAndPayTransactionWithPrepaid(7, False, 0D, 0D, detail, resultText))

        Assert.Equal("", resultText)
        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID).Rows(0)
        Assert.Equal(7, CInt(bill("MemberDiscountID")))
        Assert.Equal(CInt(TransactionStatus.Open), CInt(bill("TransactionStatusID")))
        Assert.Equal(0, db.Query("Select * From KDSTransactionDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub KDS_SubmitAndHoldTransaction_HoldsTheBill()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' Holding the bill sets its status to HoldOrder and fills in PaidTime.
        Assert.True(manager.KDS_SubmitAndHoldTransaction(detail, False, resultText), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID).Rows(0)
        Assert.Equal(CInt(TransactionStatus.HoldOrder), CInt(bill("TransactionStatusID")))
        Assert.False(IsDBNull(bill("PaidTime")))
    End Sub

    <Fact>
    Public Sub KDS_GetTransactionList_ListsTheDaysActiveFinishedAndPickedUpBillsWithTheirOrders()
        ' Five bills are created, started 2, 1, 0, 3 and 4 minutes ago, in the states Finish,
        ' InComplete, Cancel, Pickup and InComplete. The cancelled bill is left off the list, and
        ' so is the one moved to yesterday.
        Dim first As Data_KDSDetailForWebService = AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.FinishOrder, 2, Orders("F01", 2, "D01", 1))
        Dim second As Data_KDSDetailForWebService = AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.InComplete, 1, Orders("D01", 3))
        AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.CancelOrder, 0, Orders("F01", 1))
        Dim third As Data_KDSDetailForWebService = AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.PickupOrder, 3, Orders("F01", 1))
        ' Yesterday's bill is not on today's display.
        Dim yesterday As Data_KDSDetailForWebService = AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.InComplete, 4, Orders("F01", 1))
        db.Execute("Update KDSTransactionDetailFront Set SaleDate = CurDate() - Interval 1 Day Where TransactionID = @p0", yesterday.TransactionID)
        Dim list As List(Of Data_KDSTransactionDetail) = Nothing
        Dim resultText As String = ""

        Assert.True(db.NewManager().KDS_GetTransactionList(list, FrontDatabase.ShopID, Date.Today, resultText), resultText)

        ' Oldest first.
        Assert.Equal({third.TransactionID, first.TransactionID, second.TransactionID}, list.Select(Function(k) k.TransactionID).ToArray())
        ' The stored KDSStatus values the list carries are 8 for PickupOrder, 3 for FinishOrder
        ' and 1 for InComplete. The listed bills started 3, 2 and 1 minutes ago.
        Assert.Equal({8, 3, 1}, list.Select(Function(k) k.KDSStatus).ToArray())
        Dim finished As Data_KDSTransactionDetail = list(1)
        ' KDSTransactionName shows the queue number of the bill as text.
        Assert.Equal(CStr(first.QueueNo), finished.KDSTransactionName)
        Assert.Equal(CInt(EnumSaleMode.FastFood), finished.SaleMode)
        Assert.Equal(FrontDatabase.ShopID, finished.ShopID)
        ' The order lines keep the bill's order, F01 and then D01, with amounts 2 and 1.
        Assert.Equal({"F01", "D01"}, finished.KDSOrderList.Select(Function(o) o.szProductCode).ToArray())
        Assert.Equal({2D, 1D}, finished.KDSOrderList.Select(Function(o) o.fAmount).ToArray())
        Assert.Equal(1, finished.KDSOrderList(0).iIsParent)
        Assert.Equal(0, finished.KDSOrderList(0).iIsComment)
        ' A bill that has not been picked up has no PickupDateTime.
        Assert.Equal(Nothing, finished.PickupDateTime)
    End Sub

    <Fact>
    Public Sub KDS_FinishTransaction_MarksTheBillFinishedAndKeepsItOnTheDisplay()
        Dim kds As Data_KDSTransactionDetail = DisplayedBill()
        Dim resultText As String = ""

        ' Finishing stores KDSStatus 3 with the acting staff and time, and also updates the passed
        ' object.
        Assert.True(db.NewManager().KDS_FinishTransaction(kds, resultText), resultText)

        Dim row As DataRow = db.Query("Select * From KDSTransactionDetailFront").Rows(0)
        Assert.Equal(3, CInt(row("KDSStatus")))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("FinishStaffID")))
        Assert.False(IsDBNull(row("FinishDateTime")))
        Assert.Equal(3, kds.KDSStatus)
        ' Finishing moves nothing to the real tables.
        Assert.Equal(0, db.Query("Select * From OrderTransaction").Rows.Count)
        Assert.Equal(0, db.Query("Select * From KDSTransactionDetail").Rows.Count)
    End Sub

    <Fact>
    Public Sub KDS_PickupTransaction_MarksTheBillPickedUpAndMovesItToTheRealTables()
        Dim kds As Data_KDSTransactionDetail = DisplayedBill()
        Dim resultText As String = ""

        ' Pickup stores status 8 with the pickup staff and time. It copies the bill and its single
        ' order line into OrderTransaction and OrderDetail.
        Assert.True(db.NewManager().KDS_PickupTransaction(kds, resultText), resultText)

        ' The display row stays in the front table for the day's list; the end of day moves it.
        Dim row As DataRow = db.Query("Select * From KDSTransactionDetailFront Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows(0)
        Assert.Equal(8, CInt(row("KDSStatus")))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("PickupStaffID")))
        Assert.False(IsDBNull(row("PickupDateTime")))
        Assert.Equal(8, kds.KDSStatus)
        Assert.Equal(1, db.Query("Select * From OrderTransaction Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows.Count)
        Assert.Equal(1, db.Query("Select * From OrderDetail Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows.Count)
    End Sub

    <Fact>
    Public Sub KDS_CancelTransaction_TakesTheBillOffTheDisplayAndMovesItToTheRealTables()
        Dim manager = db.NewManager()
        Dim kds As Data_KDSTransactionDetail = DisplayedBill()
        Dim resultText As String = ""

        ' Cancelling stores status 4 and the cancelling staff, and copies the bill to
        ' OrderTransaction. The day's list then leaves it out, so the list is empty.
        Assert.True(manager.KDS_CancelTransaction(kds, resultText), resultText)

        Dim row As DataRow = db.Query("Select * From KDSTransactionDetailFront Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows(0)
        Assert.Equal(4, CInt(row("KDSStatus")))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("CancelStaffID")))
        Assert.Equal(4, kds.KDSStatus)
        Assert.Equal(1, db.Query("Select * From OrderTransaction Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows.Count)
        Dim list As List(Of Data_KDSTransactionDetail) = Nothing
        Assert.True(manager.KDS_GetTransactionList(list, FrontDatabase.ShopID, Date.Today, resultText), resultText)
        Assert.Empty(list)
    End Sub

    <Fact>
    Public Sub RedirectPrinter_SetAndClearTheKDSTemporaryPrinter()
        db.Execute("Insert Into Printers(PrinterID, PrinterName) Values(3, 'Kitchen 2'), (4, 'Bar')")
        Dim manager = db.NewManager()
        Dim redirect As Data_RedirectPrinterTo = Nothing
        Dim resultText As String = ""
        ' Before any redirect, the check returns False and the last printer ID is 0.
        Assert.False(manager.RedirectPrinter_IsKDSRedirectToPrinter(redirect))
        Assert.Equal(0, manager.RedirectPrinter_GetLastKDSRedirectToPrinterID())

        ' Redirecting to printer 3 and then to 4 leaves one history row without a ClearDateTime,
        ' and that row points to printer 4, Bar.
        Assert.True(manager.RedirectPrinter_SetKDSToTemporaryPrinter(3, resultText), resultText)
        Assert.True(manager.RedirectPrinter_SetKDSToTemporaryPrinter(4, resultText), resultText)

        Assert.True(manager.RedirectPrinter_IsKDSRedirectToPrinter(redirect))
        Assert.Equal(4, redirect.PrinterID)
        Assert.Equal("Bar", redirect.PrinterName)
        Assert.Equal(1, db.Query("Select * From KDS_RedirectPrinterHistory Where ClearDateTime Is Null").Rows.Count)

        ' Clearing ends the redirect and records the clearing staff. The last printer ID still
        ' reads 4 afterwards.
        Assert.True(manager.RedirectPrinter_ClearKDSTemporaryPrinter(resultText), resultText)

        Assert.False(manager.RedirectPrinter_IsKDSRedirectToPrinter(redirect))
        Assert.Equal(4, manager.RedirectPrinter_GetLastKDSRedirectToPrinterID())
        Assert.Equal(FrontDatabase.StaffID, CInt(db.Query("Select ClearStaffID From KDS_RedirectPrinterHistory Where ToPrinterID = 4").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub KDS_SubmitAndPayTransactionWithPrepaid_PaysTheBillFromTheMembersBalanceAndPutsItOnTheDisplay()
        Dim manager = db.NewManager()
        ' The balance is 100 and the bill is 2 x 25 = 50.
        Dim detail As Data_TransactionDetail = PrepaidBill(manager, 100D)
        Dim previous, current As Decimal
        Dim resultText As String = ""

        ' After paying, previous is 100 and current is 50. There is one payment of pay type 3, the
        ' prepaid type from PrepaidBill, for 50. The bill status is 2, member 7 is kept, and the
        ' bill is put on the display.
        Assert.True(manager.KDS_SubmitAndPayTransactionWithPrepaid(7, False, previous, current, detail, resultText), resultText)

        Assert.Equal({100D, 50D}, {previous, current})
        Assert.Equal(50D, CDec(db.Query("Select Balance From MemberPrepaid Where MemberID = 7").Rows(0)(0)))
        Dim pay As DataRow = db.Query("Select * From PayDetailFront Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID).Rows.Cast(Of DataRow)().Single()
        Assert.Equal({3D, 50D}, {CDec(pay("PayTypeID")), CDec(pay("PayPrice"))})
        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID).Rows(0)
        Assert.Equal(2, CInt(bill("TransactionStatusID")))
        Assert.Equal(7, CInt(bill("MemberDiscountID")))
        Assert.True(detail.IsPaymentComplete)
        Dim kds As DataRow = db.Query("Select * From KDSTransactionDetailFront").Rows.Cast(Of DataRow)().Single()
        Assert.Equal({detail.TransactionID, detail.ComputerID}, {CInt(kds("TransactionID")), CInt(kds("ComputerID"))})
    End Sub

    <Fact>
    Public Sub KDS_SubmitAndPayTransactionWithPrepaid_RefusesABalanceBelowTheBill()
        Dim manager = db.NewManager()
        ' A balance of 30 is below the bill of 50.
        Dim detail As Data_TransactionDetail = PrepaidBill(manager, 30D)
        Dim previous, current As Decimal
        Dim resultText As String = ""

        ' The call refuses with some text and leaves nothing half done: the balance stays 30,
        ' there is no payment, the bill stays open and there is no display row.
        Assert.False(manager.KDS_SubmitAndPayTransactionWithPrepaid(7, False, previous, current, detail, resultText))

        Assert.NotEmpty(resultText)
        Assert.Equal(30D, CDec(db.Query("Select Balance From MemberPrepaid Where MemberID = 7").Rows(0)(0)))
        Assert.Equal(0, db.Query("Select * From PayDetailFront").Rows.Count)
        Assert.Equal(CInt(TransactionStatus.Open), CInt(db.Query("Select TransactionStatusID From OrderTransactionFront").Rows(0)(0)))
        Assert.Equal(0, db.Query("Select * From KDSTransactionDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub KDSForWebService_AddTransactionAndOrder_WithAMemberCodeGivesTheBillTheMembersPriceGroupAndPaysFromPrepaid()
        ' Member code M07 belongs to member 7 in group 2.
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberGroupID) Values(7, 'M07', 'Ann', 'Lee', 2)")
        ' Group 2 has price group 4, which ended yesterday, and price group 5, which is valid from
        ' today. The bill takes 5.
        db.Execute("Insert Into MemberGroupPromotion(MemberGroupID, PriceGroupID, FromDate, ToDate) Values(2, 4, CurDate() - Interval 9 Day, CurDate() - Interval 1 Day), " &
                   "(2, 5, CurDate(), CurDate() + Interval 1 Day)")
        db.Execute("Insert Into MemberPrepaid(MemberID, Balance) Values(7, 200)")
        db.Execute("Insert Into PayType(PayTypeID, PayTypeName, IsPrepaid) Values(1, 'Cash', 0), (3, 'Prepaid', 1)")
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""

        ' The bill of 2 x 50 = 100 is paid from the balance of 200, which leaves 100. The bill
        ' ends with status 2, the member's name is in the result, and one row is added to the
        ' display.
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "M07", 1, Orders("F01", 2), kds, resultText), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID).Rows(0)
        Assert.Equal({7, 5, 2}, {CInt(bill("MemberDiscountID")), CInt(bill("MemberPriceGroupID")), CInt(bill("TransactionStatusID"))})
        Assert.Equal({7, 200, 100}, {kds.MemberID, CInt(kds.PreviousPrepaidAmount), CInt(kds.CurrentPrepaidAmount)})
        Assert.Equal("Ann Lee", kds.MemberFirstName & " " & kds.MemberLastName)
        Assert.Equal(1, db.Query("Select * From KDSTransactionDetailFront").Rows.Count)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Shared Function Orders(ByVal ParamArray codeAndAmount() As Object) As DataTable
        ' The arguments are read as pairs of code and amount, so their count has to be even. Each
        ' pair becomes one row of the ProductCode and Amount columns.
        Dim dt As New DataTable()
        dt.Columns.Add("ProductCode", GetType(String))
        dt.Columns.Add("Amount", GetType(Decimal))
        For i As Integer = 0 To codeAndAmount.Length - 1 Step 2
            dt.Rows.Add(codeAndAmount(i), codeAndAmount(i + 1))
        Next
        Return dt
    End Function

    ''' <summary>Member 7 with the given prepaid balance, and an open bill on table 5 with 2 x 25 of fried rice, read back.</summary>
    Private Function PrepaidBill(ByVal manager As Global.POSMainManageTransaction.POSMainManageTransaction, ByVal balance As Decimal) As Data_TransactionDetail
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName) Values(7, 'M07', 'Ann', 'Lee')")
        db.Execute("Insert Into MemberPrepaid(MemberID, Balance) Values(7, @p0)", balance)
        db.Execute("Insert Into PayType(PayTypeID, PayTypeName, IsPrepaid) Values(1, 'Cash', 0), (3, 'Prepaid', 1)")
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' The order price of 25 is written directly and differs from the ProductPrice of 50, so
        ' the 50 total for the bill comes from this row.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 1, 2, 25, 25, 1, 1)", detail.TransactionID, detail.ComputerID)
        Dim resultText As String = ""
        ' The bill is read again into the same detail object so that the payment sees order 1.
        Assert.True(manager.RefreshTransactionDetail(detail.TransactionID, detail.ComputerID, detail, resultText), resultText)
        Return detail
    End Function

    ''' <summary>A web-service bill on the kitchen display in the given status, started minutesAgo minutes ago.</summary>
    Private Function AddKDSBill(ByVal kdsStatus As Integer, ByVal minutesAgo As Integer, ByVal dtOrder As DataTable) As Data_KDSDetailForWebService
        Dim kds As Data_KDSDetailForWebService = Nothing
        Dim resultText As String = ""
        ' The bill is created through the web-service call. Its display row is then added
        ' directly, copying the bill's name, SaleDate and ShopID, with start staff 1 and a start
        ' time minutesAgo minutes back. The start time decides the order of the list.
        Assert.True(db.NewManager().KDSForWebService_AddTransactionAndOrder(1, 1, "", 1, dtOrder, kds, resultText), resultText)
        db.Execute("Insert Into KDSTransactionDetailFront(TransactionID, ComputerID, TransactionName, StartStaffID, StartDateTime, KDSStatus, SaleDate, ShopID) " &
                   "Select TransactionID, ComputerID, TransactionName, 1, Now() - Interval @p2 Minute, @p3, SaleDate, ShopID From OrderTransactionFront " &
                   "Where TransactionID = @p0 AND ComputerID = @p1", kds.TransactionID, kds.ComputerID, minutesAgo, kdsStatus)
        Return kds
    End Function

    ''' <summary>One bill on the display, read back by KDS_GetTransactionList, with the front state of the test staff.</summary>
    Private Function DisplayedBill() As Data_KDSTransactionDetail
        AddKDSBill(Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.InComplete, 1, Orders("F01", 1))
        db.LoadFrontState()
        Dim list As List(Of Data_KDSTransactionDetail) = Nothing
        Dim resultText As String = ""
        ' Single fails unless exactly one bill is listed, which also confirms that an InComplete
        ' bill from today is shown.
        Assert.True(db.NewManager().KDS_GetTransactionList(list, FrontDatabase.ShopID, Date.Today, resultText), resultText)
        Return list.Single()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' POSHasKDSSystem is shared by every test, so it is switched off again here.
        clsUtilData.POSHasKDSSystem = False
        db.Dispose()
    End Sub
End Class
