''' <summary>Moving orders from one table to another (MoveOrderToOtherTable), by a list and through its dialogs.</summary>
Public Class MoveOrderTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new database, which Dispose releases together with the log.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly standInLog As New StandInLogFile()

    Public Sub New()
        ' Grants MoveOrderBetweenTable, which the move calls in every test need.
        db.GrantPermission("MoveOrderBetweenTable", 206)
        db.Execute("Insert Into ProductDept(ProductDeptID, ProductDeptCode, ProductDeptName, ProductGroupID) Values(10, 'D10', 'Food', 1)")
        ' Fried rice (1) and Iced tea (2). Their names appear in the dialog rows and in the
        ' refusal message below.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductSet, ProductActivate, Deleted) Values(1, 'F01', 'Fried rice', 10, 0, 1, 0), (2, 'B01', 'Iced tea', 10, 0, 1, 0)")
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_ByListMovesWholeAndPartOfOrdersToTheOpenBillWithTheReason()
        ' The shop asks for the reason of a move and shows orders on a kitchen display (checker system 3).
        db.Execute("Update ProductLevel Set RequiredNoteMoveTableAndOrder = 1, HasCheckerSystem = 3")
        ' The ProductLevel settings are changed before LoadFrontState, and the manager is created
        ' after it, so the move sees the reason and checker settings.
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        ' The source bill on table 1 has order 1: fried rice x3 at 50, and order 2: iced tea x1 at
        ' 20. Order 2 also has a kitchen-display row.
        AddOrder(fromBill, 1, 1, 3, 50)
        AddOrder(fromBill, 2, 2, 1, 20)
        db.Execute("Insert Into KDS_OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, TableID) Values(@p0, @p1, 2, 1)", fromBill.TransactionID, fromBill.ComputerID)
        Dim toBill As Data_TransactionDetail = db.OpenBill(manager, 2)
        ' The target bill on table 2 already has order 1: iced tea x2.
        AddOrder(toBill, 1, 2, 2, 20)
        ' Moves 1 of the 3 fried rice (part of the order) and 1 of the 1 iced tea (the whole
        ' order).
        Dim moves As New List(Of Data_OrderAndAmount) From {NewMove(1, 1), NewMove(2, 1)}
        Dim afterMove As New Data_TableDetail
        Dim resultText As String = ""

        ' The required-note setting makes the move ask for a reason through frmPOSAuthorize.
        Assert.True(Answering(Function() manager.MoveOrderToOtherTable(1, moves, 2, afterMove, resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtReason").Text = "Guests moved"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub)), resultText)

        ' Table 1 keeps 2 fried rice, so the call reports table 1 as the table left open.
        Assert.Equal(1, afterMove.iTableID)
        Assert.Equal({"1:1:2"}, Lines(fromBill))
        Assert.Equal({"1:2:2", "2:1:1", "3:2:1"}, Lines(toBill))
        Dim moved As DataRow = db.Query("Select * From OrderDetailFront Where TransactionID = @p0 AND OrderDetailID = 3", toBill.TransactionID).Rows(0)
        ' The new line records the bill it came from in LastTransactionID.
        Assert.Equal(fromBill.TransactionID, CInt(moved("LastTransactionID")))
        ' Decimal MoveAmount is formatted with "0.##" so that 1.00 reads as 1.
        Dim history = db.Query("Select FromOrderDetailID, ToOrderDetailID, MoveAmount, MoveReason From HistoryOfMoveOrderDetail Where FromTransactionID = @p0 AND ToTransactionID = @p1 Order By FromOrderDetailID",
                               fromBill.TransactionID, toBill.TransactionID).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), v.ToString()))))
        ' One history row per moved order, in the form from-line:to-line:amount:reason.
        Assert.Equal({"1:2:1:Guests moved", "2:3:1:Guests moved"}, history.ToArray())
        ' The wholly moved order's kitchen-display row went with it.
        Assert.Equal({toBill.TransactionID & ":3:2"}, db.Query("Select Concat(TransactionID, ':', OrderDetailID, ':', TableID) From KDS_OrderProcessDetailFront").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_ByListMovesPartOfAFlexibleSetWithItsItems()
        ' Product 20 is a set (ProductSetType 6) and product 21 is one of its items (-6).
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductSet, ProductActivate) Values(20, 'SET1', 'Lunch set', 6, 1), (21, 'D1', 'Soup', -6, 1)")
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        AddOrder(fromBill, 1, 20, 3, 100)
        ' Worked example: 3 sets hold 6 soups, 2 per set unit, as the link row's
        ' AmountInFlexiblePerUnit says.
        AddOrder(fromBill, 2, 21, 6, 0)
        db.Execute("Update OrderDetailFront Set ProductSetType = If(OrderDetailID = 1, 6, -6)")
        db.Execute("Insert Into OrderProductSetLinkDetailFront(OrderDetailID, TransactionID, ComputerID, OrderLinkID, AmountInFlexiblePerUnit, ProductID) Values(2, @p0, @p1, 1, 2, 21)",
                   fromBill.TransactionID, fromBill.ComputerID)
        Dim toBill As Data_TransactionDetail = db.OpenBill(manager, 2)
        AddOrder(toBill, 1, 2, 2, 20)
        Dim afterMove As New Data_TableDetail
        Dim resultText As String = ""

        ' Moves 1 of the 3 sets, with nothing else listed.
        Assert.True(manager.MoveOrderToOtherTable(1, New List(Of Data_OrderAndAmount) From {NewMove(1, 1)}, 2, afterMove, resultText), resultText)

        Assert.Equal({"1:20:2", "2:21:4"}, Lines(fromBill))
        Assert.Equal({"1:2:2", "2:20:1", "3:21:2"}, Lines(toBill))
        Assert.Equal({"3:2:2"}, db.Query("Select Concat(OrderDetailID, ':', OrderLinkID, ':', Round(AmountInFlexiblePerUnit)) From OrderProductSetLinkDetailFront Where TransactionID = @p0",
                                        toBill.TransactionID).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_ByListMovingEveryOrderMovesTheBill()
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        AddOrder(fromBill, 1, 1, 3, 50)
        ' Table 2 is added but has no bill.
        db.AddTable(2)
        Dim afterMove As New Data_TableDetail
        Dim resultText As String = ""

        ' Moves all 3 of the bill's only order.
        Assert.True(manager.MoveOrderToOtherTable(1, New List(Of Data_OrderAndAmount) From {NewMove(1, 3)}, 2, afterMove, resultText), resultText)

        Assert.Equal(2, afterMove.iTableID)
        ' Moving every order moves the bill itself. Table 2 now points at the same TransactionID,
        ' and the lines stay unchanged under it.
        Assert.Equal(fromBill.TransactionID, CInt(db.Query("Select TransactionID From TableNoForOrder Where TableNo = 2").Rows(0)(0)))
        Assert.Equal({"1:1:3"}, Lines(fromBill))
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_DialogMovesAPickedAmountToAnEmptyTable()
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        AddOrder(fromBill, 1, 1, 3, 50)
        AddOrder(fromBill, 2, 2, 1, 20)
        db.AddTable(2)
        Dim afterMoveTableID As Integer
        Dim resultText As String = ""

        Dim listed As String = ""

        ' The dialog overload returns only the table ID. MovingInDialog types 2 as the fried rice
        ' amount.
        Assert.True(MovingInDialog("2", Function() manager.MoveOrderToOtherTable(1, 2, afterMoveTableID, resultText), listed), resultText)

        ' Shows the source and target table labels, then the dialog's rows in the order it lists
        ' them.
        Assert.Equal("T1 > T2: Iced tea, Fried rice", listed)
        Assert.Equal(1, afterMoveTableID)
        ' Fried rice drops from 3 to 1, and the iced tea is untouched.
        Assert.Equal({"1:1:1", "2:2:1"}, Lines(fromBill))
        Dim toBill As DataRow = db.Query("Select t.* From OrderTransactionFront t, TableNoForOrder o Where o.TransactionID = t.TransactionID AND o.ComputerID = t.ComputerID AND o.TableNo = 2").Rows(0)
        Assert.Equal({"1:1:2"}, Lines(CInt(toBill("TransactionID"))))
        Assert.Equal(1, CInt(toBill("TransactionStatusID")))
        ' Both the new bill (TransactionStatusID) and table 2 (Status) are expected to read 1.
        Assert.Equal(1, CInt(db.Query("Select Status From TableNo Where TableID = 2").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_DialogMovesNoMoreThanTheOrderedAmount()
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        AddOrder(fromBill, 1, 1, 3, 50)
        AddOrder(fromBill, 2, 2, 1, 20)
        Dim toBill As Data_TransactionDetail = db.OpenBill(manager, 2)
        AddOrder(toBill, 1, 2, 2, 20)
        Dim afterMove As New Data_TableDetail
        Dim resultText As String = ""

        ' Typing 5 when only 3 were ordered moves the 3, no more.
        Assert.True(MovingInDialog("5", Function() manager.MoveOrderToOtherTable(1, 2, afterMove, resultText), ""), resultText)

        Assert.Equal({"2:2:1"}, Lines(fromBill))
        Assert.Equal({"1:2:2", "2:1:3"}, Lines(toBill))
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_RefusesATableInUseOnAnotherComputer()
        Dim manager = db.NewManager()
        Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
        AddOrder(fromBill, 1, 1, 3, 50)
        Dim toBill As Data_TransactionDetail = db.OpenBill(manager, 2)
        AddOrder(toBill, 1, 2, 2, 20)
        ' Table 2 is marked as being used by a computer other than the fixture's.
        db.Execute("Update TableNo Set CurrentAccessComputer = @p0 Where TableID = 2", FrontDatabase.ComputerID + 1)
        Dim afterMove As New Data_TableDetail
        Dim resultText As String = ""

        Assert.False(manager.MoveOrderToOtherTable(1, {NewMove(1, 3)}.ToList(), 2, afterMove, resultText))

        ' The refusal message is asserted word for word, and neither bill may change.
        Assert.Equal("โต๊ะตัวนี้กำลังถูกใช้งานโดยPOS 2 จึงไม่สามารถดำเนินการต่อได้", resultText)
        Assert.Equal({"1:1:3"}, Lines(fromBill))
        Assert.Equal({"1:2:2"}, Lines(toBill))
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_RefusesAProductThatMayNotBeOnOneBillWithTheTargetsOrders()
        ' The front end checks products that may not be ordered together: iced tea may not be with fried rice.
        clsUtilData.POSCheckProductCanOrderTogetherFeature = True
        ' Product 2 may not be on one bill with product 1, so fried rice may not join the target's
        ' iced tea.
        db.Execute("Insert Into ProductCanNotOrderTogether(ProductID, NotTogetherProductID) Values(2, 1)")
        Try
            Dim manager = db.NewManager()
            Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
            AddOrder(fromBill, 1, 1, 3, 50)
            Dim toBill As Data_TransactionDetail = db.OpenBill(manager, 2)
            AddOrder(toBill, 1, 2, 2, 20)
            Dim resultText As String = ""

            Assert.False(manager.MoveOrderToOtherTable(1, {NewMove(1, 1)}.ToList(), 2, New Data_TableDetail, resultText))

            Assert.Equal("ไม่อนุญาตให้ย้าย Fried rice ไปร่วมกับ Iced tea", resultText)
            Assert.Equal({"1:1:3"}, Lines(fromBill))
            Assert.Equal({"1:2:2"}, Lines(toBill))
        Finally
            ' Resets the shared flag even if an assertion fails.
            clsUtilData.POSCheckProductCanOrderTogetherFeature = False
        End Try
    End Sub

    <Fact>
    Public Sub MoveOrderToOtherTable_DialogMovesAWholeEVoucherOrderWithoutAskingTheAmount()
        ' The shop sells e-vouchers (the front end's setting), fried rice among them.
        clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True
        ' Product 1 (fried rice) is listed as an e-voucher product.
        db.Execute("Insert Into ProductEVoucherSetting(ProductID) Values(1)")
        Try
            Dim manager = db.NewManager()
            Dim fromBill As Data_TransactionDetail = db.OpenBill(manager, 1)
            AddOrder(fromBill, 1, 1, 3, 50)
            AddOrder(fromBill, 2, 2, 1, 20)
            db.AddTable(2)
            Dim amountAsked As Boolean = True
            Dim afterMoveTableID As Integer
            Dim resultText As String = ""

            Assert.True(Answering(Function() manager.MoveOrderToOtherTable(1, 2, afterMoveTableID, resultText),
                Answer("frmMoveOrderToOtherTable", Sub(f)
                                                       Dim fromTable = Control(Of XPTable.Models.Table)(f, "xptMoveOrderFrom")
                                                       Dim friedRice As Integer = fromTable.TableModel.Rows.Cast(Of XPTable.Models.Row)().First(Function(r) r.Cells(1).Text = "Fried rice").Index
                                                       ' Shows reports whether frmMoveOrderAmount opened
                                                       ' during the cell click. For the e-voucher line it
                                                       ' must not open, and the whole 3 move.
                                                       amountAsked = Shows("frmMoveOrderAmount", Sub() ClickCell(fromTable, friedRice, 3))
                                                       Control(Of Button)(f, "xcmdSubmitMoveOrder").PerformClick()
                                                   End Sub)), resultText)

            Assert.False(amountAsked)
            Assert.Equal({"2:2:1"}, Lines(fromBill))
            ' The new bill on table 2 gets all 3 fried rice.
            Assert.Equal({"1:1:3"}, Lines(CInt(db.Query("Select TransactionID From TableNoForOrder Where TableNo = 2").Rows(0)(0))))
        Finally
            clsUtilData.POSEVoucherSetting.HasEVoucherFeature = False
        End Try
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Sub AddOrder(ByVal bill As Data_TransactionDetail, ByVal orderID As Integer, ByVal productID As Integer, ByVal amount As Decimal, ByVal price As Decimal)
        ' Each line is written with status 2, no set type, sale mode 1, and the bill's table. The
        ' price is used for both Price and RetailPrice.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, ProductSetType, SaleMode, OrderTableID) " &
                   "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p5, 2, 0, 1, @p6)", orderID, bill.TransactionID, bill.ComputerID, productID, amount, price, bill.TableID)
        ' Marks the bill as having orders.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0 AND ComputerID = @p1", bill.TransactionID, bill.ComputerID)
    End Sub

    Private Shared Function NewMove(ByVal orderID As Integer, ByVal amount As Decimal) As Data_OrderAndAmount
        ' fAddAmount carries the amount to move from order iOrderID.
        Return New Data_OrderAndAmount With {.iOrderID = orderID, .fAddAmount = amount}
    End Function

    ''' <summary>The bill's order lines as "OrderDetailID:ProductID:Amount".</summary>
    Private Function Lines(ByVal bill As Data_TransactionDetail) As String()
        Return Lines(bill.TransactionID)
    End Function

    Private Function Lines(ByVal transactionID As Integer) As String()
        ' Filters on the fixture's ComputerID, since every bill in these tests is opened on that
        ' computer. The amount is formatted "0.##", so 3.00 reads as "3".
        Return db.Query("Select OrderDetailID, ProductID, Amount From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 Order By OrderDetailID",
                        transactionID, FrontDatabase.ComputerID).Rows.Cast(Of DataRow)().
            Select(Function(r) r(0).ToString() & ":" & r(1).ToString() & ":" & CDec(r(2)).ToString("0.##")).ToArray()
    End Function

    ''' <summary>
    ''' Runs the call while frmMoveOrderToOtherTable is worked: presses the move button of the fried rice (3 ordered),
    ''' types the amount into frmMoveOrderAmount and presses Ok, then Ok on the move dialog.
    ''' </summary>
    Private Shared Function MovingInDialog(ByVal amountText As String, ByVal callWithDialog As Func(Of Boolean), ByRef listed As String) As Boolean
        Dim shown As String = ""
        Dim result As Boolean = Answering(callWithDialog,
            Answer("frmMoveOrderToOtherTable", Sub(f)
                                                   Dim fromTable = Control(Of XPTable.Models.Table)(f, "xptMoveOrderFrom")
                                                   ' Captures the table labels and row names before any
                                                   ' move changes the list.
                                                   shown = Control(Of Label)(f, "txtMoveOrderFromTable").Text & " > " & Control(Of Label)(f, "txtMoveOrderToTable").Text & ": " &
                                                       String.Join(", ", fromTable.TableModel.Rows.Cast(Of XPTable.Models.Row)().Select(Function(r) r.Cells(1).Text))
                                                   ' Column 3 of the fried rice row is the cell whose
                                                   ' click opens frmMoveOrderAmount.
                                                   ClickCell(fromTable, fromTable.TableModel.Rows.Cast(Of XPTable.Models.Row)().First(Function(r) r.Cells(1).Text = "Fried rice").Index, 3)
                                                   Control(Of Button)(f, "xcmdSubmitMoveOrder").PerformClick()
                                               End Sub),
            Answer("frmMoveOrderAmount", Sub(f)
                                             Control(Of TextBox)(f, "txtMoveAmount").Text = amountText
                                             Control(Of Button)(f, "xcmdOk").PerformClick()
                                         End Sub))
        ' The text is copied out after Answering returns, because a ByRef parameter cannot be
        ' assigned inside the lambda.
        listed = shown
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the log before dropping the database.
        standInLog.Dispose()
        db.Dispose()
    End Sub
End Class
