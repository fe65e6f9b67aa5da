''' <summary>Moving a bill to another table, combining tables and splitting combined tables, through the public class.</summary>
Public Class TableMoveCombineTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own class instance, so this database and everything written to it last
    ''' for one test and are released in Dispose.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' Every call under test goes through this one manager, built on the same database that the
    ''' asserts query.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' Receives each call's message. Passing it to Assert.True as the failure text makes a refused
    ''' call show its reason.
    ''' </summary>
    Private resultText As String = ""

    Public Sub New()
        ' Granted for every test in this class, before any move, combine or split is attempted.
        db.GrantPermission("MoveCombine_Table")
        ' Product 10 is the product of every order that OpenTable writes.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
    End Sub

    <Fact>
    Public Sub MoveTableFromTableID_MovesTheBillToAFreeTable()
        ' Two orders of 50 each, so the moved bill totals 100, the TotalPrice asserted in the
        ' history row.
        Dim transID As Integer = OpenTable(1, 2, 50D)
        db.AddTable(2)
        ' A checker system (1): order 1 already served at table 1, order 2 not yet.
        db.Execute("Insert Into OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, ShopID, TableID, FinishDateTime) " &
                   "Values(@p0, 1, 1, 1, 1, Now()), (@p0, 1, 2, 1, 1, Null)", transID)
        ' Set after the rows are written. UseCheckerSystem reloads the front state so the setting
        ' is in force for the move.
        UseCheckerSystem(1)

        Assert.True(manager.MoveTableFromTableID(1, 2, resultText), resultText)

        ' The emptied table goes back to status 0 with no name, while the target takes status 1
        ' and the bill's name.
        AssertTable(1, 0, Nothing)
        AssertTable(2, 1, "Guest")
        Assert.Equal(2, CInt(db.Bill(transID)("TableID")))
        ' A move replaces the bill's table link rather than adding one, so only table 2 stays
        ' linked.
        Assert.Equal({2}, db.Links(transID))
        ' The same transaction appears on both sides because the target was free. Front function 8
        ' marks a move.
        AssertHistory(transID, 1, transID, 2, 8, 100D)
        ' Only the order not yet served follows the bill: order 1 keeps table 1 and order 2 now
        ' has table 2.
        Assert.Equal({1, 2}, db.Query("Select TableID From OrderProcessDetailFront Order By OrderDetailID").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
    End Sub

    <Fact>
    Public Sub MoveTableFromTransactionDetail_JoinsTheBillOnAnOccupiedTable()
        Dim fromID As Integer = OpenTable(1, 1, 50D)
        ' Table 2 is occupied, so the move joins table 1's bill (50) into table 2's bill (30).
        Dim toID As Integer = OpenTable(2, 1, 30D)
        Dim detail As Data_TransactionDetail = db.Refresh(manager, 1)

        ' The detail passed in is rewritten to describe the bill it joined.
        Assert.True(manager.MoveTableFromTransactionDetail(detail, 2, resultText), resultText)

        Assert.Equal(toID, detail.TransactionID)
        Assert.Equal(2, detail.TableID)
        ' 50 + 30, because both bills' orders now sit on the target bill.
        Assert.Equal(80D, detail.TransactionSummary.fSubTotalPrice)
        AssertTable(1, 0, Nothing)
        Assert.Equal(1, db.TableStatusOf(2))
        ' Two guests from each bill: 2 + 2.
        Assert.Equal(4, CInt(db.Bill(toID)("NoCustomer")))
        Assert.Equal(2, db.Query("Select * From OrderDetailFront Where TransactionID = @p0", toID).Rows.Count)
        AssertClosedByMove(fromID)
        ' The history row keeps the source transaction and only its own total of 50, not the
        ' joined 80.
        AssertHistory(fromID, 1, toID, 2, 8, 50D)
        Dim moved As DataRow = db.Query("Select * From HistoryOfMoveOrderDetail").Rows.Cast(Of DataRow)().Single()
        ' Order 1 of the source bill becomes order 2 of the target, the number after the target's
        ' one existing order.
        Assert.Equal({fromID, 1, toID, 2}, {CInt(moved("FromTransactionID")), CInt(moved("FromOrderDetailID")), CInt(moved("ToTransactionID")), CInt(moved("ToOrderDetailID"))})
    End Sub

    <Fact>
    Public Sub MoveTableFromTransactionDetail_WithProperty127TheOrderHistoryTellsWhatTheTargetHadAlready()
        ' Program property 127: the history of moved orders gives the amount of each product already on the target.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue) Values(127, 1)")
        ' Reloaded so that property 127, inserted just above, is in force for the move.
        db.LoadFrontState()
        Dim fromID As Integer = OpenTable(1, 1, 50D)
        ' The target has two orders of product 10, which gives the ToAmountBeforeMove of 2
        ' asserted below.
        Dim toID As Integer = OpenTable(2, 2, 30D)
        ' The target also holds an order of product 20 not sent yet, which nothing moved matches.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(3, @p0, 1, 20, 1, 40, 40, 2, 1)", toID)

        ' The expected rows are read highest FromOrderDetailID first, with decimals trimmed by
        ' "0.##". The moved order 1 of product 10 lands as order 4, after the target's orders 1 to
        ' 3, with 2 already there and 1 moved. Product 20, which nothing moved matches, still gets
        ' a row: FromOrderDetailID 0, its order 3 holding 1, and 0 moved.
        Assert.True(manager.MoveTableFromTransactionDetail(db.Refresh(manager, 1), 2, resultText), resultText)

        ' "FromOrderDetailID:ProductID:ToOrderDetailID:ToAmountBeforeMove:MoveAmount"
        Assert.Equal({"1:10:4:2:1", "0:20:3:1:0"}, db.Query("Select FromOrderDetailID, ProductID, ToOrderDetailID, ToAmountBeforeMove, MoveAmount From HistoryOfMoveOrderDetail " &
                     "Where FromTransactionID = @p0 AND ToTransactionID = @p1 Order By FromOrderDetailID Desc", fromID, toID).Rows.Cast(Of DataRow)().
                     Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), v.ToString())))))
    End Sub

    <Fact>
    Public Sub MoveTableFromTransactionDetail_TakesTheDiscountsFromRedeemedPointsToTheJoinedBill()
        ' Discounts paid with redeemed points (the front end's setting): one on the bill that joins table 2's.
        clsUtilData.POSDiscountFromRedeemPoint = True
        ' The setting is shared static state, so the Finally resets it whatever the outcome and
        ' keeps it from reaching other tests.
        Try
            Dim fromID As Integer = OpenTable(1, 1, 50D)
            Dim toID As Integer = OpenTable(2, 1, 30D)
            ' The redeemed-point discount belongs to the bill that the move will close.
            db.Execute("Insert Into DiscountFromRedeemPoint(TransactionID, ComputerID, MemberID, RedeemPoint, DiscountAmount) Values(@p0, 1, 7, 100, 10)", fromID)

            Assert.True(manager.MoveTableFromTransactionDetail(db.Refresh(manager, 1), 2, resultText), resultText)

            ' After the join, the discount row points at the receiving bill.
            Assert.Equal(toID, CInt(db.Query("Select TransactionID From DiscountFromRedeemPoint").Rows(0)(0)))
        Finally
            clsUtilData.POSDiscountFromRedeemPoint = False
        End Try
    End Sub

    <Fact>
    Public Sub MoveTableFromTableID_RefusesATableInUseOnAnotherComputer()
        Dim transID As Integer = OpenTable(1, 1, 50D)
        OpenTable(2, 1, 30D)
        ' Set after OpenTable, whose last step clears every table's access computer.
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 2")

        ' Refused because computer 2 holds table 2, and the message names that computer.
        Assert.False(manager.MoveTableFromTableID(1, 2, resultText))

        Assert.Equal("โต๊ะตัวนี้กำลังถูกใช้งานโดยPOS 2(T2) จึงไม่สามารถดำเนินการต่อได้", resultText)
        ' Nothing changed: the bill stays on table 1, no history is written, and table 1 is not
        ' left held by this computer.
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
        Assert.Equal(0, db.Query("Select * From HistoryOfMoveTable").Rows.Count)
        Assert.Equal(0, CInt(db.Query("Select CurrentAccessComputer From TableNo Where TableID = 1").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CombineTableFromTableID_AddsAFreeTableToTheBill()
        Dim transID As Integer = OpenTable(1, 1, 50D)
        db.AddTable(2)

        ' Table 2 is free, so the combine adds it to table 1's bill instead of moving the bill.
        Assert.True(manager.CombineTableFromTableID(1, 2, resultText), resultText)

        Assert.Equal(1, db.TableStatusOf(1))
        AssertTable(2, 1, "Guest")
        ' Unlike a move, table 1 stays linked alongside table 2 and remains the bill's TableID.
        Assert.Equal({1, 2}, db.Links(transID))
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
        ' Front function 9 marks a combine, and the total is the bill's 50.
        AssertHistory(transID, 1, transID, 2, 9, 50D)
    End Sub

    <Fact>
    Public Sub CombineTableFromTableID_JoinsSeveralTablesIntoTheBillOfAnOccupiedOne()
        Dim fromID As Integer = OpenTable(1, 1, 50D)
        Dim toID As Integer = OpenTable(2, 1, 30D)
        db.AddTable(3)
        ' A kitchen display (3) showing each bill's order on its table.
        db.Execute("Insert Into KDS_OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, TableID) Values(@p0, 1, 1, 1), (@p1, 1, 1, 2)", fromID, toID)
        ' Checker system 3 is set on every product level and reloaded into the front state.
        UseCheckerSystem(3)

        ' Table 1's bill joins occupied table 2's bill, and free table 3 is added as well.
        Assert.True(manager.CombineTableFromTableID(1, {2, 3}, resultText), resultText)

        ' Sorted first, since the asserts require only that all three tables are linked.
        Assert.Equal({1, 2, 3}, db.Links(toID).OrderBy(Function(t) t))
        AssertTable(1, 1, "Guest")
        Assert.Equal(1, db.TableStatusOf(2))
        AssertTable(3, 1, "Guest")
        ' The bill's TableID becomes table 1, the first argument, even though the surviving
        ' transaction came from table 2.
        Assert.Equal(1, CInt(db.Bill(toID)("TableID")))
        Assert.Equal(2, db.Query("Select * From OrderDetailFront Where TransactionID = @p0", toID).Rows.Count)
        AssertClosedByMove(fromID)
        ' Two history rows are written. The join from table 1 carries the closed bill, and the
        ' addition of table 3 carries the receiving bill. Both record 50.
        AssertHistory(fromID, 1, toID, 2, 9, 50D)
        AssertHistory(toID, 1, toID, 3, 9, 50D)
        Dim kds As DataTable = db.Query("Select TransactionID, OrderDetailID, TableID From KDS_OrderProcessDetailFront Order By OrderDetailID")
        ' Both kitchen display rows now belong to the receiving bill on table 1. The moved order
        ' is renumbered 2, after the receiving bill's own order 1.
        Assert.Equal({toID, 1, 1, toID, 2, 1}, kds.Rows.Cast(Of DataRow)().SelectMany(Function(r) r.ItemArray.Select(Function(v) CInt(v))))
        ' Exactly one kitchen display transaction row exists for the receiving bill.
        Assert.Equal(1, db.Query("Select * From KDSTransactionDetailFront Where TransactionID = @p0", toID).Rows.Count)
    End Sub

    <Fact>
    Public Sub CombineTableFromTableID_WithItselfChangesNothing()
        Dim transID As Integer = OpenTable(1, 1, 50D)

        ' Combining a table with itself still reports success, but it writes no history and adds
        ' no link.
        Assert.True(manager.CombineTableFromTableID(1, 1, resultText), resultText)

        Assert.Equal({1}, db.Links(transID))
        Assert.Equal(0, db.Query("Select * From HistoryOfMoveTable").Rows.Count)
    End Sub

    <Fact>
    Public Sub CombineTableFromTransactionDetail_JoinsTheBillsOfSeveralTables()
        Dim firstID As Integer = OpenTable(1, 1, 50D)
        Dim secondID As Integer = OpenTable(2, 1, 30D)
        db.AddTable(3)
        ' The detail is table 2's bill (30).
        Dim detail As Data_TransactionDetail = db.Refresh(manager, 2)

        ' Table 2's bill joins occupied table 1's bill (50), and free table 3 is added.
        Assert.True(manager.CombineTableFromTransactionDetail(detail, {1, 3}, resultText), resultText)

        Assert.Equal(firstID, detail.TransactionID)
        Assert.Equal(1, detail.TableID)
        ' 50 from table 1 plus 30 from table 2.
        Assert.Equal(80D, detail.TransactionSummary.fSubTotalPrice)
        Assert.Equal({1, 2, 3}, db.Links(firstID).OrderBy(Function(t) t))
        AssertClosedByMove(secondID)
    End Sub

    <Fact>
    Public Sub SplitCombinedTableFromTableID_FreesOneTableOfTheBill()
        Dim transID As Integer = CombinedOnTables1To3()

        ' Splits table 1 off the bill that was opened on it and combined with tables 2 and 3.
        Assert.True(manager.SplitCombinedTableFromTableID(transID, FrontDatabase.ComputerID, 1, resultText), resultText)

        Assert.Equal({2, 3}, db.Links(transID))
        AssertTable(1, 0, Nothing)
        AssertTable(2, 1, "Guest")
        ' With table 1 gone, the bill's TableID moves to table 2, now the first of its remaining
        ' links.
        Assert.Equal(2, CInt(db.Bill(transID)("TableID")))
        ' A split writes a history row with no target: transaction 0, table 0, front function 33.
        AssertHistory(transID, 1, 0, 0, 33, 50D)
    End Sub

    <Fact>
    Public Sub SplitCombinedTableFromTableID_KeepsOneTableWhenAllAreSplit()
        Dim transID As Integer = CombinedOnTables1To3()

        ' Splitting every table still leaves the bill with one: table 1 stays linked and in use,
        ' and the others are freed.
        Assert.True(manager.SplitCombinedTableFromTableID(transID, FrontDatabase.ComputerID, {1, 2, 3}, resultText), resultText)

        Assert.Equal({1}, db.Links(transID))
        Assert.Equal(1, db.TableStatusOf(1))
        AssertTable(2, 0, Nothing)
        AssertTable(3, 0, Nothing)
        Assert.Equal(1, CInt(db.Bill(transID)("TableID")))
    End Sub

    <Fact>
    Public Sub SplitCombinedTableFromTableID_OfATableNotCombinedChangesNothing()
        Dim transID As Integer = OpenTable(1, 1, 50D)

        ' Splitting the only table of an uncombined bill succeeds, but the table stays linked and
        ' no history is written.
        Assert.True(manager.SplitCombinedTableFromTableID(transID, FrontDatabase.ComputerID, 1, resultText), resultText)

        Assert.Equal({1}, db.Links(transID))
        Assert.Equal(1, db.TableStatusOf(1))
        Assert.Equal(0, db.Query("Select * From HistoryOfMoveTable").Rows.Count)
    End Sub

    ''' <summary>A bill for two guests on table tableID with orderCount sent orders of product 10 at price each; returns its ID.</summary>
    Private Function OpenTable(ByVal tableID As Integer, ByVal orderCount As Integer, ByVal price As Decimal) As Integer
        ' Each call adds the table it opens.
        db.AddTable(tableID)
        Dim transID, comID As Integer
        Dim status As TableStatus
        ' Opens the table for 2 guests named "Guest". transID and comID come back through the
        ' ByRef arguments.
        Assert.True(manager.OpenNewTransactionFromEmptyTable(tableID, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        ' Orders are numbered 1 to orderCount, each of amount 1 at price, with RetailPrice equal
        ' to it and OrderStatusID 1. The bill therefore totals orderCount times price, and an
        ' orderCount of 0 writes no orders.
        For orderID As Integer = 1 To orderCount
            db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                       "Values(@p0, @p1, @p2, 10, 1, @p3, @p3, 1, 1)", orderID, transID, comID, price)
        Next
        ' Flags the bill as having orders, since the inserts above bypass the manager.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0", transID)
        ' Clears the access computer of every table, as there is no Where clause. This undoes the
        ' hold that opening the table set, so the next call in the test starts with no table held.
        db.Execute("Update TableNo Set CurrentAccessComputer = 0")
        Return transID
    End Function

    Private Sub UseCheckerSystem(ByVal checkerSystem As Integer)
        ' Updates every product level row, then reloads the front state so the new value is seen.
        db.Execute("Update ProductLevel Set HasCheckerSystem = @p0", checkerSystem)
        db.LoadFrontState()
    End Sub

    ''' <summary>Table 1's bill combined with free tables 2 and 3.</summary>
    Private Function CombinedOnTables1To3() As Integer
        ' One order of 50 on table 1, with tables 2 and 3 added free and combined into it.
        Dim transID As Integer = OpenTable(1, 1, 50D)
        db.AddTable(2)
        db.AddTable(3)
        Assert.True(manager.CombineTableFromTableID(1, {2, 3}, resultText), resultText)
        Return transID
    End Function

    ''' <summary>The bill whose orders went to another bill: closed as moved (status 7, no order) and moved to the real tables.</summary>
    Private Sub AssertClosedByMove(ByVal transID As Integer)
        ' A bill closed by a move has no front row and no front orders. Its row in
        ' OrderTransaction has status 7 with HasOrder 0, and it has no table links.
        Assert.Empty(db.Query("Select * From OrderTransactionFront Where TransactionID = @p0", transID).Rows)
        Assert.Equal(0, db.Query("Select * From OrderDetailFront Where TransactionID = @p0", transID).Rows.Count)
        Dim real As DataRow = db.Query("Select TransactionStatusID, HasOrder From OrderTransaction Where TransactionID = @p0", transID).Rows(0)
        Assert.Equal({7, 0}, {CInt(real("TransactionStatusID")), CInt(real("HasOrder"))})
        Assert.Empty(db.Links(transID))
    End Sub

    Private Sub AssertTable(ByVal tableID As Integer, ByVal status As Integer, ByVal transName As String)
        Dim row As DataRow = db.Query("Select Status, CurrentTransName From TableNo Where TableID = @p0", tableID).Rows(0)
        Assert.Equal(status, CInt(row("Status")))
        ' A null CurrentTransName compares as Nothing, which is how free tables are asserted.
        Assert.Equal(transName, If(IsDBNull(row("CurrentTransName")), Nothing, CStr(row("CurrentTransName"))))
    End Sub

    ''' <summary>The one move-table history row from fromTableID to toTableID.</summary>
    Private Sub AssertHistory(ByVal fromTransID As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTableID As Integer, ByVal frontFunctionID As Integer, ByVal totalPrice As Decimal)
        ' Assert.Single fails on zero rows or several rows for the pair, so each call checks that
        ' exactly one exists.
        Dim row As DataRow = Assert.Single(db.Query("Select * From HistoryOfMoveTable Where FromTableID = @p0 AND ToTableID = @p1", fromTableID, toTableID).Rows.Cast(Of DataRow)())
        ' The staff column must hold the front database's staff, the staff the manager runs as.
        Assert.Equal({fromTransID, toTransID, frontFunctionID, FrontDatabase.StaffID},
                     {CInt(row("FromTransactionID")), CInt(row("ToTransactionID")), CInt(row("FrontFunctionID")), CInt(row("MoveStaffID"))})
        Assert.Equal(totalPrice, CDec(row("TotalPrice")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Drops this test's database.
        db.Dispose()
    End Sub
End Class
