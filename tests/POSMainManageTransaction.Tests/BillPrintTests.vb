''' <summary>Printing the bill detail, its price summary, the receipt after payment and the full tax invoice, through the public class.</summary>
Public Class BillPrintTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own FrontDatabase because xUnit builds a new instance of the class for
    ''' every test, so rows and front state written in one test are dropped by Dispose before the
    ''' next test runs.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager is created once in the constructor. Tests that change ComputerName or
    ''' ProgramProperty rows later call LoadFrontState again and keep using this same manager, and
    ''' the refusals they expect show that it reads the reloaded front state at call time.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction
    ''' <summary>
    ''' Collects the lines written by the printing and invoice routines. Tests search Lines() for
    ''' the routine name and its key=value arguments, such as TableNo=T5 or StaffCode=S1.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()
    ''' <summary>
    ''' Filled by the manager with a message on failure. It is passed as the message of Assert.True,
    ''' so a failing test reports why the call refused.
    ''' </summary>
    Private resultText As String = ""

    ''' <summary>
    ''' The order matters here: the settings and the second staff are written first, then
    ''' LoadFrontState picks them up, and only then is the manager built. Staff 2 (code S2, password
    ''' pw2, role 2) is the one that authorizes reprints and invoices and that PaidBill records as
    ''' the paying staff. The logged-in staff shows up as S1 in the log assertions.
    ''' </summary>
    Public Sub New()
        ' This computer prints bill details without asking (mode 1).
        db.Execute("Update ComputerName Set PrintBillDetail = 1")
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffPassword, StaffRoleID) Values(2, 'S2', 'Manee', 'pw2', 2)")
        ' Without this reload, the PrintBillDetail = 1 mode would not be seen, and PrintBillDetail
        ' would refuse with the feature message.
        db.LoadFrontState()
        manager = db.NewManager()
    End Sub

    <Fact>
    Public Sub PrintBillDetail_RecordsThePrintAndShowsTheTableUnpaid()
        db.GrantPermission("POS_CheckBill")
        Dim detail As Data_TransactionDetail = BillWithOrders(5)
        ' Marks the bill as called for check-bill, so the test can see that printing clears the
        ' call: the count goes from 1 before to 0 after, and the column holds 99.
        db.Execute("Update OrderTransactionFront Set CallForCheckBill = 1")
        Assert.Equal(1, manager.CallForCheckBill_GetNumberOfCallForCheckBill())

        Assert.True(manager.PrintBillDetail(detail, resultText), resultText)

        ' The print count is raised on the passed detail object as well as on its row, so callers
        ' holding the object see it without a refresh.
        Assert.Equal(1, detail.NoPrintBillDetail)
        ' Rows(0) is enough because the test has opened only one bill.
        Dim trans As DataRow = db.Query("Select NoPrintBillDetail, CallForCheckBill, PrintBillDetailDateTime From OrderTransactionFront").Rows(0)
        Assert.Equal(1, CInt(trans("NoPrintBillDetail")))
        Assert.Equal(99, CInt(trans("CallForCheckBill")))
        Assert.False(IsDBNull(trans("PrintBillDetailDateTime")))
        Assert.Equal(0, manager.CallForCheckBill_GetNumberOfCallForCheckBill())
        ' One history row per print, in the form
        ' FrontFunctionID:PrintStaffID:PrintComputerID:PrintReason. Here "3:1:1:" is function 3,
        ' staff 1 and computer 1, with an empty reason.
        Assert.Equal({"3:1:1:"}, History())
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReceipt.PrintBillDetail") AndAlso l.Contains("TableNo=T5") AndAlso l.Contains("NoPrintBillDetail=1") AndAlso l.Contains("StaffCode=S1"))
        Dim table As New Data_TableDetail
        ' The table state is read back through the manager: after a bill-detail print, table 5 is
        ' expected to be Unpaid_table.
        Assert.True(manager.GetTableCurrentData(table, 5, resultText), resultText)
        Assert.Equal(TableStatus.Unpaid_table, table.TableStatus)
    End Sub

    <Fact>
    Public Sub PrintBillDetail_GivesTheBillTheNextReferenceNumberOnce()
        db.GrantPermission("POS_CheckBill")
        ' With program property 82 set to 1 and the state reloaded, the print is expected to hand
        ' out a bill reference number.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue) Values(82, 1)")
        db.LoadFrontState()
        Dim other As Data_TransactionDetail = db.OpenBill(manager, 6)
        ' Another open bill on table 6 already holds reference 4, so the next number is 4 + 1 = 5.
        db.Execute("Update OrderTransactionFront Set BillDetailReferenceNo = 4 Where TransactionID = @p0", other.TransactionID)
        Dim detail As Data_TransactionDetail = BillWithOrders(5)

        Assert.True(manager.PrintBillDetail(detail, resultText), resultText)
        ' The second print keeps reference 5, so the number is given only once, while
        ' NoPrintBillDetail still goes from 1 to 2.
        Assert.True(manager.PrintBillDetail(detail, resultText), resultText)

        Assert.Equal(5, detail.BillDetailReferenceNo)
        Assert.Equal(5, CInt(db.Query("Select BillDetailReferenceNo From OrderTransactionFront Where TransactionID = @p0", detail.TransactionID).Rows(0)(0)))
        Assert.Equal(2, detail.NoPrintBillDetail)
    End Sub

    <Fact>
    Public Sub PrintBillDetail_RefusesABillWithoutOrdersOrAComputerThatDoesNotPrintBills()
        db.GrantPermission("POS_CheckBill")
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)

        ' The missing-orders check comes first: at this point the feature is still on, and the
        ' bill has no lines.
        Assert.False(manager.PrintBillDetail(detail, resultText))
        Assert.Equal("No Order For This Transaction", resultText)

        AddOrder(detail, 1, 2, 50)
        ' Now the bill has an order but the computer's mode is switched to 0. Refresh rereads the
        ' bill so that the new order is part of the detail passed in.
        db.Execute("Update ComputerName Set PrintBillDetail = 0")
        db.LoadFrontState()
        Assert.False(manager.PrintBillDetail(db.Refresh(manager, 5), resultText))
        Assert.Equal("No Print Bill Detail Feature is set", resultText)

        ' Neither refusal writes a history row.
        Assert.Empty(History())
    End Sub

    <Fact>
    Public Sub PrintBillDetail_RefusesAStaffWithoutTheCheckBillPermission()
        ' No GrantPermission is called here, so the logged-in staff lacks POS_CheckBill.
        Dim detail As Data_TransactionDetail = BillWithOrders(5)
        Dim shown As New List(Of String)

        ' Answering runs the call while ReadMessage captures the text of every message box shown
        ' into the list.
        Assert.False(Answering(Function() manager.PrintBillDetail(detail, resultText),
                               ReadMessage(shown)))

        ' Exactly one message is expected, and it is compared word for word.
        Assert.Equal({"คุณไม่มีสิทธิ์ในการรับชำระเงิน"}, shown)
        Assert.Empty(History())
    End Sub

    <Fact>
    Public Sub PrintBillDetail_ReprintNeedsAnotherStaffsAuthorization()
        db.GrantPermission("POS_CheckBill")
        ' The reprint permission is given to role 2 only, so staff S2 can authorize a reprint that
        ' the logged-in staff may not do alone.
        db.Execute("Insert Into PermissionItem(PermissionItemID, PermissionName) Values(2, 'Print_ReceiptMorethanOnce')")
        db.Execute("Insert Into StaffPermission(StaffRoleID, PermissionItemID) Values(2, 2)")
        ' Mode 2 asks for authorization from the second print on; the first print on the next
        ' lines passes without a dialog.
        db.Execute("Update ComputerName Set PrintBillDetail = 2")
        db.LoadFrontState()
        Dim detail As Data_TransactionDetail = BillWithOrders(5)
        Assert.True(manager.PrintBillDetail(detail, resultText), resultText)

        ' Cancelling the authorization dialog returns False with an empty resultText and leaves
        ' the count at 1 and the history unchanged.
        Assert.False(Answering(Function() manager.PrintBillDetail(detail, resultText), Press("frmPOSAuthorize", "btnCancel")))
        Assert.Equal("", resultText)
        Assert.Equal(1, detail.NoPrintBillDetail)

        ' S2 authorizes with a reason. The history then holds staff 2 and that reason, and the log
        ' line names S2 with NoPrintBillDetail=2.
        Assert.True(Answering(Function() manager.PrintBillDetail(detail, resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtStaffCode").Text = "S2"
                                                            Control(Of TextBox)(f, "txtPassword").Text = "pw2"
                                                            Control(Of TextBox)(f, "txtReason").Text = "Customer lost it"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub)), resultText)

        Assert.Equal(2, CInt(db.Query("Select NoPrintBillDetail From OrderTransactionFront").Rows(0)(0)))
        Assert.Equal({"3:1:1:", "3:2:1:Customer lost it"}, History())
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReceipt.PrintBillDetail") AndAlso l.Contains("NoPrintBillDetail=2") AndAlso l.Contains("StaffCode=S2"))
    End Sub

    <Fact>
    Public Sub PrintBillDetailFromPrintManager_ByPrinterNamePrintsForTheGivenStaffWithItsReasons()
        Dim detail As Data_TransactionDetail = BillWithOrders(5)

        ' The arguments are transaction, computer, staff 2, printer name "", reason text and
        ' reason IDs. No permission is granted in this test, yet the call is expected to succeed.
        Assert.True(manager.PrintBillDetailFromPrintManager(detail.TransactionID, detail.ComputerID, 2, "", "Asked again", {4, 7}, resultText), resultText)

        Assert.Equal({"3:2:1:Asked again"}, History())
        ' Each reason ID becomes a ReasonOrderDetail row with staff 2 and front function 3, so {4,
        ' 7} gives two rows.
        Assert.Equal({"4:2:3", "7:2:3"}, db.Query("Select ReasonID, StaffID, FrontFunctionID From ReasonOrderDetail Order By ReasonID").Rows.Cast(Of DataRow)() _
                     .Select(Function(r) String.Join(":", r.ItemArray)).ToArray())
        ' An empty printer name leaves the receipt printer on the system default printer name
        ' reported by PrinterSettings.
        Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName, clsUtilData.POSReceiptPrinter.PrinterName)
        ' The given staff is written into the shared staff data, so later code in the same run
        ' sees staff 2.
        Assert.Equal(2, clsUtilData.POSStaffData.iStaffID)
    End Sub

    <Fact>
    Public Sub PrintBillDetailFromPrintManager_ByPrinterIDUsesTheDefaultPrinterForAPrinterWithoutDevice()
        Dim detail As Data_TransactionDetail = BillWithOrders(5)
        ' Printer 3 exists but has a NULL device name.
        db.Execute("Insert Into Printers(PrinterID, PrinterName, PrinterDeviceName) Values(3, 'Cashier', NULL)")
        ' Preset to another name so the assertion below proves that the call replaced it.
        clsUtilData.POSReceiptPrinter.PrinterName = "Kitchen"

        ' Passing the Integer 3 instead of a string selects the printer by ID.
        Assert.True(manager.PrintBillDetailFromPrintManager(detail.TransactionID, detail.ComputerID, 1, 3, "", New Integer() {}, resultText), resultText)

        Assert.Equal({"3:1:1:"}, History())
        Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName, clsUtilData.POSReceiptPrinter.PrinterName)
    End Sub

    <Fact>
    Public Sub PrintBillDetailFromPrintManager_RefusesPrinterMinusOneAnUnknownBillAndABillThatCannotPrint()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)

        ' A printer ID of -1 is refused; no message is checked for this case.
        Assert.False(manager.PrintBillDetailFromPrintManager(detail.TransactionID, detail.ComputerID, 1, -1, "", New Integer() {}, resultText))
        ' Transaction 999 does not exist, which gives the not-found message.
        Assert.False(manager.PrintBillDetailFromPrintManager(999, detail.ComputerID, 1, "", "", New Integer() {}, resultText))
        Assert.Equal("Transaction Not Found.", resultText)
        ' The bill exists but has no orders yet.
        Assert.False(manager.PrintBillDetailFromPrintManager(detail.TransactionID, detail.ComputerID, 1, "", "", New Integer() {}, resultText))

        Assert.Equal("No Order For This Transaction", resultText)
        ' Besides the message, the failure is stored in ErrorDetail with the transaction and
        ' computer IDs in front of it.
        Assert.Equal("Error From Print Bill Detail From Print Manager TransactionID = " & detail.TransactionID & ", ComputerID = 1: No Order For This Transaction",
                     db.Query("Select ErrorText From ErrorDetail Where ErrorText Like 'Error From Print Bill Detail%'").Rows(0)(0).ToString())
        Assert.Empty(History())
    End Sub

    <Fact>
    Public Sub GetDisplayTransactionSummaryPriceFullList_ListsEveryPriceLineOfTheBill()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 2, 50)
        AddOrder(detail, 2, 1, 80)
        ' The voided line is left out of the totals: 2 x 50 + 1 x 80 = 180, and the 30 is not
        ' counted.
        AddOrder(detail, 3, 1, 30, CInt(OrderStatus.Void))

        ' Refresh is needed because AddOrder only writes rows and does not touch the detail
        ' object.
        Dim lines = manager.GetDisplayTransactionSummaryPriceFullList(db.Refresh(manager, 5))

        ' Five lines in this order. Format "0" prints each value as a whole number, so 180.00
        ' becomes "180".
        Assert.Equal({"Sub Total=180", "Discount=0", "Service Charge=0", "Other Income=0", "Grand Total=180"},
                     lines.Select(Function(l) l.ColumnName & "=" & l.Value.ToString("0")).ToArray())
    End Sub

    <Fact>
    Public Sub PrintReceiptAfterPayment_PrintsTheCopiesAndRecordsEach()
        ' Sale mode 1 also sends a receipt copy to the printers Bar and Office, which appear in
        ' the log as CopyPrinters.
        db.Execute("Update SaleModeProperty Set PrintReceiptCopyToPrinter = 'Bar,Office' Where SaleMode = 1")
        db.LoadFrontState()
        Dim paid As Data_TransactionDetail = PaidBill(5)
        ' The pay type asks for one receipt copy.
        Dim payResult As Data_PaymentResult = Payment(payTypeCopies:=1)

        Assert.True(manager.PrintReceiptAfterPayment(paid, payResult, resultText), resultText)

        ' Two receipt prints are expected, each "4:2:1:" (function 4, paying staff 2, computer 1),
        ' and the log line carries NoOfCopy=2 and receipt R0001.
        Assert.Equal({"4:2:1:", "4:2:1:"}, History())
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSReceipt.PrintTransactionRceipt") AndAlso l.Contains("NoOfCopy=2") AndAlso l.Contains("TableNo=T5") AndAlso
                                                 l.Contains("szReceiptNo=R0001") AndAlso l.Contains("CopyPrinters=Bar,Office"))
    End Sub

    <Fact>
    Public Sub PrintReceiptAfterPayment_ASetCopyCountIgnoresTheExtraCopiesOfThePayment()
        ' This computer is set to print receipts with a copy count of 3.
        db.Execute("Update ComputerName Set PrintReceiptHasCopy = 3")
        db.LoadFrontState()

        Assert.True(manager.PrintReceiptAfterPayment(PaidBill(5), Payment(payTypeCopies:=1), resultText), resultText)

        ' Three prints are expected even though the pay type asks for one copy, so the computer's
        ' count takes the place of the pay type's.
        Assert.Equal(3, History().Length)
    End Sub

    <Fact>
    Public Sub PrintReceiptAfterPayment_PrintsNothingForAnUnpaidBillAnOtherReceiptOrNoReceiptAsked()
        Dim unpaid As Data_TransactionDetail = BillWithOrders(5)
        ' Each of the three cases returns True but prints nothing. This bill has orders but was
        ' never paid, so IsPaymentComplete is not set.
        Assert.True(manager.PrintReceiptAfterPayment(unpaid, Payment(), resultText), resultText)

        Dim paid As Data_TransactionDetail = PaidBill(6)
        Dim otherReceipt As Data_PaymentResult = Payment()
        ' The bill is paid, but its payment is marked as an other receipt.
        otherReceipt.arrayTransactionPayment(0).IsOtherReceipt = True
        Assert.True(manager.PrintReceiptAfterPayment(paid, otherReceipt, resultText), resultText)
        Dim noReceipt As Data_PaymentResult = Payment()
        ' The bill is paid, but the payment result asks for no receipt.
        noReceipt.bIsPrintReceipt = False
        Assert.True(manager.PrintReceiptAfterPayment(paid, noReceipt, resultText), resultText)

        Assert.Empty(History())
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("PrintTransactionRceipt"))
    End Sub

    <Fact>
    Public Sub PrintReceiptAfterPayment_FailsWithoutAPayment()
        Dim payResult As Data_PaymentResult = Payment()
        ' An empty payment list makes the call fail.
        payResult.arrayTransactionPayment.Clear()

        Assert.False(manager.PrintReceiptAfterPayment(PaidBill(5), payResult, resultText))

        ' The exception is not thrown out of the call; its type name is reported in resultText.
        Assert.Contains("ArgumentOutOfRangeException", resultText)
        Assert.Empty(History())
    End Sub

    <Fact>
    Public Sub FullTaxInvoice_OpensTheInvoiceForAStaffWithThePermission()
        db.GrantPermission("FullTaxInvoice_System")
        ' The return value is not used; only the paid bill with receipt 1 is needed.
        PaidBill(5) ' the receipt the invoice dialog (a plain stand-in) would be issued for

        Assert.True(manager.FullTaxInvoice(resultText), resultText)

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSFullTaxModule.FullTaxInvoice"))
    End Sub

    <Fact>
    Public Sub FullTaxInvoice_AnotherStaffAuthorizesAndTheStaffIsRestored()
        ' The invoice permission is given to role 2 only, so the logged-in staff has to be
        ' authorized by S2.
        db.Execute("Insert Into PermissionItem(PermissionItemID, PermissionName) Values(5, 'FullTaxInvoice_System')")
        db.Execute("Insert Into StaffPermission(StaffRoleID, PermissionItemID) Values(2, 5)")

        ' Cancelling still returns True, but the invoice routine is not called.
        Assert.True(Answering(Function() manager.FullTaxInvoice(resultText), Press("frmPOSAuthorize", "btnCancel")))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("POSFullTaxModule.FullTaxInvoice"))

        Assert.True(Answering(Function() manager.FullTaxInvoice(resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtStaffCode").Text = "S2"
                                                            Control(Of TextBox)(f, "txtPassword").Text = "pw2"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub)), resultText)

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("POSFullTaxModule.FullTaxInvoice"))
        ' After the authorized invoice, the shared staff data is set back to the logged-in staff
        ' instead of staying on S2.
        Assert.Equal(FrontDatabase.StaffID, clsUtilData.POSStaffData.iStaffID)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Sub AddOrder(ByVal detail As Data_TransactionDetail, ByVal orderID As Integer, ByVal amount As Decimal, ByVal price As Decimal,
                         Optional ByVal statusID As Integer = OrderStatus.SendToKitchen)
        ' Writes a line for product 1 in sale mode 1, with the price used as both Price and
        ' RetailPrice, on the bill's table. Unless a status is given, the line is already sent to
        ' the kitchen.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode, OrderTableID) " &
                   "Values(@p0, @p1, @p2, 1, @p3, @p4, @p4, @p5, 1, @p6)", orderID, detail.TransactionID, detail.ComputerID, amount, price, statusID, detail.TableID)
        ' HasOrder has to be set as well; without it the bill counts as having no orders and the
        ' print refuses with the no-order message.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID)
    End Sub

    ''' <summary>A bill on the table with two lines sent to the kitchen: 2 x 50 and 1 x 80.</summary>
    Private Function BillWithOrders(ByVal tableID As Integer) As Data_TransactionDetail
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, tableID)
        AddOrder(detail, 1, 2, 50)
        AddOrder(detail, 2, 1, 80)
        ' The refreshed detail is returned so that the two new lines are part of it; the object
        ' from OpenBill does not hold them.
        Return db.Refresh(manager, tableID)
    End Function

    ''' <summary>What payment leaves: the bill paid by staff 2 (status 2, receipt 1) and its table paid but not cleared (status 3).</summary>
    Private Function PaidBill(ByVal tableID As Integer) As Data_TransactionDetail
        Dim detail As Data_TransactionDetail = BillWithOrders(tableID)
        ' The bill gets status 2, paid by staff 2 on receipt 1, for 180 = 2 x 50 + 1 x 80.
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2, PaidStaffID = 2, PaidTime = Now(), ReceiptID = 1, ReceiptPayPrice = 180 " &
                   "Where TransactionID = @p0", detail.TransactionID)
        db.Execute("Update TableNo Set Status = 3 Where TableID = @p0", tableID)
        detail = db.Refresh(manager, tableID)
        ' The payment flag is set on the object only. The receipt tests that print nothing rely on
        ' it being unset on a bill from BillWithOrders.
        detail.IsPaymentComplete = True
        Return detail
    End Function

    ''' <summary>The payment result of a cash payment of 180 on receipt R0001 by staff 2.</summary>
    Private Shared Function Payment(Optional ByVal payTypeCopies As Integer = 0) As Data_PaymentResult
        ' One cash line of 180. payTypeCopies becomes the pay type's number of receipt copies, 0
        ' unless given.
        Dim result As New Data_PaymentResult With {.bIsPrintReceipt = True, .iPaidStaffID = 2, .szReceiptNo = "R0001"}
        result.arrayTransactionPayment.Add(New PaymentDetail_Data With {.PayTypeID = 1, .PayPrice = 180, .PayTypePrintReceiptCopy = payTypeCopies})
        Return result
    End Function

    ''' <summary>The bill's print history: "FrontFunctionID:PrintStaffID:PrintComputerID:PrintReason", oldest first.</summary>
    Private Function History() As String()
        ' ItemArray is joined with colons. A NULL reason is DBNull, and its ToString is empty,
        ' which gives the trailing colon in "3:1:1:".
        Return db.Query("Select FrontFunctionID, PrintStaffID, PrintComputerID, PrintReason From HistoryOfPrintBillDetail").Rows.Cast(Of DataRow)() _
            .Select(Function(r) String.Join(":", r.ItemArray)).ToArray()
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        ' The receipt printer is shared state that the print-manager tests change, so it is
        ' cleared here to keep it from carrying into the next test. The log and the database are
        ' disposed around it.
        clsUtilData.POSReceiptPrinter = Nothing
        db.Dispose()
    End Sub
End Class
