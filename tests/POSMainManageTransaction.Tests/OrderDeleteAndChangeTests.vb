''' <summary>Deleting, clearing and cancelling orders, and their sale mode, seat and group, through the public class.</summary>
Public Class OrderDeleteAndChangeTests
    Implements IDisposable

    ' OrderStatusID: 2 not yet sent to the kitchen, 1 sent, 3 void, 4 cancelled.
    Private Const NotSent As Integer = 2
    ''' <summary>
    ''' Used together with NotSent as the last element of each order array passed to
    ''' OpenBillOnTable5.
    ''' </summary>
    Private Const Sent As Integer = 1

    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' VB runs field initializers in declaration order, so db already exists when this initializer
    ''' calls NewManager.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' Set by OpenBillOnTable5, then read by Orders and by the queries on OrderTransaction.
    ''' </summary>
    Private transID As Integer

    <Fact>
    Public Sub DeleteOrderInTransaction_RemovesANewOrderAndVoidsASentOne()
        ' Each array is {OrderDetailID, Amount, Price, OrderStatusID}.
        Dim detail = OpenBillOnTable5({1, 1D, 50D, NotSent}, {2, 2D, 50D, Sent})
        Dim resultText As String = ""

        ' Order 1 was never sent, so it is removed outright. Order 2 was sent, so it stays as a
        ' void row (status 3) stamped with the staff member.
        Assert.True(manager.DeleteOrderInTransaction({1, 2}, detail, resultText), resultText)

        Dim rows = Orders()
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(2, CInt(rows.Rows(0)("OrderDetailID")))
        Assert.Equal(3, CInt(rows.Rows(0)("OrderStatusID")))
        Assert.Equal(FrontDatabase.StaffID, CInt(rows.Rows(0)("VoidStaffID")))
        ' Both orders are gone from the total: one deleted, one void.
        Assert.Equal(0D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub DeleteOrderWithAmountInTransaction_VoidsPartOfASentOrder()
        Dim detail = OpenBillOnTable5({1, 3D, 50D, Sent})
        Dim resultText As String = ""

        ' Voiding 1 of 3 splits the order. Row 1 keeps 2 as sent, a new row 2 holds 1 as void, and
        ' the subtotal is 2 × 50 = 100.
        Assert.True(manager.DeleteOrderWithAmountInTransaction(1, 1D, detail, resultText), resultText)

        Dim rows = Orders()
        Assert.Equal(2D, CDec(rows.Rows(0)("Amount")))
        Assert.Equal(Sent, CInt(rows.Rows(0)("OrderStatusID")))
        Assert.Equal(2, CInt(rows.Rows(1)("OrderDetailID")))
        Assert.Equal(1D, CDec(rows.Rows(1)("Amount")))
        Assert.Equal(3, CInt(rows.Rows(1)("OrderStatusID")))
        Assert.Equal(100D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub DeleteOrderWithAmountInTransaction_RefusesMoreThanWasOrdered()
        Dim detail = OpenBillOnTable5({1, 2D, 50D, Sent})
        Dim resultText As String = ""

        ' 3 is more than the 2 ordered, so the call is refused and the amount stays unchanged.
        Assert.False(manager.DeleteOrderWithAmountInTransaction(1, 3D, detail, resultText))

        Assert.Contains("not more than the ordered amount", resultText)
        Assert.Equal(2D, CDec(Orders().Rows(0)("Amount")))
    End Sub

    <Fact>
    Public Sub DeleteOrderInTransaction_RefusesATransactionThatDoesNotExist()
        ' The detail is built by hand for transaction 999, which no bill uses.
        Dim detail As New Data_TransactionDetail With {.TransactionID = 999, .ComputerID = FrontDatabase.ComputerID}
        Dim resultText As String = ""

        Assert.False(manager.DeleteOrderInTransaction({1}, detail, resultText))

        Assert.Equal("This transaction is not found.", resultText)
    End Sub

    <Fact>
    Public Sub ClearAllOrderInTransaction_VoidsTheBillAndMovesItOut()
        db.GrantPermission("Cancel_Current_Sale")
        Dim detail = OpenBillOnTable5({1, 1D, 50D, NotSent}, {2, 1D, 80D, Sent})
        Dim resultText As String = ""

        ' Clearing drops the unsent order. The bill then moves to OrderTransaction with status 8,
        ' and only the sent order is carried into OrderDetail, as a void.
        Assert.True(manager.ClearAllOrderInTransaction(detail, resultText), resultText)

        Assert.Empty(detail.OrderList)
        Assert.Equal(8, CInt(db.Query("Select TransactionStatusID From OrderTransaction Where TransactionID = @p0", transID).Rows(0)(0)))
        Dim moved = db.Query("Select OrderDetailID, OrderStatusID, VoidStaffID From OrderDetail Where TransactionID = @p0", transID)
        Assert.Equal(1, moved.Rows.Count)
        Assert.Equal(2, CInt(moved.Rows(0)("OrderDetailID")))
        Assert.Equal(3, CInt(moved.Rows(0)("OrderStatusID")))
    End Sub

    <Fact>
    Public Sub ClearAllOrderInTransaction_RefusesAPaidBill()
        Dim detail = OpenBillOnTable5({1, 1D, 50D, Sent})
        ' Setting a ReceiptID marks the bill as paid.
        db.Execute("Update OrderTransactionFront Set ReceiptID = 7 Where TransactionID = @p0", transID)
        Dim resultText As String = ""

        Assert.False(manager.ClearAllOrderInTransaction(detail, resultText))

        Assert.Equal("ไม่อนุญาตให้ทำการลบรายการได้ เนื่องจากรายการนี้ได้มีการเก็บเงินไปแล้ว", resultText)
        Assert.Equal(1, Orders().Rows.Count)
    End Sub

    <Fact>
    Public Sub ClearAllOrderInTransaction_StopsWhenNobodyAuthorizes()
        Dim detail = OpenBillOnTable5({1, 1D, 50D, Sent})
        ' The text starts as "x", so the assertion below proves a cancelled authorization clears
        ' it.
        Dim resultText As String = "x"

        ' No permission is granted, so the authorize dialog appears and is cancelled.
        Assert.False(Answering(Function() manager.ClearAllOrderInTransaction(detail, resultText), Press("frmPOSAuthorize", "btnCancel")))

        Assert.Equal("", resultText)
        Assert.Equal(Sent, CInt(Orders().Rows(0)("OrderStatusID")))
    End Sub

    <Fact>
    Public Sub CancelAllOrderInTransaction_CancelsTheBillAuthorizedByAStaff()
        ' These settings are made before LoadFrontState and before the bill opens. The password
        ' lets the dialog check staff S1, and RequiredNoteForVoidTransaction makes the reason box
        ' count.
        db.Execute("Update Staffs Set StaffPassword = 'pw' Where StaffID = @p0", FrontDatabase.StaffID)
        db.GrantPermission("Cancel_Current_Sale")
        db.Execute("Update ProductLevel Set RequiredNoteForVoidTransaction = 1")
        db.LoadFrontState()
        Dim detail = OpenBillOnTable5({1, 2D, 50D, Sent})
        Dim resultText As String = ""

        Assert.True(Answering(Function() manager.CancelAllOrderInTransaction(detail, resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtStaffCode").Text = "S1"
                                                            Control(Of TextBox)(f, "txtPassword").Text = "pw"
                                                            Control(Of TextBox)(f, "txtReason").Text = "Customer left"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub)), resultText)

        ' The cancelled bill gets status 16, and its order gets status 4 (cancelled). The history
        ' row records front function 3.
        Assert.Equal(16, detail.TransactionStatus)
        Dim trans As DataRow = db.Query("Select * From OrderTransaction Where TransactionID = @p0", transID).Rows(0)
        Assert.Equal(16, CInt(trans("TransactionStatusID")))
        Assert.Equal(FrontDatabase.StaffID, CInt(trans("VoidStaffID")))
        Assert.Equal("Customer left", trans("VoidReason"))
        Assert.Equal(4, CInt(db.Query("Select OrderStatusID From OrderDetail Where TransactionID = @p0", transID).Rows(0)(0)))
        Assert.Equal(3, CInt(db.Query("Select FrontFunctionID From HistoryOfPrintBillDetail Where TransactionID = @p0", transID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CancelAllOrderInTransaction_DeletesAnEmptyBill()
        ' A bill with no orders.
        Dim detail = OpenBillOnTable5()
        Dim resultText As String = ""

        ' The empty bill is removed entirely: the bill row, the table link and the table's status
        ' all return to empty, with no dialog.
        Assert.True(manager.CancelAllOrderInTransaction(detail, resultText), resultText)

        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, db.Query("Select * From TableNoForOrder").Rows.Count)
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo Where TableID = 5").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ChangeOrderSaleModeInTransaction_TakesThePriceOfTheSaleMode()
        ' This defines sale mode 2 with a price of 45 for product 10, then reloads the front state
        ' so the new mode is known.
        db.Execute("Insert Into SaleModeProperty(ShopID, SaleMode, SaleModeName) Values(@p0, 2, 'Take away')", FrontDatabase.ShopID)
        db.Execute("Insert Into ProductPrice(ProductID, SaleMode, ProductPrice, MainPrice, FromDate, ToDate) Values(10, 2, 45, 1, '2000-01-01', '2100-01-01')")
        db.LoadFrontState()
        Dim detail = OpenBillOnTable5({1, 2D, 50D, NotSent})
        Dim resultText As String = ""

        Assert.True(manager.ChangeOrderSaleModeInTransaction({1}, 2, detail, resultText), resultText)

        Dim row As DataRow = Orders().Rows(0)
        Assert.Equal(2, CInt(row("SaleMode")))
        Assert.Equal(45D, CDec(row("Price")))
        ' The price 50 is replaced by 45, so the subtotal is 2 × 45 = 90.
        Assert.Equal(90D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub SetSeatNoToOrderData_SetsTheSeatOfTheOrders()
        Dim detail = OpenBillOnTable5({1, 1D, 50D, NotSent}, {2, 1D, 50D, NotSent})
        Dim resultText As String = ""

        Assert.True(manager.SetSeatNoToOrderData(3, {2}, detail, resultText), resultText)

        ' Only order 2 gets seat 3; order 1 keeps seat 0.
        Assert.Equal({0, 3}, Orders().Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("SeatID"))).ToArray())
    End Sub

    <Fact>
    Public Sub SetOrderGroupNoToOrderData_SetsTheGroupOfTheOrders()
        Dim detail = OpenBillOnTable5({1, 1D, 50D, NotSent}, {2, 1D, 50D, NotSent})
        Dim resultText As String = ""

        Assert.True(manager.SetOrderGroupNoToOrderData(4, {1, 2}, detail, resultText), resultText)

        Assert.Equal({4, 4}, Orders().Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("OrderGroupNo"))).ToArray())
    End Sub

    ''' <summary>
    ''' Opens a bill on table 5 with orders of product 10 ({OrderDetailID, Amount, Price, OrderStatusID})
    ''' and returns it as the front end reads it.
    ''' </summary>
    Private Function OpenBillOnTable5(ParamArray orders()() As Decimal) As Data_TransactionDetail
        ' Inserts product 10 each time it runs, so a test calls this at most once.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
        Dim opened As Data_TransactionDetail = db.OpenBill(manager, 5)
        transID = opened.TransactionID
        For Each o In orders
            ' @p4 fills both Price and RetailPrice, and every order is in sale mode 1.
            db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                       "Values(@p0, @p1, @p2, 10, @p3, @p4, @p4, @p5, 1)", CInt(o(0)), transID, opened.ComputerID, o(1), o(2), CInt(o(3)))
        Next
        ' Reading the bill again returns a detail that includes the orders just written and their
        ' totals.
        Return db.Refresh(manager, 5)
    End Function

    Private Function Orders() As DataTable
        ' Unlike OrderRows in the add tests, this filters on the transaction only.
        Return db.Query("Select * From OrderDetailFront Where TransactionID = @p0 Order By OrderDetailID", transID)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
