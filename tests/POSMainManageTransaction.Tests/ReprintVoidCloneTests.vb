''' <summary>
''' Reprinting and voiding paid receipts, copying a voided receipt into a new bill (also as a back sale) and changing
''' products from a paid receipt, through the public class and their dialogs; and the receipt copies dialog (frmNoCopy).
''' Closed receipts are written straight into the real tables (OrderTransaction, OrderDetail).
''' </summary>
Public Class ReprintVoidCloneTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own database and log, and
    ''' Dispose runs after each test.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly standInLog As New StandInLogFile()

    Public Sub New()
        ' Every staff row gets the password "pw", so Authorizing and the authorize dialogs can
        ' sign in as S1.
        db.Execute("Update Staffs Set StaffPassword = 'pw'")
        db.Execute("Insert Into ProductDept(ProductDeptID, ProductDeptCode, ProductDeptName, ProductGroupID) Values(10, 'D10', 'Food', 1)")
        ' Department 10 and products 1 and 2 are the ones AddReceipt's order lines refer to.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductSet, ProductActivate, Deleted) Values(1, 'F01', 'Fried rice', 10, 0, 1, 0), (2, 'B01', 'Iced tea', 10, 0, 1, 0)")
    End Sub

    <Fact>
    Public Sub ReprintTransaction_PrintsThePickedReceiptAgain()
        ' RePrintBillOption 1 allows a reprint with no authorize dialog; only frmSelectReceipt is
        ' answered. The refusal test shows the default setting refuses.
        db.Execute("Update ComputerName Set RePrintBillOption = 1")
        db.LoadFrontState()
        AddReceipt(100, 2, 0)
        ' resultText starts as "x", so the empty string asserted below proves the method cleared
        ' it on success.
        Dim resultText As String = "x"

        ' Answering returns the method's result. resultText is passed as the assertion message so
        ' that a failure shows the reason.
        Assert.True(Answering(Function() db.NewManager().ReprintTransaction(resultText), PickReceipt(0)), resultText)

        Assert.Equal("", resultText)
        ' "100:4:1:" means transaction 100, front function 4, print staff 1 and an empty reason.
        ' An empty reason prints as nothing because DBNull and "" both give an empty string.
        Assert.Equal({"100:4:1:"}, PrintHistory())
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReprintAndVoid.ReprintTransaction") AndAlso l.Contains("TransactionID=100"))
    End Sub

    <Fact>
    Public Sub ReprintTransaction_WithOption2AStaffAuthorizesWithTheRequiredNote()
        ' Option 2 needs authorization and RequiredNoteForReprintTransaction needs a reason.
        ' frmPOSAuthorize is therefore answered first, with a reason, and frmSelectReceipt second.
        db.GrantPermission("RePrintBillDetail")
        db.Execute("Update ComputerName Set RePrintBillOption = 2")
        db.Execute("Update ProductLevel Set RequiredNoteForReprintTransaction = 1")
        db.LoadFrontState()
        AddReceipt(100, 2, 0)
        Dim resultText As String = ""

        Assert.True(Answering(Function() db.NewManager().ReprintTransaction(resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                        Control(Of TextBox)(f, "txtStaffCode").Text = "S1"
                                                        Control(Of TextBox)(f, "txtPassword").Text = "pw"
                                                        Control(Of TextBox)(f, "txtReason").Text = "Lost the receipt"
                                                        Control(Of Button)(f, "btnOK").PerformClick()
                                                    End Sub), PickReceipt(0)), resultText)

        ' The reason typed in the authorize dialog is stored as the fourth field, the PrintReason.
        Assert.Equal({"100:4:1:Lost the receipt"}, PrintHistory())
    End Sub

    <Fact>
    Public Sub ReprintTransaction_RefusedByTheComputerOrForAVoidedReceipt()
        Dim resultText As String = ""
        ' With the default setting the call refuses before any dialog, because no answers are
        ' given.
        Assert.False(db.NewManager().ReprintTransaction(resultText))
        Assert.Equal("โปรแกรมไม่อนุญาตให้พิมพ์ใบเสร็จซ้ำ", resultText)

        db.Execute("Update ComputerName Set RePrintBillOption = 1")
        db.LoadFrontState()
        ' Status 5 is the status a void writes, as the next test checks. Reprinting such a receipt
        ' is refused after it is picked, and nothing is printed.
        AddReceipt(100, 5, 0)
        Assert.False(Answering(Function() db.NewManager().ReprintTransaction(resultText), PickReceipt(0)))
        Assert.Contains("Only a paid receipt can be reprinted.", resultText)
        Assert.Empty(PrintHistory())
    End Sub

    <Fact>
    Public Sub VoidTransaction_VoidsThePickedReceipt()
        AddReceipt(100, 2, 0)
        Dim resultText As String = "x"

        ' Voiding sets status 5 and stamps the void staff and time. It also logs a void receipt
        ' print for transaction 100.
        Assert.True(Answering(Function() db.NewManager().VoidTransaction(resultText), PickReceipt(0)), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransaction Where TransactionID = 100").Rows(0)
        Assert.Equal(5, CInt(bill("TransactionStatusID")))
        Assert.Equal(FrontDatabase.StaffID, CInt(bill("VoidStaffID")))
        Assert.False(IsDBNull(bill("VoidTime")))
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReprintAndVoid.PrintVoidReceipt") AndAlso l.Contains("TransactionID=100"))
    End Sub

    <Fact>
    Public Sub VoidTransaction_ClosesItsConnectionToTheSecondDatabaseAfterSendingSales()
        ' Receipt account type 4 sends the unsent pick sales to the second database of program property 30 ("host|database").
        AddReceipt(100, 2, 0)
        ' One unsent pick row (AlreadySyncData 0) for this shop and the current sale date gives
        ' the void something to send.
        db.Execute("Insert Into PickTransactionDetail(AlreadySyncData, ProductLevelID, SaleDate) Values(0, @p0, @p1)", FrontDatabase.ShopID, clsUtilData.POSCurrentDate)
        ' Property 30 holds "host|database". It points at the same server's information_schema, so
        ' the second connection can open without another server.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue, PropertyTextValue) Values(30, 0, @p0)", db.Conn.DataSource & "|information_schema")
        db.LoadFrontState()
        ' Dispose resets this shared static to Nothing.
        clsUtilData.POS2ReceiptAccountType = ReceiptAccountType._4_SEND_SALE_TO_2ND_DB
        Dim resultText As String = ""

        Assert.True(Answering(Function() db.NewManager().VoidTransaction(resultText), PickReceipt(0)), resultText)

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("SyncData_PickTransactionToSecondDB_OnlyNewTransaction") AndAlso l.Contains("/information_schema"))
        ' Clearing the pools drops idle pooled connections. Any session still on
        ' information_schema in PROCESSLIST would then be a connection the void left open, and the
        ' count must be 0.
        MySqlConnection.ClearAllPools()
        Assert.Equal(0L, CLng(db.Query("Select Count(*) From information_schema.PROCESSLIST Where DB = 'information_schema'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub VoidTransaction_RefusesAnUnpaidBill()
        ' A bill cleared before payment (status 8, no receipt).
        AddReceipt(100, 8, 0, receiptID:=0)
        Dim resultText As String = ""

        Assert.False(Answering(Function() db.NewManager().VoidTransaction(resultText), PickReceipt(0)))

        Assert.Contains("Only a paid receipt can be voided.", resultText)
        ' The refused bill keeps status 8; nothing is written to it.
        Assert.Equal(8, CInt(db.Query("Select TransactionStatusID From OrderTransaction Where TransactionID = 100").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_CopiesTheOrdersOfTheVoidedReceipt()
        db.GrantPermission("CloneTransactionFromVoidTransaction")
        AddReceipt(100, 5, 0)
        Dim manager = db.NewManager()
        ' OpenBill gives a new front bill with no orders yet, which cloning requires.
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' The dialogs are answered in the order they appear: authorize first, then receipt choice.
        Assert.True(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(), PickReceipt(0)), resultText)

        ' Only fried rice, product 1 with amount 2, comes over, still carrying LastTransactionID
        ' 100. The voided iced tea line, status 3, is left out.
        Assert.Equal({"1:1:2:1:100"}, Lines(detail))
        Assert.Single(detail.OrderList)
        Assert.Equal(1, detail.IsFromOtherTransaction)
        Assert.Equal(1, CInt(db.Query("Select IsFromOtherTransaction From OrderTransactionFront Where TransactionID = @p0", detail.TransactionID).Rows(0)(0)))
        ' The history links the new bill to receipt 100 with front function 29.
        Assert.Equal({detail.TransactionID & ":100:29"}, CreatedFrom())
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_FromAReceiptOfAnEarlierDayTheBillTakesItsSaleDate()
        db.GrantPermission("CloneTransactionFromVoidTransaction")
        Dim yesterday As Date = clsUtilData.POSCurrentDate.AddDays(-1)
        ' The voided receipt is dated one day before the current sale date. frmSelectReceipt must
        ' be set to that day before it can be listed.
        AddReceipt(100, 5, -1)
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        Assert.True(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(),
                              Answer("frmSelectReceipt", Sub(f)
                                                             Control(Of DateTimePicker)(f, "dtpSaleDate").Value = yesterday
                                                             Control(Of ListBox)(f, "lstReceipt").SelectedIndex = 0
                                                             Control(Of Button)(f, "btnOK").PerformClick()
                                                         End Sub)), resultText)

        Assert.Equal({"1:1:2:1:100"}, Lines(detail))
        Assert.Equal(yesterday, detail.SaleDate)
        Assert.Equal(yesterday, CDate(db.Query("Select SaleDate From OrderTransactionFront Where TransactionID = @p0", detail.TransactionID).Rows(0)(0)))

        ' Paid, the copy is a receipt of that day, whose end-day totals are counted again.
        db.AddCashAndReceipt()
        ' The sale date was taken from yesterday, so the end-day row for yesterday is updated.
        ' Fried rice gives 2 x 50 = 100, which shows as receipt count 1 and total 100.
        Assert.True(manager.FastPayTransaction(detail, New Data_PaymentResult, False, resultText), resultText)
        Assert.Equal({"1:100"}, db.Query("Select TotalReceipt, TotalSalePrice From SessionEndDayDetail Where SessionDate = @p0", yesterday).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0)) & ":" & CInt(r(1))))
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_RefusesABillWithOrdersOrAReceiptNotVoided()
        db.GrantPermission("CloneTransactionFromVoidTransaction")
        ' A paid receipt (status 2) is refused after it is picked, and no lines are copied.
        AddReceipt(100, 2, 0)
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        Assert.False(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(), PickReceipt(0)))
        Assert.Contains("Only a voided receipt can be copied.", resultText)
        Assert.Empty(Lines(detail))

        ' With any order already on the bill, the call refuses before showing a dialog, since no
        ' answers are registered.
        detail.OrderList.Add(New Data_OrderDetail())
        Assert.False(manager.CloneOrderFromCompleteTransaction(detail, resultText))
        Assert.Equal("มีรายการที่สั่งอยู่แล้ว ไม่อนุญาตให้สร้างจากใบเสร็จที่ยกเลิกได้", resultText)
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_AsANewBackSaleReceiptMakesTheDummyBillOfTheChosenDay()
        Dim yesterday As Date = clsUtilData.POSCurrentDate.AddDays(-1)
        AddReceipt(100, 2, -1)
        ' This manager clones as an edit of a void receipt, so the edit-type dialog appears after
        ' authorization.
        Dim manager = EditVoidManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' The dialogs run in this order: authorize, then choose the back-sale option, then pick
        ' yesterday and confirm.
        Assert.True(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(),
                              Press("frmSelectEditVoidTransactionType", "xcmdCreateNewBackSaleReceipt"),
                              Answer("frmSelectDateForBackSale", Sub(f)
                                                                 Control(Of DateTimePicker)(f, "dtpSelectSaleDate").Value = yesterday
                                                                 Control(Of Button)(f, "xcmdSelectDate").PerformClick()
                                                             End Sub)), resultText)

        ' Receipt 100 is the only seeded bill, so the other row is the dummy bill that was
        ' written.
        Dim dummy As DataRow = db.Query("Select * From OrderTransaction Where TransactionID <> 100").Rows(0)
        Assert.Equal(5, CInt(dummy("TransactionStatusID")))
        Assert.Equal(yesterday, CDate(dummy("SaleDate")))
        ' The dummy is voided (status 5) on the chosen day. It is paid at 20:31, one minute after
        ' receipt 100's 20:30, and takes session 7 and close computer 3 from that receipt.
        Assert.Equal(yesterday.AddHours(20).AddMinutes(31), CDate(dummy("PaidTime")))
        Assert.Equal({7, 3, -1}, {CInt(dummy("SessionID")), CInt(dummy("CloseComputerID")), CInt(dummy("CallForCheckBill"))})
        ' The history links the new bill to the dummy bill, not to receipt 100.
        Assert.Equal({detail.TransactionID & ":" & dummy("TransactionID").ToString() & ":29"}, CreatedFrom())
        Assert.Equal(1, detail.IsFromOtherTransaction)
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_BackSaleDateMustBeAnEarlierDayWithAReceipt()
        AddReceipt(100, 2, -1)
        Dim manager = EditVoidManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"
        Dim messages As New List(Of String)
        ' choose builds a dialog answer that picks the current sale date shifted by the given
        ' number of days.
        Dim choose As Func(Of Integer, Action(Of Form)) = Function(days) Sub(f)
                                                                             Control(Of DateTimePicker)(f, "dtpSelectSaleDate").Value = clsUtilData.POSCurrentDate.AddDays(days)
                                                                             Control(Of Button)(f, "xcmdSelectDate").PerformClick()
                                                                         End Sub

        ' Day 0 is refused because it is not earlier. Day -3 is refused because the only receipt
        ' is on day -1. The cancel then ends the flow, and the method still returns True.
        Assert.True(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(),
                              Press("frmSelectEditVoidTransactionType", "xcmdCreateNewBackSaleReceipt"),
                              Answer("frmSelectDateForBackSale", choose(0)), ReadMessage(messages),
                              Answer("frmSelectDateForBackSale", choose(-3)), ReadMessage(messages),
                              Press("frmSelectDateForBackSale", "xcmdCancel")))

        Assert.Equal("", resultText)
        Assert.Equal({"Selecte date must be before current sale date.",
                      "Can not select this date because there is no sale in this date. Program allows to select the date that has at least 1 receipt."}, messages.ToArray())
        ' The refused dates and the cancel leave only receipt 100; no dummy bill is written.
        Assert.Equal(1, db.Query("Select * From OrderTransaction").Rows.Count)
        Assert.Empty(CreatedFrom())
    End Sub

    <Fact>
    Public Sub CloneOrderFromCompleteTransaction_CancelOnTheEditTypeDoesNothing()
        AddReceipt(100, 5, 0)
        Dim manager = EditVoidManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = "x"

        ' Cancelling the edit type returns True with an empty message and leaves the bill
        ' untouched.
        Assert.True(Answering(Function() manager.CloneOrderFromCompleteTransaction(detail, resultText), Authorizing(),
                              Press("frmSelectEditVoidTransactionType", "xcmdCancel")))

        Assert.Equal("", resultText)
        Assert.Empty(Lines(detail))
        Assert.Empty(CreatedFrom())
        Assert.Equal(0, detail.IsFromOtherTransaction)
    End Sub

    <Fact>
    Public Sub ChangeProductFromCompleteTransaction_TakesTheChosenProductsOfThePaidReceipt()
        db.GrantPermission("ChangeProductFromCloseTransaction")
        AddReceipt(100, 2, 0)
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' After the receipt is picked, frmMoveOrderToOtherTable moves all of its orders and
        ' submits.
        Assert.True(Answering(Function() manager.ChangeProductFromCompleteTransaction(detail, resultText), Authorizing(), PickReceipt(0),
                              Answer("frmMoveOrderToOtherTable", Sub(f)
                                                                 Control(Of Button)(f, "xcmdMoveAllOrderTo").PerformClick()
                                                                 Control(Of Button)(f, "xcmdSubmitMoveOrder").PerformClick()
                                                             End Sub)), resultText)

        ' As when cloning, only the non-voided fried rice line arrives, still linked to receipt
        ' 100.
        Assert.Equal({"1:1:2:1:100"}, Lines(detail))
        Assert.Single(detail.OrderList)
        Dim link As DataRow = db.Query("Select * From ChangeTransactionLinkFront").Rows(0)
        Assert.Equal({detail.TransactionID, 100}, {CInt(link("TransactionID")), CInt(link("FromTransactionID"))})
        ' The move is recorded under front function 35 from transaction 100.
        Assert.Equal(35, CInt(db.Query("Select FrontFunctionID From HistoryOfMoveOrderDetail Where FromTransactionID = 100").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ChangeProductFromCompleteTransaction_RefusesABillWithOrdersOrAReceiptNotPaid()
        db.GrantPermission("ChangeProductFromCloseTransaction")
        ' A voided receipt (status 5) cannot have its products changed. No link row is written for
        ' either refusal.
        AddReceipt(100, 5, 0)
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        Assert.False(Answering(Function() manager.ChangeProductFromCompleteTransaction(detail, resultText), Authorizing(), PickReceipt(0)))
        Assert.Contains("Only the products of a paid receipt can be changed.", resultText)

        detail.OrderList.Add(New Data_OrderDetail())
        Assert.False(manager.ChangeProductFromCompleteTransaction(detail, resultText))
        Assert.Equal("มีรายการที่สั่งอยู่แล้ว ไม่อนุญาตให้ทำการคืนสินค้าจากใบเสร็จอื่นได้", resultText)
        Assert.Empty(db.Query("Select * From ChangeTransactionLinkFront").Rows)
    End Sub

    <Fact>
    Public Sub PrintReceiptAfterPayment_AsksTheNumberOfCopiesNoFewerThanOne()
        ' PrintReceiptHasCopy 99: frmNoCopy asks, from 2, at least 1.
        db.Execute("Update ComputerName Set PrintReceiptHasCopy = 99")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' The bill is marked paid and given one payment of 100 with print on, so the receipt print
        ' path runs.
        detail.IsPaymentComplete = True
        Dim payResult As New Data_PaymentResult With {.bIsPrintReceipt = True, .iPaidStaffID = FrontDatabase.StaffID}
        payResult.arrayTransactionPayment.Add(New PaymentDetail_Data With {.PayTypeID = 1, .PayPrice = 100})
        Dim shownDefault As Decimal
        Dim resultText As String = ""

        ' First, 0 copies is entered and refused with a message, which is acknowledged. Then 3 is
        ' entered and accepted.
        Assert.True(Answering(Function() manager.PrintReceiptAfterPayment(detail, payResult, resultText),
                              Answer("frmNoCopy", Sub(f)
                                                  shownDefault = Control(Of NumericUpDown)(f, "nudNoCopy").Value
                                                  Control(Of NumericUpDown)(f, "nudNoCopy").Value = 0
                                                  Control(Of Button)(f, "xcmdOk").PerformClick()
                                              End Sub),
                              Press("frmPOSMessage", "btnOK"),
                              Answer("frmNoCopy", Sub(f)
                                                  Control(Of NumericUpDown)(f, "nudNoCopy").Value = 3
                                                  Control(Of Button)(f, "xcmdOk").PerformClick()
                                              End Sub)), resultText)

        ' The dialog opened at 2.
        Assert.Equal(2D, shownDefault)
        ' There is one history row per printed copy, under front function 4.
        Assert.Equal(3, db.Query("Select * From HistoryOfPrintBillDetail Where TransactionID = @p0 AND FrontFunctionID = 4", detail.TransactionID).Rows.Count)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintTransactionRceipt") AndAlso l.Contains("NoOfCopy=3"))
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>
    ''' A closed bill of this shop in the real tables, paid on the sale date dayOffset days from the current one at 20:30
    ''' (receipt 7 of session 7 closed on computer 3), with fried rice x2 (sent) and a voided iced tea.
    ''' </summary>
    Private Sub AddReceipt(ByVal transactionID As Integer, ByVal status As Integer, ByVal dayOffset As Integer, Optional ByVal receiptID As Integer = 7)
        ' The day is relative to the current sale date, so -1 is yesterday.
        Dim saleDate As Date = clsUtilData.POSCurrentDate.AddDays(dayOffset)
        ' Close computer 3, session 7, pay price 100 and name T9 are fixed. Open time is 19:00 and
        ' paid time 20:30 of the sale day.
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, SaleDate, SaleMode, TransactionStatusID, ReceiptID, ReceiptYear, ReceiptMonth, " &
                   "OpenTime, PaidTime, PaidStaffID, CloseComputerID, SessionID, ReceiptPayPrice, TransactionName) Values(@p0, @p1, @p2, @p3, 1, @p4, @p5, @p6, @p7, @p8, @p9, @p10, 3, 7, 100, 'T9')",
                   transactionID, FrontDatabase.ComputerID, FrontDatabase.ShopID, saleDate, status, receiptID, saleDate.Year, saleDate.Month,
                   saleDate.AddHours(19), saleDate.AddHours(20).AddMinutes(30), FrontDatabase.StaffID)
        ' There are two lines: fried rice 2 x 50 with status 1 and iced tea 1 x 20 with status 3.
        ' Only the first line is counted in the 100 pay price.
        db.Execute("Insert Into OrderDetail(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 1, 2, 50, 50, 1, 1), (2, @p0, @p1, 2, 1, 20, 20, 3, 1)", transactionID, FrontDatabase.ComputerID)
    End Sub

    ''' <summary>The manager with clones made as edits of void receipts and the staff allowed to back-date them.</summary>
    Private Function EditVoidManager() As Global.POSMainManageTransaction.POSMainManageTransaction
        ' Both permissions are granted, and the static clone type is set before the manager is
        ' made. Dispose puts the clone type back to Copy.
        db.GrantPermission("CloneTransactionFromVoidTransaction", 1)
        db.GrantPermission("BackDateSaleAsEditVoidTransaction", 2)
        clsUtilData.POSCloneTransactionType = CloneTransactionType.Clone_As_EditVoidTransaction
        Return db.NewManager()
    End Function

    ''' <summary>The bill's lines as "OrderDetailID:ProductID:Amount:OrderStatusID:LastTransactionID".</summary>
    Private Function Lines(ByVal bill As Data_TransactionDetail) As String()
        ' Lines are read by bill and computer in OrderDetailID order. Decimals are formatted
        ' "0.##", so an amount of 2.00 reads "2".
        Return db.Query("Select OrderDetailID, ProductID, Amount, OrderStatusID, LastTransactionID From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 Order By OrderDetailID",
                        bill.TransactionID, bill.ComputerID).Rows.Cast(Of DataRow)().
            Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), v.ToString())))).ToArray()
    End Function

    ''' <summary>HistoryOfPrintBillDetail as "TransactionID:FrontFunctionID:PrintStaffID:PrintReason".</summary>
    Private Function PrintHistory() As String()
        Return db.Query("Select TransactionID, FrontFunctionID, PrintStaffID, PrintReason From HistoryOfPrintBillDetail").Rows.Cast(Of DataRow)().
            Select(Function(r) String.Join(":", r.ItemArray)).ToArray()
    End Function

    ''' <summary>HistoryOfCreateTransactionFromVoid as "TransactionID:FromTransactionID:FrontFunctionID".</summary>
    Private Function CreatedFrom() As String()
        Return db.Query("Select TransactionID, FromTransactionID, FrontFunctionID From HistoryOfCreateTransactionFromVoid").Rows.Cast(Of DataRow)().
            Select(Function(r) String.Join(":", r.ItemArray)).ToArray()
    End Function

    ''' <summary>The logged-in staff authorizes in frmPOSAuthorize.</summary>
    Private Shared Function Authorizing() As KeyValuePair(Of String, Action(Of Form))
        ' The code and password match the staff password set in the constructor. The reason field
        ' is left empty.
        Return Answer("frmPOSAuthorize", Sub(f)
                                         Control(Of TextBox)(f, "txtStaffCode").Text = "S1"
                                         Control(Of TextBox)(f, "txtPassword").Text = "pw"
                                         Control(Of Button)(f, "btnOK").PerformClick()
                                     End Sub)
    End Function

    ''' <summary>Picks the receipt listed at index in frmSelectReceipt.</summary>
    Private Shared Function PickReceipt(ByVal index As Integer) As KeyValuePair(Of String, Action(Of Form))
        ' index is the list position in frmSelectReceipt; 0 is the first receipt shown.
        Return Answer("frmSelectReceipt", Sub(f)
                                          Control(Of ListBox)(f, "lstReceipt").SelectedIndex = index
                                          Control(Of Button)(f, "btnOK").PerformClick()
                                      End Sub)
    End Function


    ''' <summary>
    ''' Dispose restores the two shared statics that tests change, so later tests start from the
    ''' defaults.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        clsUtilData.POSCloneTransactionType = CloneTransactionType.Copy
        clsUtilData.POS2ReceiptAccountType = Nothing
        db.Dispose()
    End Sub
End Class
