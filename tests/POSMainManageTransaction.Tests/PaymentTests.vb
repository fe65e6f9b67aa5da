''' <summary>Paying a bill (pay dialog, fast, stock-only) and moving the paid bill to the real tables, through the public class.</summary>
Public Class PaymentTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh instance, so this database and the manager built on it are not shared
    ''' between tests.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' The out parameters of every pay call land in these three fields, and the helpers read
    ''' paymentResult after a payment.
    ''' </summary>
    Private resultText As String = ""
    Private payComplete As Boolean
    Private paymentResult As New Data_PaymentResult

    Public Sub New()
        ' Document type 8 with header 'RC' is the sale document that AssertPaidWithReceipt expects
        ' as DocType, and whose header starts the receipt number.
        db.Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 0, 0, 'RC')")
        ' Only pay type 20 is marked stock-only, so the stock-only dialog should offer just "Staff
        ' meal", while 1 is the cash type that the fast pay uses.
        db.Execute("Insert Into PayType(PayTypeID, PayTypeName, IsStockOnly) Values(1, 'Cash', 0), (2, 'Credit card', 0), (20, 'Staff meal', 1)")
    End Sub

    <Fact>
    Public Sub PayTransaction_PaysWhatThePayDialogReceives()
        Dim detail As Data_TransactionDetail = BillOfTable5()
        Dim refusal As String = Nothing

        ' The dialog is driven twice in one showing: first 50 received against the 80 due, which
        ' must be refused with a message, then 100 with the receipt box cleared.
        Assert.True(Answering(Function() manager.PayTransaction(detail, paymentResult, payComplete, resultText),
                              Answer("frmPOSPayment", Sub(f)
                                                          Control(Of TextBox)(f, "txtReceived").Text = "50"
                                                          Control(Of Button)(f, "btnPay").PerformClick()
                                                          ' The label text is read between the two presses, so
                                                          ' it holds the refusal of the 50 before the second
                                                          ' press can change it.
                                                          refusal = Control(Of Label)(f, "lblMessage").Text
                                                          Control(Of TextBox)(f, "txtReceived").Text = "100"
                                                          Control(Of CheckBox)(f, "chkPrintReceipt").Checked = False
                                                          Control(Of Button)(f, "btnPay").PerformClick()
                                                      End Sub)), resultText)

        Assert.NotEmpty(refusal)
        Assert.True(payComplete)
        ' 100 received on an 80 bill leaves 20 change, stored with the cash pay type 1.
        Assert.Equal({"1:80.0000:20.0000"}, Payments())
        AssertPaidWithReceipt(1)
        Assert.False(paymentResult.bIsPrintReceipt)
        Assert.Equal(FrontDatabase.StaffID, CInt(Bill()("PaidStaffID")))
    End Sub

    <Fact>
    Public Sub PayTransaction_LeavesTheBillOpenWhenThePayDialogIsCancelled()
        Dim detail As Data_TransactionDetail = BillOfTable5()

        ' This overload takes no payment result, and cancelling must still return True, because
        ' only payComplete tells the caller that nothing was paid.
        Assert.True(Answering(Function() manager.PayTransaction(detail, payComplete, resultText), Press("frmPOSPayment", "btnCancel")), resultText)

        Assert.False(payComplete)
        Assert.Empty(Payments())
        ' Status 1 and receipt 0 show the bill is still open and has been given no receipt number.
        Assert.Equal(1, CInt(Bill()("TransactionStatusID")))
        Assert.Equal(0, CInt(Bill()("ReceiptID")))
    End Sub

    <Fact>
    Public Sub FastPayTransaction_PaysWhatIsDueInCash()
        Dim detail As Data_TransactionDetail = BillOfTable5()

        ' With no cash amount given, the fast pay takes exactly what is due, so the change is 0.
        Assert.True(manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), resultText)

        Assert.True(payComplete)
        Assert.True(detail.IsPaymentComplete)
        Assert.Equal({"1:80.0000:0.0000"}, Payments())
        AssertPaidWithReceipt(1)
        ' The table stays in use by this computer until the front end leaves it.
        Dim table As DataRow = db.Query("Select Status, CurrentAccessComputer From TableNo Where TableID = 5").Rows(0)
        Assert.Equal(1, CInt(table("Status")))
        Assert.Equal(FrontDatabase.ComputerID, CInt(table("CurrentAccessComputer")))
        ' Two discount-detail rows are expected here, the same count as the bill's two orders.
        Assert.Equal(2, db.Query("Select * From OrderDiscountDetailFront Where TransactionID = @p0", detail.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub FastPayTransaction_GivesChangeFromTheCashGivenAndRefusesTooLittle()
        Dim detail As Data_TransactionDetail = BillOfTable5()

        ' 70 is below the 80 due, so the call fails with a message and writes no payment.
        Assert.False(manager.FastPayTransaction(detail, 70D, paymentResult, payComplete, resultText))
        Assert.Equal("The cash given is less than the amount due.", resultText)
        Assert.Empty(Payments())

        ' The same bill can then be paid, and 100 given on 80 due yields 20 change.
        Assert.True(manager.FastPayTransaction(detail, 100D, paymentResult, payComplete, resultText), resultText)
        Assert.Equal({"1:80.0000:20.0000"}, Payments())
        AssertPaidWithReceipt(1)
    End Sub

    <Fact>
    Public Sub StockOnlyPayTransaction_PaysWithAStockOnlyPayType()
        Dim detail As Data_TransactionDetail = BillOfTable5()
        Dim offered As String() = Nothing

        Assert.True(Answering(Function() manager.StockOnlyPayTransaction(detail, paymentResult, payComplete, resultText),
                              Answer("frmPOSPayment", Sub(f)
                                                          ' The pay-type list is captured before Pay is
                                                          ' pressed, so it shows what the dialog offered at
                                                          ' first.
                                                          offered = Control(Of ComboBox)(f, "cboPayType").Items.Cast(Of String)().ToArray()
                                                          Control(Of Button)(f, "btnPay").PerformClick()
                                                      End Sub)), resultText)

        Assert.Equal({"Staff meal"}, offered)
        Assert.True(payComplete)
        Assert.Equal({"20:80.0000:0.0000"}, Payments())
        AssertPaidWithReceipt(1)
    End Sub

    <Fact>
    Public Sub FastStockOnlyPayTransaction_PaysWithTheGivenPayTypeAndNote()
        Dim detail As Data_TransactionDetail = BillOfTable5()

        ' Pay type 99 does not exist, so the call fails with "Payment Not Found" and the bill is
        ' left unpaid for the second call.
        Assert.False(manager.FastStockOnlyPayTransaction(detail, 99, "", paymentResult, payComplete, resultText))
        Assert.Equal("Payment Not Found", resultText)

        ' The note passed here is stored as the payment's PaidBy.
        Assert.True(manager.FastStockOnlyPayTransaction(detail, 20, "Lunch of S1", paymentResult, payComplete, resultText), resultText)

        Assert.True(payComplete)
        Assert.Equal({"20:80.0000:0.0000"}, Payments())
        Assert.Equal("Lunch of S1", db.Query("Select PaidBy From PayDetailFront").Rows(0)(0))
        AssertPaidWithReceipt(1)
    End Sub

    <Fact>
    Public Sub MoveCompleteTransaction_MovesThePaidBillToTheRealTables()
        Dim detail As Data_TransactionDetail = BillOfTable5()
        ' MoveCompleteTransaction expects a bill that is already paid, so it is paid first.
        Assert.True(manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), resultText)

        Assert.True(manager.MoveCompleteTransaction(detail.TransactionID, detail.ComputerID, resultText), resultText)

        Dim real As DataRow = db.Query("Select * From OrderTransaction Where TransactionID = @p0", detail.TransactionID).Rows(0)
        ' On the real tables the bill keeps status 2 and receipt 1 and gains an UpdateDate, both
        ' order lines and the 80 payment come across, and the front tables end up empty.
        Assert.Equal(2, CInt(real("TransactionStatusID")))
        Assert.Equal(1, CInt(real("ReceiptID")))
        Assert.False(IsDBNull(real("UpdateDate")))
        Assert.Equal(2, db.Query("Select * From OrderDetail Where TransactionID = @p0", detail.TransactionID).Rows.Count)
        Assert.Equal(1, db.Query("Select * From PayDetail Where TransactionID = @p0 AND PayPrice = 80", detail.TransactionID).Rows.Count)
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, db.Query("Select * From OrderDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub Paying_RefusesABillWithNoOrders()
        ' A bill is opened with no order lines, to show that paying needs at least one order.
        Dim empty As Data_TransactionDetail = BillOfTable5(withOrders:=False)
        Assert.False(manager.FastPayTransaction(empty, paymentResult, payComplete, resultText))
        ' The refusal leaves resultText empty, so only the False return and the unchanged status 1
        ' tell the caller.
        Assert.Equal("", resultText)
        Assert.False(payComplete)
        Assert.Equal(1, CInt(Bill()("TransactionStatusID")))
        Assert.Empty(Payments())
    End Sub

    <Fact>
    Public Sub FastPayTransaction_RefusesABillToppingUpAPrepaidCardUntilItHasAMember()
        ' Prepaid cards (the front end's setting): order 1 of the bill tops up a card.
        clsUtilData.POSHasPrepaidCardFeature = True
        Try
            Dim detail As Data_TransactionDetail = BillOfTable5()
            ' This row marks order 1 of the bill as a prepaid top-up.
            db.Execute("Insert Into OrderPrepaidTopupInfoFront(TransactionID, ComputerID, OrderDetailID) Values(@p0, @p1, 1)", detail.TransactionID, detail.ComputerID)

            ' With no member on the bill, a message form appears and OK is pressed, and the pay
            ' fails without a message text or a payment.
            Assert.False(Answering(Function() manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), Press("frmPOSMessage", "btnOK")))
            Assert.Equal("", resultText)
            Assert.Empty(Payments())

            ' Giving the bill a member discount ID and reloading it with Refresh lets the same
            ' bill pay.
            db.Execute("Update OrderTransactionFront Set MemberDiscountID = 7")
            detail = db.Refresh(manager, 5)
            Assert.True(manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), resultText)
            AssertPaidWithReceipt(1)
        Finally
            ' The flag is set on clsUtilData itself, so it is turned off again even if an
            ' assertion fails, to keep it out of other tests.
            clsUtilData.POSHasPrepaidCardFeature = False
        End Try
    End Sub

    <Fact>
    Public Sub FastPayTransaction_SavesTheOtherIncomeTheFrontEndAddedToTheBill()
        Dim detail As Data_TransactionDetail = BillOfTable5()
        ' The extra income is added only to the in-memory detail, so the row found afterwards must
        ' have been written by the pay call.
        detail.OtherIncomeList.Add(New Data_OtherIncome With {.IncomeID = -1, .IncomeName = "Corkage", .IncomeAmount = 15D})

        Assert.True(manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), resultText)

        Assert.Equal({"Corkage:15.0000"}, db.Query("Select Concat(IncomeName, ':', IncomeAmount) From OtherIncomeDetailFront Where TransactionID = @p0", detail.TransactionID).
                     Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        ' The 15 is kept as other income, while AssertPaidWithReceipt still expects a receipt pay
        ' price of 80, the order total.
        Assert.Equal(15D, CDec(Bill()("OtherIncome")))
        AssertPaidWithReceipt(1)
    End Sub

    <Fact>
    Public Sub PayTransaction_TheProductionProgramEndsTheProductionWithTheShopsStockDocumentPayType()
        ' The front end built as the production program; pay type 30 makes the shop's stock documents.
        clsUtilData.POSFrontProgramFor = clsUtilData.ProgramFor.k_Production_Program
        ' Pay type 30 belongs to this shop's product level and carries sale document type 50.
        db.Execute("Insert Into PayType(PayTypeID, ProductLevelID, PayTypeName, SaleDocumentTypeID) Values(30, @p0, 'Production', 50)", FrontDatabase.ShopID)
        Try
            Dim detail As Data_TransactionDetail = BillOfTable5()

            ' In this program the pay flow shows a confirm form instead of the pay dialog, and Yes
            ' pays the full 80 with type 30 and no change.
            Assert.True(Answering(Function() manager.PayTransaction(detail, paymentResult, payComplete, resultText), Press("frmPOSConfirm", "btnYes")), resultText)

            Assert.Equal({"30:80.0000:0.0000"}, Payments())
            Assert.Equal("ProductionProgram", db.Query("Select PaidBy From PayDetailFront").Rows(0)(0))
            AssertPaidWithReceipt(1)
        Finally
            ' The program setting is shared state, so it is cleared in Finally.
            clsUtilData.POSFrontProgramFor = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub FastPayTransaction_PutsThePaidBillOnTheKitchenDisplayWithItsReceipt()
        ' A kitchen display shop (checker system 3) whose paid eat-in bills go to it (the front end's sale-mode setting).
        db.Execute("Update ProductLevel Set HasCheckerSystem = 3")
        db.LoadFrontState()
        clsUtilData.POSKDSSaleModeProperty = New DataTable()
        clsUtilData.POSKDSSaleModeProperty.Columns.Add("SaleMode", GetType(Integer))
        clsUtilData.POSKDSSaleModeProperty.Columns.Add("InsertDataToKDSTransactionAfterPaid", GetType(Integer))
        ' Sale mode 1, the mode of this bill's orders, is set to insert into the kitchen display
        ' after payment.
        clsUtilData.POSKDSSaleModeProperty.Rows.Add(1, 1)
        Try
            Dim detail As Data_TransactionDetail = BillOfTable5()
            ' The header row has to exist before paying, because the pay call only fills in its
            ' reference and paid flag.
            db.Execute("Insert Into KDS_OrderProcessHeaderFront(TransactionID, ComputerID) Values(@p0, @p1)", detail.TransactionID, detail.ComputerID)

            Assert.True(manager.FastPayTransaction(detail, paymentResult, payComplete, resultText), resultText)

            Dim kds As DataRow = db.Query("Select * From KDSTransactionDetailFront").Rows.Cast(Of DataRow)().Single()
            Assert.Equal({detail.TransactionID, 1, FrontDatabase.StaffID}, {CInt(kds("TransactionID")), CInt(kds("KDSStatus")), CInt(kds("StartStaffID"))})
            Dim saleDate As Date = CDate(Bill()("SaleDate"))
            ' The expected reference ends with the sale year and month and receipt 1, and IsPaid
            ' becomes 1.
            Assert.Equal({"00108" & saleDate.ToString("yyyyMM") & "1", "1"}, db.Query("Select TransactionReferenceNo, IsPaid From KDS_OrderProcessHeaderFront").Rows(0).ItemArray.Select(Function(v) v.ToString()))
        Finally
            ' A new empty table replaces the sale-mode settings so that later tests do not send
            ' bills to the display.
            clsUtilData.POSKDSSaleModeProperty = New DataTable()
        End Try
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>A bill for 2 guests on table 5 with two orders of product 10 sent to the kitchen (2 x 25 and 1 x 30), read as the front end reads it.</summary>
    Private Function BillOfTable5(Optional ByVal withOrders As Boolean = True) As Data_TransactionDetail
        ' Product 10 is inserted on each call, so a test can build only one bill this way.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
        Dim opened As Data_TransactionDetail = db.OpenBill(manager, 5)
        If withOrders Then
            ' Both orders are in sale mode 1 and marked as sent: 2 x 25 + 1 x 30 = 80, the amount
            ' every payment test expects.
            db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                       "Values(1, @p0, @p1, 10, 2, 25, 25, 1, 1), (2, @p0, @p1, 10, 1, 30, 30, 1, 1)", opened.TransactionID, opened.ComputerID)
        End If
        ' Refresh rereads the bill after the direct inserts, so the detail includes the orders the
        ' pay calls total.
        Return db.Refresh(manager, 5)
    End Function

    Private Function Bill() As DataRow
        Return db.Query("Select * From OrderTransactionFront").Rows(0)
    End Function

    ''' <summary>The bill's payment rows as "PayTypeID:PayPrice:CashChange".</summary>
    Private Function Payments() As String()
        ' Rows are ordered by PayDetailID so that the array matches the order in which payments
        ' were written, e.g. "1:80.0000:20.0000".
        Return db.Query("Select Concat(PayTypeID, ':', PayPrice, ':', CashChange) From PayDetailFront Order By PayDetailID").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    ''' <summary>The bill is paid (status 2) by this computer with receipt receiptID of the sale document, and the result names it.</summary>
    Private Sub AssertPaidWithReceipt(ByVal receiptID As Integer)
        Dim paid As DataRow = Bill()
        Dim saleDate As Date = CDate(paid("SaleDate"))
        ' Year, month and receipt number are checked against the bill's own SaleDate, so the test
        ' does not depend on the day it runs.
        Assert.Equal({2, 8, receiptID, FrontDatabase.ComputerID, saleDate.Year, saleDate.Month},
                     {CInt(paid("TransactionStatusID")), CInt(paid("DocType")), CInt(paid("ReceiptID")), CInt(paid("CloseComputerID")), CInt(paid("ReceiptYear")), CInt(paid("ReceiptMonth"))})
        Assert.Equal(80D, CDec(paid("ReceiptPayPrice")))
        Assert.False(IsDBNull(paid("PaidTime")))
        ' For receipt 1 the number is "RC", the sale date as yyMM, "/" and "000001".
        Assert.Equal("RC" & saleDate.ToString("yyMM") & "/" & receiptID.ToString("000000"), paymentResult.szReceiptNo)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
