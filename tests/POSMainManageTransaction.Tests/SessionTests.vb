''' <summary>Cashier sessions (open, amount, close, end of day, current sale, bank accounts) and the cash deposit check, through the public class.</summary>
Public Class SessionTests
    Implements IDisposable

    ''' <summary>
    ''' A new instance per test means each test gets a fresh database, a manager built on it and a
    ''' log reader.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager is made from this instance's db, so any setup done through db is seen by its
    ''' calls.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    Private ReadOnly standInLog As New StandInLogFile()
    ''' <summary>
    ''' Captured once when the test instance is built. Session, end-day and bill dates are written
    ''' and compared against this value, not against the machine clock.
    ''' </summary>
    Private ReadOnly today As Date = clsUtilData.POSCurrentDate

    ''' <summary>
    ''' Three calls are made. The first is cancelled at the amount dialog and opens nothing, the
    ''' second opens session 1 with 500, and the third runs with no dialog answered and finds that
    ''' open session.
    ''' </summary>
    <Fact>
    Public Sub Session_OpenOrGetCurrentSession_OpensWithTheOpeningCashThenFindsIt()
        Assert.False(Answering(Function() manager.Session_OpenOrGetCurrentSession(), Press("frmSessionAmount", "btnCancel")))
        Assert.Equal(0, db.Query("Select * From Session").Rows.Count)

        Assert.True(Answering(Function() manager.Session_OpenOrGetCurrentSession(),
                              Answer("frmSessionAmount", Sub(f)
                                                             Control(Of NumericUpDown)(f, "nudAmount").Value = 500
                                                             Control(Of Button)(f, "btnOK").PerformClick()
                                                         End Sub)))
        ' No answers are given here, so success shows that the open session was found without
        ' asking again.
        Assert.True(manager.Session_OpenOrGetCurrentSession())

        Dim session As DataRow = db.Query("Select * From Session").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(1, CInt(session("SessionID")))
        Assert.Equal(today, CDate(session("SessionDate")))
        Assert.Equal(500D, CDec(session("OpenSessionAmount")))
        Assert.Equal(FrontDatabase.StaffID, CInt(session("OpenStaffID")))
        Assert.True(IsDBNull(session("CloseSessionDateTime")))
        ' Opening a session also leaves an end-day row for the date with IsEndDay 0.
        Assert.Equal(0, CInt(db.Query("Select IsEndDay From SessionEndDayDetail Where SessionDate = @p0", today).Rows(0)(0)))
        Assert.Equal(1, clsUtilData.POSCurrentSessionID)
        ' The log is expected to record the cash drawer being opened when the session opens.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("OpenCashDrawer"))
    End Sub

    ''' <summary>
    ''' With the bank-account feature on, closing the session writes one SessionBankAccount row from
    ''' the session's open amount and its paid bills. Here 500 opened and one 250 bill give 500 and
    ''' 250.
    ''' </summary>
    <Fact>
    Public Sub Session_CloseCurrentSession_ClosesTheSessionAndMakesItsBankAccount()
        db.Execute("Update ProductLevel Set HasBankAccountFeature = 1")
        db.LoadFrontState()
        db.OpenSession(500)
        AddPaidBill(250)
        ' Closing needs the POS_CloseSession permission for the staff.
        db.GrantPermission("POS_CloseSession")
        Dim resultText As String = ""

        Assert.True(manager.Session_CloseCurrentSession(resultText), resultText)

        Dim session As DataRow = db.Query("Select * From Session").Rows(0)
        Assert.Equal(FrontDatabase.StaffID, CInt(session("CloseStaffID")))
        Assert.False(IsDBNull(session("CloseSessionDateTime")))
        Dim account As DataRow = db.Query("Select * From SessionBankAccount").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(1, CInt(account("SessionID")))
        Assert.Equal(500D, CDec(account("OpenSessionAmount")))
        Assert.Equal(250D, CDec(account("TotalSaleAmount")))
        ' The close print is expected in the log with the closed session's id.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintCloseSession") AndAlso l.Contains("SessionID=1"))
    End Sub

    <Fact>
    Public Sub Session_EditSessionAmount_ChangesTheOpeningCash()
        ' The session opened with 500 is changed to 750 through the same amount dialog that is
        ' used when opening.
        db.OpenSession(500)

        Answering(Sub() manager.Session_EditSessionAmount(),
                  Answer("frmSessionAmount", Sub(f)
                                                 Control(Of NumericUpDown)(f, "nudAmount").Value = 750
                                                 Control(Of Button)(f, "btnOK").PerformClick()
                                             End Sub))

        Assert.Equal(750D, CDec(db.Query("Select OpenSessionAmount From Session").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' After the confirm, the open session gets a close time, and today's end-day row is marked
    ''' with IsEndDay 1, the staff and the computer. The test never closes the session itself.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_ClosesTheSessionAndEndsTheDay()
        db.OpenSession(500)
        db.GrantPermission("POS_EndDay")
        Dim resultText As String = ""

        Assert.True(Answering(Function() manager.Session_EndCurrentDay(resultText), Press("frmPOSConfirm", "btnYes")), resultText)

        Assert.False(IsDBNull(db.Query("Select CloseSessionDateTime From Session").Rows(0)(0)))
        Dim endDay As DataRow = db.Query("Select * From SessionEndDayDetail Where SessionDate = @p0", today).Rows(0)
        Assert.Equal(1, CInt(endDay("IsEndDay")))
        Assert.Equal(FrontDatabase.StaffID, CInt(endDay("EndDayStaffID")))
        Assert.Equal(FrontDatabase.ComputerID, CInt(endDay("EndDayComputerID")))
    End Sub

    ''' <summary>
    ''' Two tables each take one product, are sent to the kitchen, paid, left and closed before the
    ''' session closes. Ending the day must then leave no front bill and two receipts in status 2.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_EndsADayOfPaidBillsWhoseTablesWereClosed()
        db.AddProduct(10, "P10", "Pad Thai", 60)
        db.AddCashAndReceipt()
        db.GrantPermission("POS_CloseSession")
        db.GrantPermission("POS_EndDay", 2)
        db.OpenSession(500)
        Dim resultText As String = ""
        ' Each bill is paid, its table left (served closed) and then closed, as the front end does.
        For Each tableID As Integer In {5, 6}
            Dim bill As Data_TransactionDetail = db.OpenBill(manager, tableID)
            Dim payComplete As Boolean
            Assert.True(manager.AddNewProduct(10, 1, 0, bill, resultText), resultText)
            Assert.True(manager.SubmitOrderToKitchen(bill, resultText), resultText)
            Assert.True(manager.FastPayTransaction(bill, New Data_PaymentResult, payComplete, resultText), resultText)
            Assert.True(manager.LeaveTableAfterAccess(bill, resultText), resultText)
            Assert.True(manager.CloseTable(tableID, resultText), resultText)
        Next
        Assert.True(manager.Session_CloseCurrentSession(resultText), resultText)

        Assert.True(Answering(Function() manager.Session_EndCurrentDay(resultText), Press("frmPOSConfirm", "btnYes")), resultText)

        Assert.Equal(1, CInt(db.Query("Select IsEndDay From SessionEndDayDetail Where SessionDate = @p0", today).Rows(0)(0)))
        ' An empty OrderTransactionFront shows that every paid bill was moved out of the front
        ' table by the end of day.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal({2, 2}, db.Query("Select TransactionStatusID From OrderTransaction Where ReceiptID <> 0").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>
    ''' Two refusals come in turn: first a still-open session of computer 2 on the same date, named
    ''' in the text as (POS 2); then, once that is closed, a front bill in status 1 with orders.
    ''' Neither refusal closes this computer's session or ends the day.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_IsRefusedWhileAnotherComputerOrABillIsStillOpen()
        db.OpenSession(500)
        ' Its close time is left empty, so this session of computer 2 counts as open.
        db.Execute("Insert Into Session(SessionID, ComputerID, ProductLevelID, SessionDate) Values(1, 2, 1, @p0)", today)
        Dim resultText As String = ""

        Assert.False(manager.Session_EndCurrentDay(resultText))
        Assert.Contains("(POS 2)", resultText)

        db.Execute("Update Session Set CloseSessionDateTime = Now() Where ComputerID = 2")
        ' Bill 7 is today's, on this computer, with TransactionStatusID 1 and HasOrder 1; this is
        ' the case the second refusal reports.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, HasOrder) Values(7, 1, 1, @p0, 1, 1)", today)
        Assert.False(manager.Session_EndCurrentDay(resultText))
        Assert.Contains("ยังมีรายการที่ยังไม่ได้เก็บเงิน", resultText)

        ' Both refusals happen before anything is written: this computer's session is still open
        ' and IsEndDay is still 0.
        Assert.True(IsDBNull(db.Query("Select CloseSessionDateTime From Session Where ComputerID = 1").Rows(0)(0)))
        Assert.Equal(0, CInt(db.Query("Select IsEndDay From SessionEndDayDetail").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' For a past date with no session, AutoCloseEndDay creates one session dated that day, already
    ''' closed, and marks that day ended.
    ''' </summary>
    <Fact>
    Public Sub Session_AutoCloseEndDay_CreatesAClosedSessionAndEndsThatDay()
        Dim yesterday As Date = today.AddDays(-1)
        Dim resultText As String = ""

        Assert.True(manager.Session_AutoCloseEndDay(yesterday, resultText), resultText)

        Dim session As DataRow = db.Query("Select * From Session").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(yesterday, CDate(session("SessionDate")))
        Assert.False(IsDBNull(session("CloseSessionDateTime")))
        Assert.Equal(1, CInt(db.Query("Select IsEndDay From SessionEndDayDetail Where SessionDate = @p0", yesterday).Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' The stale 9000 and 3000 in the setting must be replaced by values computed from the current
    ''' session when the open session is fetched.
    ''' </summary>
    <Fact>
    Public Sub Session_OpenOrGetCurrentSession_CountsTheCashHeldAgainFromTheSessionsCashPaymentsWhenOnlyTheSessionCounts()
        db.OpenSession(500)
        clsUtilData.POSDepositCashSetting = New clsUtilData.DepositCashSetting_Data With {.HasDepositCashFeature = True, .CalculateOnlyInCurrentSession = True,
                                                                                        .CurrentCashSaleAmount = 9000, .CurrentDepositAmount = 3000}
        ' Bill 1 paid 200 cash and 50 by card in session 1; bill 2 paid 120 cash, still also in the front tables; bill 3 in session 2.
        For Each table As String In {"OrderTransaction", "OrderTransactionFront"}
            db.Execute("Insert Into " & table & "(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, SessionID, CloseComputerID) " &
                       "Values(2, 1, 1, @p0, 2, 1, 1)", today)
        Next
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, SessionID, CloseComputerID) " &
                   "Values(1, 1, 1, @p0, 2, 1, 1), (3, 1, 1, @p0, 2, 2, 1)", today)
        db.Execute("Insert Into PayDetail(TransactionID, ComputerID, PayDetailID, PayTypeID, PayPrice) Values(1, 1, 1, 1, 200), (1, 1, 2, 2, 50), (2, 1, 1, 1, 120), (3, 1, 1, 1, 1000)")
        db.Execute("Insert Into PayDetailFront(TransactionID, ComputerID, PayDetailID, PayTypeID, PayPrice) Values(2, 1, 1, 1, 120)")

        Assert.True(manager.Session_OpenOrGetCurrentSession())

        ' 320 = 200 cash from bill 1 + 120 cash from bill 2. The 50 of PayTypeID 2 is left out,
        ' bill 3's 1000 is in session 2, and bill 2's 120 counts once although it sits in both
        ' PayDetail and PayDetailFront.
        Assert.Equal(320D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)
        ' No deposit is recorded in this test, so the stale 3000 becomes 0.
        Assert.Equal(0D, clsUtilData.POSDepositCashSetting.CurrentDepositAmount)
    End Sub

    ''' <summary>
    ''' With checker system 2, the OrderProcessDetailFront rows of today's bill 1 move to
    ''' OrderProcessDetail, while yesterday's bill 9 keeps its row in the front table.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_WithCheckerSystem2_MovesTheDaysOrderProcessRowsToTheRealTable()
        db.Execute("Update ProductLevel Set HasCheckerSystem = 2")
        db.LoadFrontState()
        AddDayAndYesterdayBills()
        db.Execute("Insert Into OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, ShopID, ProcessStatus) Values(1, 1, 1, 1, 2), (1, 1, 2, 1, 1), (9, 1, 1, 1, 2)")

        EndTheDay()

        ' Each value joins TransactionID, OrderDetailID and ProcessStatus, so this checks that
        ' both of bill 1's rows keep their statuses, 2 and 1.
        Assert.Equal({"1-1-2", "1-2-1"}, Rows("Select Concat(TransactionID, '-', OrderDetailID, '-', ProcessStatus) From OrderProcessDetail Order By OrderDetailID"))
        Assert.Equal({"9"}, Rows("Select TransactionID From OrderProcessDetailFront"))
    End Sub

    ''' <summary>
    ''' With checker system 3 and a day closed by AutoCloseEndDay, everything of bill 4, dated
    ''' yesterday, moves from the three KDS front tables to the real ones. Everything of bill 5,
    ''' dated today, stays.
    ''' </summary>
    <Fact>
    Public Sub Session_AutoCloseEndDay_WithCheckerSystem3_MovesThatDaysKitchenDisplayHeadersAndRowsToTheRealTables()
        db.Execute("Update ProductLevel Set HasCheckerSystem = 3")
        db.LoadFrontState()
        Dim yesterday As Date = today.AddDays(-1)
        ' @p0 is yesterday and @p1 is today, giving bill 4 the closed day's date and bill 5 the
        ' current one.
        db.Execute("Insert Into KDSTransactionDetailFront(TransactionID, ComputerID, ShopID, SaleDate, KDSStatus, TransactionName) Values(4, 1, 1, @p0, 3, 'Q4'), (5, 1, 1, @p1, 1, 'Q5')",
                   yesterday, today)
        db.Execute("Insert Into KDS_OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, TableID) Values(4, 1, 1, 2), (4, 1, 2, 2), (5, 1, 1, 3)")
        db.Execute("Insert Into KDS_OrderProcessHeaderFront(TransactionID, ComputerID, TransactionReferenceNo, IsPaid) Values(4, 1, 'R4', 1), (5, 1, 'R5', 0)")
        Dim resultText As String = ""

        Assert.True(manager.Session_AutoCloseEndDay(yesterday, resultText), resultText)

        Assert.Equal({"4-3"}, Rows("Select Concat(TransactionID, '-', KDSStatus) From KDSTransactionDetail"))
        Assert.Equal({"4-1", "4-2"}, Rows("Select Concat(TransactionID, '-', OrderDetailID) From KDS_OrderProcessDetail Order By OrderDetailID"))
        Assert.Equal({"5"}, Rows("Select TransactionID From KDSTransactionDetailFront"))
        Assert.Equal({"5"}, Rows("Select TransactionID From KDS_OrderProcessDetailFront"))
        Assert.Equal({"4-R4"}, Rows("Select Concat(TransactionID, '-', TransactionReferenceNo) From KDS_OrderProcessHeader"))
        Assert.Equal({"5"}, Rows("Select TransactionID From KDS_OrderProcessHeaderFront"))
    End Sub

    ''' <summary>
    ''' With e-vouchers on, today's bill 1 moves its EVoucher_UseInfoFront row to EVoucher_UseInfo,
    ''' and yesterday's bill 9 keeps its front row.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_WithEVouchers_MovesTheDaysVoucherUseToTheRealTable()
        clsUtilData.POSEVoucherSetting = New clsUtilData.EVoucherSetting_Data With {.HasEVoucherFeature = True}
        AddDayAndYesterdayBills()
        db.Execute("Insert Into EVoucher_UseInfoFront(TransactionID, ComputerID) Values(1, 1), (9, 1)")

        EndTheDay()

        Assert.Equal({"1"}, Rows("Select TransactionID From EVoucher_UseInfo"))
        Assert.Equal({"9"}, Rows("Select TransactionID From EVoucher_UseInfoFront"))
    End Sub

    ''' <summary>
    ''' With this end-day property value, ending the day is refused until a document of type 24 with
    ''' status 2, dated today, exists. Once that row is inserted, EndTheDay succeeds.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_WaitsForTheDaysStockCountWhenTheEndDayPropertyAsksForIt()
        ' The property id comes from the enum, and LoadFrontState must follow so that the property
        ' is read.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyTextValue) Values(@p0, '1|')",
                   CInt(POSSessionModule.POSProgramPropertyEnum.SmallmartProgramKeyEnum.SessionEndDayPropertyData))
        db.LoadFrontState()
        db.OpenSession()
        Dim resultText As String = ""

        Assert.False(manager.Session_EndCurrentDay(resultText))
        Assert.Contains("ยังไม่ได้มีการนับสต๊อกสินค้าในวันนี้", resultText)

        db.Execute("Insert Into Document(DocumentID, ShopID, DocumentDate, DocumentStatus, DocumentTypeID, ProductLevelID) Values(1, 1, @p0, 2, 24, 0)", today)
        EndTheDay()
    End Sub

    ''' <summary>
    ''' Order 1 already has a discount row. Ending the day is expected to add one for order 2, which
    ''' was added after payment, and none for the voided order 3, giving rows 1 and 2.
    ''' </summary>
    <Fact>
    Public Sub Session_EndCurrentDay_WithBuffetOrdersAfterPayment_GivesAPaidBillsLaterOrdersTheirDiscountRows()
        clsUtilData.POSBuffet_AddOrderAfterPaidTransaction = 1
        ' Bill 6, paid yesterday and still in the front tables: order 1 paid, order 2 added after payment, order 3 voided.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, ReceiptID) Values(6, 1, 1, @p0, 2, 6)", today.AddDays(-1))
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, Amount, Price, OrderStatusID) Values(1, 6, 1, 1, 100, 1), (2, 6, 1, 1, 50, 1), (3, 6, 1, 1, 70, @p0)",
                   CInt(OrderStatus.Void))
        db.Execute("Insert Into OrderDiscountDetailFront(TransactionID, ComputerID, OrderDetailID) Values(6, 1, 1)")

        EndTheDay()

        Assert.Equal({"1", "2"}, Rows("Select OrderDetailID From OrderDiscountDetailFront Where TransactionID = 6 Order By OrderDetailID"))
    End Sub

    <Fact>
    Public Sub Session_EndCurrentDay_WithRedeemPoints_VoidsThePointsHeldOnTheDaysUnpaidBills()
        ' Dispose resets both of these shared settings so they do not carry into other tests.
        clsUtilData.POSHasRedeemPoint = True
        clsUtilData.POSCurrentInterface = ShopType.Restaurant
        ' Bill 1 paid today; bill 3 held today (dine-in without a table, so it does not stop the day); bill 8 held yesterday.
        AddDayAndYesterdayBills()
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, TableID, SaleMode) Values(3, 1, 1, @p0, @p2, 0, 1), (8, 1, 1, @p1, @p2, 0, 1)",
                   today, today.AddDays(-1), CInt(TransactionStatus.HoldOrder))
        db.Execute("Insert Into DiscountFromRedeemPoint(TransactionID, ComputerID, MemberID, RedeemPoint, DiscountAmount) Values(1, 1, 5, 100, 10), (3, 1, 5, 200, 20), (8, 1, 5, 300, 30)")

        EndTheDay()

        ' Only bill 3's 200-point row is removed. Bill 1 is paid and bill 8 is held on yesterday's
        ' date, so only the held bill of the day being ended loses its points.
        Assert.Equal({"1", "8"}, Rows("Select TransactionID From DiscountFromRedeemPoint Order By TransactionID"))
    End Sub

    ''' <summary>
    ''' One message is expected, holding the open amount 500.00, the count of the two session bills
    ''' and their total, 250 + 120 = 370.00.
    ''' </summary>
    <Fact>
    Public Sub Session_DisplayCurrentSale_ShowsTheSessionsBillsAndTotal()
        db.OpenSession(500)
        AddPaidBill(250)
        AddPaidBill(120)
        db.GrantPermission("POS_ViewCurrentSaleAndSession")
        Dim shown As New List(Of String)
        Dim resultText As String = ""

        Assert.True(Answering(Function() manager.Session_DisplayCurrentSale(resultText),
                              ReadMessage(shown)))

        Assert.Contains("Open amount: 500.00", shown.Single())
        Assert.Contains("Bills: 2", shown.Single())
        Assert.Contains("Total sale: 370.00", shown.Single())
    End Sub

    ''' <summary>
    ''' Accounts for sessions 1, 2 and 3 sit three days ago, yesterday and today, with statuses 1, 0
    ''' and 1. An empty status lists every status in the date range, while status 1 keeps only
    ''' accounts 1 and 3 in the wider range.
    ''' </summary>
    <Fact>
    Public Sub Session_SearchSessionBankAccountInfoList_ListsTheShopsAccountsOfTheDatesAndStatus()
        AddAccount(1, today.AddDays(-3), "1")
        AddAccount(2, today.AddDays(-1), "0")
        AddAccount(3, today, "1")

        Dim found = manager.Session_SearchSessionBankAccountInfoList(today.AddDays(-3), today.AddDays(-1), "")
        Assert.Equal({1, 2}, found.Select(Function(a) a.AccountID).ToArray())
        found = manager.Session_SearchSessionBankAccountInfoList(today.AddDays(-3), today, "1")
        Assert.Equal({1, 3}, found.Select(Function(a) a.AccountID).ToArray())
    End Sub

    <Fact>
    Public Sub Session_GetSessionBankAccountInfo_ReadsTheAccount()
        AddAccount(4, today, "0")

        ' Session 4's row holds TotalSaleAmount 400, because AddAccount sets 100 per session id.
        Dim info As Data_SessionAccountInfo = manager.Session_GetSessionBankAccountInfo(4, FrontDatabase.ShopID)

        Assert.Equal(4, info.SessionID)
        Assert.Equal(today, info.SessionDate)
        Assert.Equal(400D, info.TotalSaleAmount)
        ' A session with no account row gives Nothing rather than an error.
        Assert.Null(manager.Session_GetSessionBankAccountInfo(5, FrontDatabase.ShopID))
    End Sub

    ''' <summary>
    ''' This overload reads account 6 from the database, returns it through info and prints it; the
    ''' log line carries the account id and the printing staff.
    ''' </summary>
    <Fact>
    Public Sub Session_PrintSessionAccountInformation_PrintsTheAccountItReads()
        AddAccount(6, today, "0")
        Dim info As Data_SessionAccountInfo = Nothing
        Dim resultText As String = ""

        Assert.True(manager.Session_PrintSessionAccountInformation(6, FrontDatabase.ShopID, FrontDatabase.StaffID, info, resultText), resultText)

        Assert.Equal(600D, info.TotalSaleAmount)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintSessionAccountInformation") AndAlso l.Contains("AccountID=6") AndAlso l.Contains("PrintStaffID=1"))
    End Sub

    ''' <summary>
    ''' This overload prints the object it is given, and no database row exists for account 8, so
    ''' the log shows the object's own values.
    ''' </summary>
    <Fact>
    Public Sub Session_PrintSessionAccountInformation_PrintsTheAccountGiven()
        Dim info As New Data_SessionAccountInfo With {.AccountID = 8, .AccountShopID = FrontDatabase.ShopID, .SessionID = 8, .TotalSaleAmount = 800}
        Dim resultText As String = ""

        Assert.True(manager.Session_PrintSessionAccountInformation(FrontDatabase.StaffID, info, resultText), resultText)

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintSessionAccountInformation") AndAlso l.Contains("AccountID=8") AndAlso l.Contains("TotalSaleAmount=800"))
    End Sub

    ''' <summary>
    ''' The dialog appears only when the cash sale is strictly above the limit. Against a limit of
    ''' 3000, cash sales of 2000 and 3000 show nothing and leave the amount unchanged. A cash sale
    ''' of 5000 shows the dialog, and depositing 3000 moves it from cash sale to deposit: 5000 −
    ''' 3000 = 2000.
    ''' </summary>
    <Fact>
    Public Sub DepositCash_CheckForDepositCash_AsksOnlyAboveTheLimitAndMovesTheDeposit()
        SetDepositCash(3000, 2000)
        Assert.False(Shows("frmDepositCash", Sub() manager.DepositCash_CheckForDepositCash()))
        SetDepositCash(3000, 3000)
        Assert.False(Shows("frmDepositCash", Sub() manager.DepositCash_CheckForDepositCash()))
        Assert.Equal(3000D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)

        SetDepositCash(3000, 5000)
        Answering(Sub() manager.DepositCash_CheckForDepositCash(),
                  Answer("frmDepositCash", Sub(f)
                                               Control(Of TextBox)(f, "txtDepositAmount").Text = "3000"
                                               Control(Of Button)(f, "xcmdOk").PerformClick()
                                           End Sub))
        Assert.Equal(2000D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)
        Assert.Equal(3000D, clsUtilData.POSDepositCashSetting.CurrentDepositAmount)
    End Sub

    ''' <summary>
    ''' Cancel at the deposit dialog counts one skip for this computer and leaves both amounts
    ''' unchanged.
    ''' </summary>
    <Fact>
    Public Sub DepositCash_CheckForDepositCash_CancelCountsASkip()
        SetDepositCash(3000, 5000)

        Answering(Sub() manager.DepositCash_CheckForDepositCash(), Press("frmDepositCash", "xcmdCancel"))

        Assert.Equal(1, CInt(db.Query("Select SkipNumber From DepositSkipTransaction Where ComputerID = @p0", FrontDatabase.ComputerID).Rows(0)(0)))
        Assert.Equal(5000D, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount)
        Assert.Equal(0D, clsUtilData.POSDepositCashSetting.CurrentDepositAmount)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>A bill paid in session 1 on this computer, already moved to the real table.</summary>
    Private Sub AddPaidBill(ByVal paid As Decimal)
        ' The new TransactionID is the current row count plus one, so successive calls give 1, 2
        ' and so on. ReceiptID repeats that id, and ReceiptPayPrice holds the paid amount that is
        ' counted as sale.
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, ReceiptID, ReceiptPayPrice, SessionID, CloseComputerID) " &
                   "Values(@p0, @p1, @p2, @p3, 2, @p0, @p4, 1, @p1)",
                   CInt(db.Query("Select Count(*) + 1 From OrderTransaction").Rows(0)(0)), FrontDatabase.ComputerID, FrontDatabase.ShopID, today, paid)
    End Sub

    ''' <summary>Bill 1 of today and bill 9 of yesterday, both paid and in the real tables.</summary>
    Private Sub AddDayAndYesterdayBills()
        ' Today's bill 1 and yesterday's bill 9 let each end-of-day test check that only the day
        ' being ended is moved.
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID) Values(1, 1, 1, @p0, 2), (9, 1, 1, @p1, 2)",
                   today, today.AddDays(-1))
    End Sub

    ''' <summary>Ends today through the public class (the session open, the permission given and the question confirmed); no
    ''' end-of-day job logs an error.</summary>
    Private Sub EndTheDay()
        ' Opens a session only if none is open, so tests that already opened one keep it. The
        ' empty ErrorDetail check catches end-of-day jobs that fail without making the call itself
        ' fail.
        If clsUtilData.POSCurrentSessionID = 0 Then db.OpenSession()
        db.GrantPermission("POS_EndDay")
        Dim resultText As String = ""
        Assert.True(Answering(Function() manager.Session_EndCurrentDay(resultText), Press("frmPOSConfirm", "btnYes")), resultText)
        Assert.Equal(0, db.Query("Select * From ErrorDetail").Rows.Count)
    End Sub

    Private Function Rows(ByVal sql As String) As String()
        ' Returns the first column of each row as text, in the query's order, for compact equality
        ' checks.
        Return db.Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    Private Sub AddAccount(ByVal sessionID As Integer, ByVal sessionDate As Date, ByVal status As String)
        ' AccountID and SessionID are both set to the session id, and TotalSaleAmount is 100 times
        ' it, so AddAccount(6, ...) gives 600.
        db.Execute("Insert Into SessionBankAccount(AccountID, ShopID, SessionID, ComputerID, SessionDate, OpenSessionAmount, TotalSaleAmount, AccountStatus) Values(@p0, @p1, @p0, @p2, @p3, 0, @p4, @p5)",
                   sessionID, FrontDatabase.ShopID, FrontDatabase.ComputerID, sessionDate, sessionID * 100, status)
    End Sub

    Private Shared Sub SetDepositCash(ByVal limit As Decimal, ByVal cashSale As Decimal)
        ' A new setting object is made each time, so CurrentDepositAmount and the other fields
        ' start from their defaults rather than from the last test.
        clsUtilData.POSDepositCashSetting = New clsUtilData.DepositCashSetting_Data With {.HasDepositCashFeature = True, .DepositAmount = limit, .CurrentCashSaleAmount = cashSale}
    End Sub


    ''' <summary>
    ''' The clsUtilData settings are shared across tests, so each one a test in this class changes
    ''' is put back before the database is released.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        clsUtilData.POSDepositCashSetting = New clsUtilData.DepositCashSetting_Data()
        clsUtilData.POSEVoucherSetting = New clsUtilData.EVoucherSetting_Data()
        clsUtilData.POSBuffet_AddOrderAfterPaidTransaction = 0
        clsUtilData.POSHasRedeemPoint = False
        clsUtilData.POSCurrentInterface = Nothing
        clsUtilData.POSCurrentSessionID = 0
        clsUtilData.POSCurrentSessionDate = Nothing
        db.Dispose()
    End Sub
End Class
