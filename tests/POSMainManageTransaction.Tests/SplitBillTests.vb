''' <summary>Splitting a bill into split bills, moving orders between them, closing a paid split and clearing all splits, through the public class.</summary>
Public Class SplitBillTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own FrontDatabase, because xUnit builds a new instance of the class for
    ''' every test, and Dispose releases it.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager is built from this database, so every call the tests make reads and writes the
    ''' same data that the assertions later query.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' Set by OpenBillOnTable5 and read by every test afterwards; it is the ID of the original bill
    ''' on table 5, never of a split.
    ''' </summary>
    Private transID As Integer

    <Fact>
    Public Sub Split_SplitTransactionTo_MovesTheChosenAmountsToANewSplitBill()
        ' Worked example: order 1 holds 3 at 50 and order 2 holds 1 at 80; moving 1 of order 1 and
        ' all of order 2 should leave 1:2 on the original and give the split 1:1 and 2:1.
        OpenBillOnTable5({1, 3D, 50D}, {2, 1D, 80D})
        Dim resultText As String = ""

        ' The fourth argument is the split number (the link row below records SplitNo 1);
        ' resultText is passed as the assert message so a failure shows the manager's reason.
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, Orders(1, 1D, 2, 1D), 1, FrontDatabase.StaffID, resultText), resultText)

        ' Only one split was made, so Rows(0) is the only link row.
        Dim link As DataRow = db.Query("Select * From SplitOrderTransactionFront").Rows(0)
        Dim splitID As Integer = CInt(link("SplitTransactionID"))
        ' The four link values are packed into arrays so one assertion checks original ID, split
        ' number, split status and staff together.
        Assert.Equal({transID, 1, 1, 1}, {CInt(link("OriginalTransactionID")), CInt(link("SplitNo")), CInt(link("SplitTransactionStatusID")), CInt(link("SplitStaffID"))})
        Dim split As DataRow = db.Bill(splitID)
        ' The split bill is named after the table with its split number appended, as the T5-2
        ' check in the next test confirms.
        Assert.Equal("T5-1", split("TransactionName"))
        Assert.Equal(15, CInt(split("TransactionStatusID")))
        Assert.Equal(1, CInt(db.Bill(transID)("IsSplitTransaction")))
        ' The bill was opened for 2 guests and the split took one of them.
        Assert.Equal(1, CInt(db.Bill(transID)("NoCustomer")))
        Assert.Equal({"1:2"}, db.Lines(transID))
        ' Lines read back in the split bill start from order 1 again, so they do not carry the
        ' original's order IDs.
        Assert.Equal({"1:1", "2:1"}, db.Lines(splitID))
        ' One history row is written per moved order, and two orders were moved.
        Assert.Equal(2, db.Query("Select * From HistoryOfMoveOrderDetail Where FromTransactionID = @p0 AND ToTransactionID = @p1", transID, splitID).Rows.Count)
    End Sub

    <Fact>
    Public Sub Split_SplitTransactionTo_RefusesABillWithAReturnedProduct()
        OpenBillOnTable5({1, 3D, 50D})
        ' Giving every line a SubRoomID of 1 is what makes this bill count as one with a returned
        ' or exchanged product.
        db.Execute("Update OrderDetailFront Set SubRoomID = 1")
        Dim resultText As String = ""

        Assert.False(manager.Split_SplitTransactionTo(transID, 1, Orders(1, 1D), 1, FrontDatabase.StaffID, resultText))

        ' The refusal text is compared exactly, so any edit to the manager's message breaks this
        ' test.
        Assert.Equal("เนื่องจากใบเสร็จนี้มีการคืนสินค้าหรือเปลี่ยนสินค้า โปรแกรมไม่อนุญาตให้ทำการแยกใบเสร็จได้", resultText)
        Assert.Empty(db.Query("Select * From SplitOrderTransactionFront").Rows)
        ' The refusal must leave the bill untouched: no link row and the full amount of 3 still on
        ' order 1.
        Assert.Equal({"1:3"}, db.Lines(transID))
    End Sub

    <Fact>
    Public Sub Split_MoveSplitOrderBetweenSplitTransaction_MovesToAnotherSplitAndDropsTheEmptiedOne()
        OpenBillOnTable5({1, 1D, 50D}, {2, 1D, 80D})
        Dim resultText As String = ""
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, Orders(2, 1D), 1, FrontDatabase.StaffID, resultText), resultText)
        Dim split1 As Integer = SplitID(1)

        ' Order IDs here are the split's own, so order 1 means the only line of split 1; moving it
        ' to split number 2 empties split 1.
        Assert.True(manager.Split_MoveSplitOrderBetweenSplitTransaction(split1, 1, Orders(1, 1D), 2, FrontDatabase.StaffID, resultText), resultText)

        Dim split2 As Integer = SplitID(2)
        Assert.Equal("T5-2", db.Bill(split2)("TransactionName"))
        Assert.Equal({"1:1"}, db.Lines(split2))
        ' The original keeps order 1, which was never split.
        Assert.Equal({"1:1"}, db.Lines(transID))
        ' Split 1 was emptied: its link and bill are gone and its guest is back on the original (2 guests, kept at
        ' least 1 as each split took one).
        Assert.Empty(db.Query("Select * From SplitOrderTransactionFront Where SplitNo = 1").Rows)
        Assert.Empty(db.Query("Select * From OrderTransactionFront Where TransactionID = @p0", split1).Rows)
        ' The guest split 1 took is returned, so the original is back to the 2 it was opened with.
        Assert.Equal(2, CInt(db.Bill(transID)("NoCustomer")))
        ' The original stays flagged as split because split 2 is still open.
        Assert.Equal(1, CInt(db.Bill(transID)("IsSplitTransaction")))
    End Sub

    <Fact>
    Public Sub Split_MoveSplitOrderBetweenSplitTransaction_RefusesABillThatIsNoSplit()
        OpenBillOnTable5({1, 1D, 50D})
        Dim resultText As String = ""

        ' The original bill is passed where a split bill is expected, and the manager finds no
        ' split link for it.
        Assert.False(manager.Split_MoveSplitOrderBetweenSplitTransaction(transID, 1, Orders(1, 1D), 2, FrontDatabase.StaffID, resultText))

        Assert.Equal("Split Transaction Not Found.", resultText)
        Assert.Equal({"1:1"}, db.Lines(transID))
    End Sub

    <Fact>
    Public Sub Split_ClearAllSpliTransaction_MergesEverySplitBackIntoTheOriginal()
        OpenBillOnTable5({1, 2D, 50D}, {2, 1D, 80D}, {3, 1D, 30D})
        ' Four guests are set so that each split can take one and the merge can be checked for
        ' returning both.
        db.Execute("Update OrderTransactionFront Set NoCustomer = 4")
        Dim resultText As String = ""
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, Orders(1, 1D), 1, FrontDatabase.StaffID, resultText), resultText)
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, Orders(2, 1D), 2, FrontDatabase.StaffID, resultText), resultText)
        ' Taken before the merge, because clearing deletes the link rows that SplitID reads.
        Dim splits As Integer() = {SplitID(1), SplitID(2)}

        ' Clearing is called on the original bill, not on a split.
        Assert.True(manager.Split_ClearAllSpliTransaction(transID, 1, FrontDatabase.StaffID, resultText), resultText)

        Assert.Empty(db.Query("Select * From SplitOrderTransactionFront").Rows)
        Assert.Empty(db.Query("Select * From OrderTransactionFront Where TransactionID In (@p0, @p1)", splits(0), splits(1)).Rows)
        Assert.Equal({"1:1", "3:1", "4:1", "5:1"}, db.Lines(transID))
        Dim original As DataRow = db.Bill(transID)
        Assert.Equal(0, CInt(original("IsSplitTransaction")))
        ' NoCustomer goes back to the 4 set before splitting.
        Assert.Equal(4, CInt(original("NoCustomer")))
    End Sub

    <Fact>
    Public Sub Split_MoveCompleteTransactionAfterPayment_MovesThePaidSplitOutAndKeepsTheOriginal()
        Dim split As Data_TransactionDetail = PaidSplitOfTable5()
        ' Starting at True proves the manager itself writes False into this ByRef flag.
        Dim isMoveOriginal As Boolean = True
        Dim resultText As String = "x"

        Assert.True(manager.Split_MoveCompleteTransactionAfterPayment(split, isMoveOriginal, resultText), resultText)

        Assert.False(isMoveOriginal)
        ' A paid split is copied into OrderTransaction with status 2, keeps table 5 and gets a
        ' close time.
        Dim paid As DataRow = db.Query("Select * From OrderTransaction Where TransactionID = @p0", split.TransactionID).Rows(0)
        Assert.Equal(2, CInt(paid("TransactionStatusID")))
        Assert.Equal(5, CInt(paid("TableID")))
        Assert.False(IsDBNull(paid("CloseTime")))
        ' Only order 2 went into the split, so one detail line follows it.
        Assert.Equal(1, db.Query("Select * From OrderDetail Where TransactionID = @p0", split.TransactionID).Rows.Count)
        Assert.Empty(db.Query("Select * From OrderTransactionFront Where TransactionID = @p0", split.TransactionID).Rows)
        Assert.Empty(db.Query("Select * From SplitOrderTransactionFront").Rows)
        ' Its only split is closed, so the original loses its split flag while keeping order 1.
        Assert.Equal(0, CInt(db.Bill(transID)("IsSplitTransaction")))
        Assert.Equal({"1:1"}, db.Lines(transID))
    End Sub

    <Fact>
    Public Sub Split_MoveCompleteTransactionAfterPayment_LeavesAnUnpaidSplit()
        Dim split As Data_TransactionDetail = PaidSplitOfTable5()
        ' With payment marked incomplete, the same call must move nothing.
        split.IsPaymentComplete = False
        Dim isMoveOriginal As Boolean = True
        Dim resultText As String = ""

        Assert.True(manager.Split_MoveCompleteTransactionAfterPayment(split, isMoveOriginal, resultText), resultText)

        Assert.False(isMoveOriginal)
        ' The manager still returns True, but nothing reaches OrderTransaction and the split keeps
        ' its open status 15.
        Assert.Empty(db.Query("Select * From OrderTransaction").Rows)
        Assert.Equal(15, CInt(db.Bill(split.TransactionID)("TransactionStatusID")))
    End Sub

    <Fact>
    Public Sub Split_MoveCompleteTransactionAfterPayment_KeepsTheOriginalWhileAnotherSplitIsOpen()
        Dim split As Data_TransactionDetail = PaidSplitOfTable5()
        Dim resultText As String = ""
        ' A second split is taken from the original's remaining order 1 before split 1 is closed.
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, Orders(1, 1D), 2, FrontDatabase.StaffID, resultText), resultText)
        Dim isMoveOriginal As Boolean = True

        Assert.True(manager.Split_MoveCompleteTransactionAfterPayment(split, isMoveOriginal, resultText), resultText)

        Assert.False(isMoveOriginal)
        ' The still-open split 2 keeps the original flagged as split, and its link row survives.
        Assert.Equal(1, CInt(db.Bill(transID)("IsSplitTransaction")))
        Assert.Equal(1, db.Query("Select * From SplitOrderTransactionFront Where SplitNo = 2").Rows.Count)
    End Sub

    <Fact>
    Public Sub Split_MoveCompleteTransactionAfterPayment_ClosesTheTableWhenTheLastSplitIsPaid()
        ' A kitchen-display shop with auto close after paid keeps paid bills in the front tables (they go to the
        ' display, not to the real tables), so the paid split is still listed.
        db.Execute("Update MainProperty Set AutoCloseTransactionAfterPaid = 1")
        ' Reloads the front state so the manager sees the changed shop setting.
        db.LoadFrontState()
        ' A shared flag outside the database; Dispose sets it back so later tests do not inherit
        ' it.
        clsUtilData.POSHasKDSSystem = True
        ' Moving every order into the split leaves the original with nothing on it.
        Dim split As Data_TransactionDetail = PaidSplitOfTable5(movingEveryOrder:=True)
        Dim isMoveOriginal As Boolean = False
        Dim resultText As String = ""

        Assert.True(manager.Split_MoveCompleteTransactionAfterPayment(split, isMoveOriginal, resultText), resultText)

        ' Here the manager reports that the original was moved as well.
        Assert.True(isMoveOriginal)
        ' The emptied original is moved to OrderTransaction with HasOrder 0 and leaves the front
        ' table.
        Assert.Equal(0, CInt(db.Query("Select HasOrder From OrderTransaction Where TransactionID = @p0", transID).Rows(0)(0)))
        Assert.Empty(db.Query("Select * From OrderTransactionFront Where TransactionID = @p0", transID).Rows)
        Assert.Empty(db.Query("Select * From TableNoForOrder").Rows)
        ' With the last split paid, the table's order link is removed and table 5 is set to status
        ' 0.
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo Where TableID = 5").Rows(0)(0)))
    End Sub

    ''' <summary>Opens a bill for 2 guests on table 5 with orders of product 10 ({OrderDetailID, Amount, Price}), sent to the kitchen.</summary>
    Private Sub OpenBillOnTable5(ParamArray orders()() As Decimal)
        ' Each test calls this at most once, directly or through PaidSplitOfTable5, so product 10
        ' is inserted once per database.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
        Dim opened As Data_TransactionDetail = db.OpenBill(manager, 5)
        transID = opened.TransactionID
        ' Each row is {OrderDetailID, Amount, Price}; the ID is passed as Decimal only so one
        ' ParamArray can hold all three values.
        For Each o In orders
            ' The price is written as both Price and RetailPrice, and the order status and sale
            ' mode are fixed at 1 for every line.
            db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                       "Values(@p0, @p1, @p2, 10, @p3, @p4, @p4, 1, 1)", CInt(o(0)), transID, opened.ComputerID, o(1), o(2))
        Next
    End Sub

    ''' <summary>
    ''' Splits order 2 (or both orders) of a bill on table 5 to split 1 and marks that split paid as payment leaves it
    ''' (split status 2, a receipt); returns the split as the front end reads it, payment complete.
    ''' </summary>
    Private Function PaidSplitOfTable5(Optional ByVal movingEveryOrder As Boolean = False) As Data_TransactionDetail
        OpenBillOnTable5({1, 1D, 50D}, {2, 1D, 80D})
        Dim resultText As String = ""
        Assert.True(manager.Split_SplitTransactionTo(transID, 1, If(movingEveryOrder, Orders(1, 1D, 2, 1D), Orders(2, 1D)), 1, FrontDatabase.StaffID, resultText), resultText)
        Dim splitTransID As Integer = SplitID(1)
        ' These two updates mimic what payment leaves on a split: link status 2, plus a receipt,
        ' paid time and paying staff on the split bill.
        db.Execute("Update SplitOrderTransactionFront Set SplitTransactionStatusID = 2 Where SplitTransactionID = @p0", splitTransID)
        db.Execute("Update OrderTransactionFront Set ReceiptID = 1, PaidTime = Now(), PaidStaffID = @p1 Where TransactionID = @p0", splitTransID, FrontDatabase.StaffID)
        Dim split As New Data_TransactionDetail
        ' Reading the split back gives the detail object that the close-after-payment call
        ' expects.
        Assert.True(manager.RefreshTransactionDetail(splitTransID, 1, split, resultText), resultText)
        ' Set by hand because the tests above turn this flag off to check the unpaid path.
        split.IsPaymentComplete = True
        Return split
    End Function

    Private Function SplitID(ByVal splitNo As Integer) As Integer
        ' Rows(0) throws when no split with that number exists; each test has one original, so
        ' SplitNo identifies a single link.
        Return CInt(db.Query("Select SplitTransactionID From SplitOrderTransactionFront Where SplitNo = @p0", splitNo).Rows(0)(0))
    End Function

    ''' <summary>{OrderID, amount, OrderID, amount ...} as the split list.</summary>
    Private Shared Function Orders(ParamArray idAndAmount() As Decimal) As List(Of Data_OrderAndAmount)
        Dim list As New List(Of Data_OrderAndAmount)
        ' Values are read in pairs, so an odd count indexes past the end of the array and throws.
        For i As Integer = 0 To idAndAmount.Length - 1 Step 2
            list.Add(New Data_OrderAndAmount With {.iOrderID = CInt(idAndAmount(i)), .fAddAmount = idAndAmount(i + 1)})
        Next
        Return list
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared KDS flag is reset before the database goes, whether or not the test changed
        ' it.
        clsUtilData.POSHasKDSSystem = False
        db.Dispose()
    End Sub
End Class
