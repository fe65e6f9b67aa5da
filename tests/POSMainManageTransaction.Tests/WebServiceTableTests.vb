''' <summary>Table and order calls of the web service (move, combine, split, move order, delete, seat, group), through the web-service instance.</summary>
Public Class WebServiceTableTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so each test gets its own
    ''' FrontDatabase and web-service object. The service is built on the same DbUtil and connection
    ''' as db, so every row it writes can be read back by the db queries in the assertions.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly web As New Global.POSMainManageTransaction.POSMainManageTransaction(db.DbUtil, db.Conn, True)
    ''' <summary>
    ''' resultID and resultText are passed into each service call and read back afterwards.
    ''' resultText is also used as the assertion message, so a failed call shows the service's own
    ''' explanation.
    ''' </summary>
    Private resultID As Integer = -1
    Private resultText As String = ""

    Public Sub New()
        ' Every order that AddOrder writes uses ProductID 10, so this product row must exist
        ' before any test opens a table.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
    End Sub

    <Fact>
    Public Sub WebService_MoveTableFromTableID_MovesTheBillWithTheReasonAndLeavesNoTableHeld()
        db.GrantPermission("MoveCombine_Table")
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)

        ' The reason object carries the authorizing staff and the note text; the move is called
        ' with the source and target table IDs.
        Assert.True(web.WebService_MoveTableFromTableID(1, 2, Reason("Window seat"), resultID, resultText), resultText)

        Assert.Equal(2, CInt(db.Bill(transID)("TableID")))
        Assert.Equal({2}, db.Links(transID))
        ' After the move, table 1 is back to status 0 and table 2 holds the bill with status 1.
        Assert.Equal({0, 1}, {db.TableStatusOf(1), db.TableStatusOf(2)})
        ' OpenTable already cleared every CurrentAccessComputer, so a sum of 0 here shows the move
        ' released any table hold it took.
        Assert.Equal(0, CInt(db.Query("Select Sum(CurrentAccessComputer) From TableNo").Rows(0)(0)))
        Dim history As DataRow = db.Query("Select * From HistoryOfMoveTable").Rows(0)
        ' The history row records the move as function ID 8. Combining a table is recorded as 9,
        ' as the combine test checks.
        Assert.Equal({1, 2, 8}, {CInt(history("FromTableID")), CInt(history("ToTableID")), CInt(history("FrontFunctionID"))})
    End Sub

    <Fact>
    Public Sub WebService_MoveTableFromTableID_RefusesAStaffWithoutThePermissionWithoutAsking()
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)

        ' No permission is granted here, so the call must fail on its own and must not prompt for
        ' authorization.
        Assert.False(web.WebService_MoveTableFromTableID(1, 2, Reason(""), resultID, resultText))

        ' 99 is the result ID that every refusal in these tests expects.
        Assert.Equal(99, resultID)
        Assert.Equal("ไม่สามารถให้ย้ายหรือรวมโต๊ะได้เพราะท่านไม่มีสิทธิ์", resultText)
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
    End Sub

    <Fact>
    Public Sub WebService_MoveTableFromTableID_RefusesATableInUseOnAnotherComputer()
        db.GrantPermission("MoveCombine_Table")
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)
        ' This marks table 1 as held by computer 2 after OpenTable has cleared all holds.
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 1")

        Assert.False(web.WebService_MoveTableFromTableID(1, 2, Reason(""), resultID, resultText))

        Assert.Equal(99, resultID)
        Assert.Equal("มีเครื่องอื่นใช้งานโต๊ะตัวนี้อยู่ ไม่อนุญาตให้ทำการเปลี่ยนแปลงรายการได้", resultText)
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
        ' The other computer's hold is left as it was and no history row is written, so the
        ' refusal happens before anything is changed.
        Assert.Equal(2, CInt(db.Query("Select CurrentAccessComputer From TableNo Where TableID = 1").Rows(0)(0)))
        Assert.Equal(0, db.Query("Select * From HistoryOfMoveTable").Rows.Count)
    End Sub

    <Fact>
    Public Sub WebService_MoveTableFromTableID_AfterTheBillDetailIsPrintedNeedsTheEditPermission()
        db.GrantPermission("MoveCombine_Table")
        ' Every test that changes ProductLevel calls LoadFrontState before opening the bill, so
        ' the service reads the new settings.
        db.Execute("Update ProductLevel Set AllowMoveOrderAfterPrintBillDetail = 1, LockEditOrderAfterPrintBillDetail = 1")
        db.LoadFrontState()
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)
        ' Setting NoPrintBillDetail to 1 marks the bill detail as printed once, which brings in
        ' the lock-after-print rule.
        db.Execute("Update OrderTransactionFront Set NoPrintBillDetail = 1 Where TransactionID = @p0", transID)

        Assert.False(web.WebService_MoveTableFromTableID(1, 2, Reason(""), resultID, resultText))

        Assert.Equal(99, resultID)
        ' The move permission alone is not enough once the detail is printed; the refusal text
        ' here differs from the one for a missing move permission.
        Assert.Equal("ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์", resultText)
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
    End Sub

    <Fact>
    Public Sub WebService_CombineTableFromTableID_AddsFreeTablesToTheBill()
        db.GrantPermission("MoveCombine_Table")
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)
        db.AddTable(3)

        Assert.True(web.WebService_CombineTableFromTableID(1, {2, 3}, Reason(""), resultID, resultText), resultText)

        ' The links are sorted first because their order is not part of what is checked.
        Assert.Equal({1, 2, 3}, db.Links(transID).OrderBy(Function(t) t))
        Assert.Equal({1, 1, 1}, {db.TableStatusOf(1), db.TableStatusOf(2), db.TableStatusOf(3)})
        ' One history row is written per table added: two tables give two rows with function ID 9.
        Assert.Equal(2, db.Query("Select * From HistoryOfMoveTable Where FrontFunctionID = 9").Rows.Count)
    End Sub

    <Fact>
    Public Sub WebService_SplitCombinedTableFromTableID_FreesOneTableOfTheBill()
        db.GrantPermission("MoveCombine_Table")
        Dim transID As Integer = OpenTable(1, 50D)
        db.AddTable(2)
        ' The tables are combined first so the bill holds tables 1 and 2 before one of them is
        ' split off.
        Assert.True(web.WebService_CombineTableFromTableID(1, {2}, Reason(""), resultID, resultText), resultText)

        ' A split is addressed by transaction and computer ID, not by table, and lists the tables
        ' to free.
        Assert.True(web.WebService_SplitCombinedTableFromTableID(transID, FrontDatabase.ComputerID, {1}, Reason(""), resultID, resultText), resultText)

        Assert.Equal({2}, db.Links(transID))
        Assert.Equal({0, 1}, {db.TableStatusOf(1), db.TableStatusOf(2)})
        ' With table 1 freed, the bill's main TableID moves to the table it still holds.
        Assert.Equal(2, CInt(db.Bill(transID)("TableID")))
    End Sub

    <Fact>
    Public Sub WebService_MoveOrderToOtherTable_KeepsTheReasonSentWithoutAsking()
        db.GrantPermission("MoveOrderBetweenTable", 206)
        ' This setting requires a note for moves. The test shows that the ReasonText already sent
        ' is accepted and stored without a further prompt.
        db.Execute("Update ProductLevel Set RequiredNoteMoveTableAndOrder = 1")
        db.LoadFrontState()
        Dim fromID As Integer = OpenTable(1, 50D, 2D)
        AddOrder(fromID, 2, 20D, 1D, 0)
        Dim toID As Integer = OpenTable(2, 30D)
        Dim afterMove As New Data_TableDetail

        ' One unit of order 1 (amount 2) moves to table 2. The source bill keeps order 1 with
        ' amount 1 plus its order 2.
        Assert.True(web.WebService_MoveOrderToOtherTable(1, New List(Of Data_OrderAndAmount) From {New Data_OrderAndAmount With {.iOrderID = 1, .fAddAmount = 1}},
                                                         2, Reason("Guests moved"), afterMove, resultID, resultText), resultText)

        ' afterMove is filled with the source table's details, so its table ID is 1.
        Assert.Equal(1, afterMove.iTableID)
        Assert.Equal({"1:1", "2:1"}, db.Lines(fromID))
        ' The target already had its own order 1:1. The moved unit arrives as a new order 2 with
        ' amount 1.
        Assert.Equal({"1:1", "2:1"}, db.Lines(toID))
        Dim history As DataRow = db.Query("Select * From HistoryOfMoveOrderDetail").Rows.Cast(Of DataRow)().Single()
        ' The history row links source order 1 to the new target order 2.
        Assert.Equal({fromID, 1, toID, 2}, {CInt(history("FromTransactionID")), CInt(history("FromOrderDetailID")), CInt(history("ToTransactionID")), CInt(history("ToOrderDetailID"))})
        Assert.Equal("Guests moved", CStr(history("MoveReason")))
    End Sub

    <Fact>
    Public Sub WebService_MoveOrderToOtherTable_RefusesAnItemOfAProductSet()
        db.GrantPermission("MoveOrderBetweenTable", 206)
        Dim fromID As Integer = OpenTable(1, 50D)
        ' A set type of -1 makes order 2 an item inside a product set, which may not be moved on
        ' its own.
        AddOrder(fromID, 2, 20D, 1D, -1)
        Dim toID As Integer = OpenTable(2, 30D)
        Dim afterMove As New Data_TableDetail

        Assert.False(web.WebService_MoveOrderToOtherTable(1, New List(Of Data_OrderAndAmount) From {New Data_OrderAndAmount With {.iOrderID = 2, .fAddAmount = 1}},
                                                          2, Reason(""), afterMove, resultID, resultText))

        Assert.Equal(99, resultID)
        Assert.Equal("Not allow to move item(s) in product set from iOrder.", resultText)
        ' Neither bill changes when the move is refused.
        Assert.Equal({"1:1", "2:1"}, db.Lines(fromID))
        Assert.Equal({"1:1"}, db.Lines(toID))
    End Sub

    <Fact>
    Public Sub WebService_DeleteOrderInTransaction_VoidsTheSentOrder()
        Dim transID As Integer = OpenTable(1, 50D)
        ' The transaction detail for table 1 is built by a separate manager and handed to the
        ' delete call.
        Dim detail As Data_TransactionDetail = db.Refresh(db.NewManager(), 1)

        Assert.True(web.WebService_DeleteOrderInTransaction({1}, Reason("Wrong dish"), detail, resultID, resultText), resultText)

        Assert.Equal(0, resultID)
        Dim row As DataRow = db.Query("Select * From OrderDetailFront Where TransactionID = @p0", transID).Rows(0)
        ' The voided order gets status 3 and the staff ID carried by the reason object.
        Assert.Equal({3, FrontDatabase.StaffID}, {CInt(row("OrderStatusID")), CInt(row("VoidStaffID"))})
        ' Order 1 was the only order, so voiding it leaves a subtotal of 0.
        Assert.Equal(0D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub WebService_DeleteOrderWithAmountInTransaction_VoidsPartOfTheOrder()
        Dim transID As Integer = OpenTable(1, 50D, 3D)
        Dim detail As Data_TransactionDetail = db.Refresh(db.NewManager(), 1)

        ' This removes amount 1 from order 1, which holds 3 units at 50 each.
        Assert.True(web.WebService_DeleteOrderWithAmountInTransaction(1, 1D, Reason("Wrong dish"), detail, resultID, resultText), resultText)

        ' Order 1 keeps 2 units, and the removed unit becomes a new order 2. Order 2 is the one
        ' found voided with status 3.
        Assert.Equal({"1:2", "2:1"}, db.Lines(transID))
        Assert.Equal(3, CInt(db.Query("Select OrderStatusID From OrderDetailFront Where OrderDetailID = 2").Rows(0)(0)))
        ' The subtotal counts only the 2 units still active: 2 × 50 = 100.
        Assert.Equal(100D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    <Fact>
    Public Sub WebService_DeleteOrderInTransaction_RefusesSentOrdersOnceTheBillDetailIsPrinted()
        db.Execute("Update ProductLevel Set LockEditOrderAfterPrintBillDetail = 3")
        db.LoadFrontState()
        Dim transID As Integer = OpenTable(1, 50D)
        db.Execute("Update OrderTransactionFront Set NoPrintBillDetail = 1 Where TransactionID = @p0", transID)
        Dim detail As Data_TransactionDetail = db.Refresh(db.NewManager(), 1)

        Assert.False(web.WebService_DeleteOrderInTransaction({1}, Reason(""), detail, resultID, resultText))

        Assert.Equal(99, resultID)
        ' The order stays at status 1, so the refusal voided nothing.
        Assert.Equal(1, CInt(db.Query("Select OrderStatusID From OrderDetailFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub WebService_SetSeatNoAndOrderGroupNo_SetThemOnTheOrders()
        Dim transID As Integer = OpenTable(1, 50D)
        AddOrder(transID, 2, 20D, 1D, 0)
        Dim detail As Data_TransactionDetail = db.Refresh(db.NewManager(), 1)

        ' The seat number is set on order 2 only. The group number is then set on both orders
        ' through the same detail object.
        Assert.True(web.WebService_SetSeatNoToOrderData(3, {2}, detail, resultID, resultText), resultText)
        Assert.True(web.WebService_SetOrderGroupNoToOrderData(4, {1, 2}, detail, resultID, resultText), resultText)

        Dim rows = db.Query("Select SeatID, OrderGroupNo From OrderDetailFront Order By OrderDetailID").Rows.Cast(Of DataRow)()
        ' Order 1 never got a seat, so it reads 0. Both orders read group 4.
        Assert.Equal({"0:4", "3:4"}, rows.Select(Function(r) r(0).ToString() & ":" & r(1).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub WebService_AddEditOtherIncomeForList_AddsAndChangesTheIncomesOfTheBill()
        Dim transID As Integer = OpenTable(1, 50D)
        db.Execute("Insert Into OtherIncomeDetailFront(TransactionID, ComputerID, IncomeName, IncomeAmount) Values(@p0, 1, 'Corkage', 10)", transID)
        Dim incomeID As Integer = CInt(db.Query("Select IncomeID From OtherIncomeDetailFront Where TransactionID = @p0", transID).Rows(0)(0))
        Dim detail As Data_TransactionDetail = db.Refresh(db.NewManager(), 1)
        ' The entry with an IncomeID changes the existing row from 10 to 15. The entry without one
        ' adds a new row.
        Dim incomes As New List(Of Data_AddEditOtherIncome) From {
            New Data_AddEditOtherIncome With {.IncomeID = incomeID, .IncomeName = "Corkage", .IncomeAmount = 15D},
            New Data_AddEditOtherIncome With {.IncomeName = "Delivery", .IncomeAmount = 20D}}

        Assert.True(web.WebService_AddEditOtherIncomeForList(detail, incomes, resultText), resultText)

        Dim rows = db.Query("Select IncomeName, IncomeAmount From OtherIncomeDetailFront Where TransactionID = @p0 Order By IncomeID", transID).Rows.Cast(Of DataRow)()
        ' Formatting with 0.## makes the decimal amounts compare as 15 and 20 whatever scale the
        ' column returns.
        Assert.Equal({"Corkage:15", "Delivery:20"}, rows.Select(Function(r) r(0).ToString() & ":" & CDec(r(1)).ToString("0.##")).ToArray())
        ' The bill total and the refreshed summary both hold 15 + 20 = 35.
        Assert.Equal(35D, CDec(db.Bill(transID)("OtherIncome")))
        Assert.Equal(35D, detail.TransactionSummary.fOtherIncomeSummary)
    End Sub

    <Fact>
    Public Sub WebService_Buffet_SetNoOfCustomerByBuffetProduct_SetsTheGuestsFromTheBuffetProductsWhenTheShopSavesThem()
        Dim transID As Integer = OpenTable(1, 299D, 3D)
        AddOrder(transID, 2, 20D, 2D, 0)
        ' Order 2 is moved to product 11, so only order 1 (3 units of product 10) counts as a
        ' buffet product once product 10 is registered below.
        db.Execute("Update OrderDetailFront Set ProductID = 11 Where OrderDetailID = 2")
        db.Execute("Insert Into ProductBuffetSetting(ProductBuffetID) Values(10)")
        db.Execute("Update ProductLevel Set HasBuffetFeature = 1")
        db.LoadFrontState()
        Try
            web.WebService_Buffet_SetNoOfCustomerByBuffetProduct(transID, FrontDatabase.ComputerID)
            ' With the save type still at 0, NoCustomer stays at the 2 guests the bill was opened
            ' with.
            Assert.Equal(2, CInt(db.Bill(transID)("NoCustomer")))

            ' With the save type set to 1, the guest count becomes the 3 units of the buffet
            ' product.
            clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType = 1
            web.WebService_Buffet_SetNoOfCustomerByBuffetProduct(transID, FrontDatabase.ComputerID)
            Assert.Equal(3, CInt(db.Bill(transID)("NoCustomer")))
        Finally
            ' The save type is shared state, so it is reset in Finally to keep it from leaking
            ' into other tests.
            clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType = 0
        End Try
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>A bill for two guests on table tableID with one sent order (ID 1) of product 10; returns its ID.</summary>
    Private Function OpenTable(ByVal tableID As Integer, ByVal price As Decimal, Optional ByVal amount As Decimal = 1D) As Integer
        db.AddTable(tableID)
        Dim transID, comID As Integer
        Dim status As TableStatus
        Dim front = db.NewManager()
        ' The bill is opened through the front manager with 2 guests. The new transaction ID comes
        ' back through transID.
        Assert.True(front.OpenNewTransactionFromEmptyTable(tableID, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        ' The first order on every bill gets order ID 1. Tests that add a second order give it ID
        ' 2.
        AddOrder(transID, 1, price, amount, 0)
        ' Opening a table leaves it held. Clearing every hold lets the service take the table, and
        ' lets a test set its own hold afterwards.
        db.Execute("Update TableNo Set CurrentAccessComputer = 0")
        Return transID
    End Function

    Private Sub AddOrder(ByVal transID As Integer, ByVal orderID As Integer, ByVal price As Decimal, ByVal amount As Decimal, ByVal setType As Integer)
        ' The computer and table IDs are copied from the bill row, so the order matches whatever
        ' OpenTable created. The price fills both Price and RetailPrice, and status 1 marks the
        ' order as sent.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, ProductSetType, SaleMode, OrderTableID) " &
                   "Select @p0, @p1, ComputerID, 10, @p2, @p3, @p3, 1, @p4, 1, TableID From OrderTransactionFront Where TransactionID = @p1", orderID, transID, amount, price, setType)
        ' HasOrder is set by hand because the order row is inserted directly rather than through
        ' the service.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0", transID)
    End Sub

    Private Shared Function Reason(ByVal text As String) As Data_POSAuthorize
        ' The same test staff authorizes every action, and the one text fills both reason fields.
        Return New Data_POSAuthorize With {.AuthorizeStaffID = FrontDatabase.StaffID, .ReasonText = text, .AllReasonText = text}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing db releases each test's own database after the test finishes.
        db.Dispose()
    End Sub
End Class
