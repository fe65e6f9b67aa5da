''' <summary>Fast-food bills (no table): new, queue name, hold, select, clear, complete, and the counts and lists of holds, through the public class.</summary>
Public Class FastFoodTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit constructs this class anew for each test, so every test works on its own FrontDatabase
    ''' and manager.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' Field initialisers run in order, so db already exists when NewManager is called.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' The calls of a test share this field, so a message from one call stays until the next call
    ''' changes it.
    ''' </summary>
    Private resultText As String = ""

    <Fact>
    Public Sub NewTransaction_OpensAFastFoodBillWithoutATable()
        Dim detail As New Data_TransactionDetail

        ' This overload takes no sale mode, and the bill comes out with SaleMode 1. The first
        ' argument, 2, ends up as NoCustomer.
        Assert.True(manager.FastFood_NewTransaction(2, "Somsri", 0, detail, resultText), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront").Rows(0)
        ' A fast-food bill has TableID 0, status 1, this computer and the opening staff.
        Assert.Equal({detail.TransactionID, FrontDatabase.ComputerID, 0, 1, 1, 2, FrontDatabase.StaffID},
                     {CInt(bill("TransactionID")), CInt(bill("ComputerID")), CInt(bill("TableID")), CInt(bill("SaleMode")), CInt(bill("TransactionStatusID")), CInt(bill("NoCustomer")), CInt(bill("OpenStaffID"))})
        Assert.Equal("Somsri", bill("TransactionName"))
        Assert.Equal(clsUtilData.POSCurrentDate, CDate(bill("SaleDate")))
        Assert.Equal(1, detail.SaleMode)
        ' TransacionName is the property's own spelling.
        Assert.Equal("Somsri", detail.TransacionName)
    End Sub

    <Fact>
    Public Sub CreateQueueName_NumbersEachSaleModeWithItsPrefixAndKeepsAGivenName()
        ' Sale mode 2 gets the queue prefix "T". LoadFrontState must follow the insert so that the
        ' manager sees the new row.
        db.Execute("Insert Into SaleModeProperty(ShopID, SaleMode, SaleModeName, PrefixQueue) Values(@p0, 2, 'Take away', 'T')", FrontDatabase.ShopID)
        db.LoadFrontState()
        Dim first As Data_TransactionDetail = NewBill(1), second As Data_TransactionDetail = NewBill(1), takeAway As Data_TransactionDetail = NewBill(2)

        ' Sale mode 1 has no prefix, so its numbers show bare: 1, then 2.
        Assert.Equal("1", manager.FastFood_CreateQueueName(first))
        Assert.Equal("2", manager.FastFood_CreateQueueName(second))
        ' Sale mode 2 has its own counter, starting again at 1, shown with its prefix and a space
        ' as "T 1".
        Assert.Equal("T 1", manager.FastFood_CreateQueueName(takeAway))
        ' A bill that already has a queue name keeps it and uses up no number. The counters stay
        ' at 2 for mode 1 and 1 for mode 2.
        Assert.Equal("1", manager.FastFood_CreateQueueName(first))

        Assert.Equal({"1", "2", "T 1"}, db.Query("Select QueueName From OrderTransactionFront Order By TransactionID").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        ' QueueItemPPC keeps one counter per sale mode for the POS date, holding the last number
        ' given.
        Assert.Equal({"1:2", "2:1"}, db.Query("Select Concat(SaleMode, ':', QueueNumber) From QueueItemPPC Where QueueDate = @p0 Order By SaleMode", clsUtilData.POSCurrentDate).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
    End Sub

    <Fact>
    Public Sub CreateQueueName_GivesNoneWhenFastFoodQueuesAreOff()
        ' Program property 1021 is set to 2 and reloaded before the bill is made.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue) Values(1021, 2)")
        db.LoadFrontState()
        Dim detail As Data_TransactionDetail = NewBill(1)

        ' No name is returned, nothing is stored on the bill (QueueName stays NULL), and no
        ' counter row is written.
        Assert.Equal("", manager.FastFood_CreateQueueName(detail))

        Assert.True(IsDBNull(db.Query("Select QueueName From OrderTransactionFront").Rows(0)(0)))
        Assert.Equal(0, db.Query("Select * From QueueItemPPC").Rows.Count)
    End Sub

    <Fact>
    Public Sub CreateQueueName_StartsAgainAfterTheConfiguredMaximum()
        ' Queue type 2: numbers 5 to 6 of config 1 for fast food, counted per month.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue) Values(1093, 2)")
        ' The config runs from yesterday to tomorrow, so today is inside it. Numbers run from 5 to
        ' 6, with ResetType 1.
        db.Execute("Insert Into QueueTransactionConfigSetting(ConfigID, ProductLevelID, StartDate, EndDate, StartQueueNumber, MaxQueueNumber, ResetType) " &
                   "Values(1, @p0, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day, 5, 6, 1)", FrontDatabase.ShopID)
        ' The config applies to sale mode 1, the mode NewBill(1) uses.
        db.Execute("Insert Into QueueTransactionConfigSaleMode(ConfigID, ProductLevelID, SaleMode) Values(1, @p0, 1)", FrontDatabase.ShopID)
        db.LoadFrontState()

        ' The third bill passes the maximum of 6 and starts again at StartQueueNumber, 5.
        Assert.Equal({"5", "6", "5"}, {NewBill(1), NewBill(1), NewBill(1)}.Select(Function(d) manager.FastFood_CreateQueueName(d)))

        Dim counter As DataRow = db.Query("Select * From QueueItemPPC").Rows(0)
        Dim today As Date = clsUtilData.POSCurrentDate
        ' With this reset type, the counter is dated on the first day of the month rather than on
        ' today.
        Assert.Equal(New Date(today.Year, today.Month, 1), CDate(counter("QueueDate")))
        ' The counter holds the last number given, 5, under config 1.
        Assert.Equal({1, 5}, {CInt(counter("QueueConfigID")), CInt(counter("QueueNumber"))})
    End Sub

    <Fact>
    Public Sub GetExistTransaction_LoadsTheLatestOpenBillOfThisComputer()
        Dim older As Data_TransactionDetail = NewBill(1), latest As Data_TransactionDetail = NewBill(1)
        ' The older bill opened an hour earlier, so the latest one is picked by OpenTime.
        db.Execute("Update OrderTransactionFront Set OpenTime = OpenTime - Interval 1 Hour Where TransactionID = @p0", older.TransactionID)
        ' The other computer's open bill is newer still, but it is not this computer's and must be
        ' ignored.
        AddBill(1, FrontDatabase.ComputerID + 1, 1, 1)
        Dim detail As New Data_TransactionDetail

        Assert.True(manager.FastFood_GetExistTransaction(detail, Date.Now))

        Assert.Equal({latest.TransactionID, FrontDatabase.ComputerID}, {detail.TransactionID, detail.ComputerID})
    End Sub

    <Fact>
    Public Sub GetExistTransaction_GivesAnEmptyBillWhenNoneIsOpen()
        Dim detail As Data_TransactionDetail = NewBill(1)
        ' Every bill is set to status 9, the status that holding writes, so none is open.
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 9")

        ' The detail that NewBill had filled is reset, so its TransactionID reads 0.
        Assert.False(manager.FastFood_GetExistTransaction(detail, Date.Now))

        Assert.Equal(0, detail.TransactionID)
    End Sub

    <Fact>
    Public Sub HoldTransaction_HoldsAnOpenBill()
        Dim detail As Data_TransactionDetail = NewBill(1)

        ' Holding writes status 9 and stamps PaidTime, and it also updates the detail passed in.
        Assert.True(manager.FastFood_HoldTransaction(detail, resultText), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront").Rows(0)
        Assert.Equal(9, CInt(bill("TransactionStatusID")))
        Assert.False(IsDBNull(bill("PaidTime")))
        Assert.Equal(9, detail.TransactionStatus)
    End Sub

    <Fact>
    Public Sub HoldTransaction_RefusesAnEmptyBill()
        ' An empty detail has no bill in an open or hold state, so it is refused with this exact
        ' message.
        Assert.False(manager.FastFood_HoldTransaction(New Data_TransactionDetail, resultText))

        Assert.Equal("Transaction Status is not Hold or Open Bill.", resultText)
    End Sub

    <Fact>
    Public Sub SelectHoldTransaction_ReopensAHoldOfAnotherComputer()
        ' Bill 4 is held (status 9) on the other computer.
        AddBill(4, FrontDatabase.ComputerID + 1, 1, 9)
        Dim detail As New Data_TransactionDetail

        Assert.True(manager.FastFood_SelectHoldTransaction(4, FrontDatabase.ComputerID + 1, detail, resultText), resultText)

        ' Selecting it sets the bill back to status 1 and loads it as computer 2's bill. The
        ' literal 2 matches FrontDatabase.ComputerID + 1, as the assert below shows.
        Assert.Equal(1, CInt(db.Query("Select TransactionStatusID From OrderTransactionFront Where TransactionID = 4 AND ComputerID = 2").Rows(0)(0)))
        Assert.Equal({4, 2, 1}, {detail.TransactionID, detail.ComputerID, detail.TransactionStatus})
    End Sub

    <Fact>
    Public Sub SelectHoldTransaction_OffersToCloseAPaidHoldAndDoesNotReopenIt()
        Dim detail As Data_TransactionDetail = NewBill(1)
        AddOrder(detail)
        ' The bill is marked paid with status 2, which selecting does not reopen.
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2, PaidTime = Now()")

        ' Selecting asks through frmPOSConfirm, and Yes is pressed. The call returns False without
        ' an error text.
        Assert.False(Answering(Function() manager.FastFood_SelectHoldTransaction(detail.TransactionID, detail.ComputerID, detail, resultText), Press("frmPOSConfirm", "btnYes")))

        Assert.Equal("", resultText)
        ' After Yes, the paid bill is found in the real OrderTransaction table with status 2.
        Assert.Equal(2, CInt(db.Query("Select TransactionStatusID From OrderTransaction Where TransactionID = @p0", detail.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ClearHoldTransaction_DeletesTheHeldBillAndItsOrders()
        Dim detail As Data_TransactionDetail = NewBill(1)
        AddOrder(detail)
        ' The bill is held first, because clearing works only on a bill in hold.
        Assert.True(manager.FastFood_HoldTransaction(detail, resultText), resultText)

        Assert.True(manager.FastFood_ClearHoldTransaction(detail.TransactionID, detail.ComputerID, resultText), resultText)

        ' Both the bill and its order line are gone from the front tables.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, db.Query("Select * From OrderDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub ClearHoldTransaction_RefusesAHoldAnotherComputerHasReopened()
        ' Bill 4 of the other computer is open again (status 1), no longer in hold.
        AddBill(4, FrontDatabase.ComputerID + 1, 1, 1)

        Assert.False(manager.FastFood_ClearHoldTransaction(4, FrontDatabase.ComputerID + 1, resultText))

        Assert.Equal("รายการที่เลือกไม่ได้อยู่ในสถานะ hold แล้วอาจเป็นเพราะมีเครื่องอื่นกำลังใช้งานอยู่", resultText)
        ' The refused bill is left in place.
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub CompleteTransaction_MovesThePaidBillToTheRealTables()
        Dim detail As Data_TransactionDetail = NewBill(1)
        AddOrder(detail)
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2, PaidTime = Now()")
        ' The status was changed by SQL, so the detail is reloaded before completing.
        detail = Refresh(detail)

        Assert.True(manager.FastFood_CompleteTransaction(detail, resultText), resultText)

        Dim real As DataRow = db.Query("Select * From OrderTransaction Where TransactionID = @p0", detail.TransactionID).Rows(0)
        ' The real copy keeps status 2 and table 0, and it gets an UpdateDate.
        Assert.Equal({2, 0}, {CInt(real("TransactionStatusID")), CInt(real("TableID"))})
        Assert.False(IsDBNull(real("UpdateDate")))
        ' The single front order line is copied to OrderDetail.
        Assert.Equal(1, db.Query("Select * From OrderDetail Where TransactionID = @p0", detail.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub CloseCompleteTransaction_OnlyDropsTheFrontCopyOfAnEmptyPaidBillAlreadyMoved()
        Dim detail As Data_TransactionDetail = NewBill(1)
        ' The front bill and a matching real row share the same paid time, as if the move had
        ' already happened.
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2, PaidTime = '2024-05-01 12:00:00'")
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, TransactionStatusID, PaidTime) Values(@p0, @p1, 2, '2024-05-01 12:00:00')", detail.TransactionID, detail.ComputerID)
        detail = Refresh(detail)

        Assert.True(manager.FastFood_CloseCompleteTransaction(detail, resultText), resultText)

        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Dim real As DataRow = db.Query("Select * From OrderTransaction").Rows(0)
        ' Only the front copy is dropped, and the real row is not updated, so UpdateDate stays
        ' NULL.
        Assert.True(IsDBNull(real("UpdateDate")))
    End Sub

    <Fact>
    Public Sub GetNumberOf_CountsTheBillsOfEachSaleModeAndComputer()
        AddHoldData()

        ' With no arguments the count covers this computer: bills 1, 2 and 3. Bill 4 is left out
        ' by its status 5, 9 as an API order, 10 as a pickup from a deposit, and 11 as a bill of
        ' yesterday.
        Assert.Equal(3, manager.FastFood_GetNumberOfHoldTransaction())
        ' Computer 0 counts across computers and adds computer 2's bill 5, giving 4.
        Assert.Equal(4, manager.FastFood_GetNumberOfHoldTransaction(0))
        Assert.Equal(1, manager.FastFood_GetNumberOfHoldTransactionBySaleMode(FrontDatabase.ComputerID + 1, 2))
        ' For sale mode 2 with computer 0, bills 6 and 7 are counted.
        Assert.Equal(2, manager.FastFood_GetNumberOfHoldTransactionBySaleMode(0, 2))
        ' By default only this computer's take-away bill 6 is counted. Computer 0 adds bill 7.
        Assert.Equal(1, manager.FastFood_GetNumberOfTakeAwayTransaction())
        Assert.Equal(2, manager.FastFood_GetNumberOfTakeAwayTransaction(0))
        ' The drive-thru count finds bill 8, whose sale mode is 6.
        Assert.Equal(1, manager.FastFood_GetNumberOfDriveThruTransaction(FrontDatabase.ComputerID))
        ' Bill 9's API row has APISaleType 3, so asking for type 4 finds nothing.
        Assert.Equal(1, manager.FastFood_GetNumberOfHoldTransactionBySaleModeForNewOrderFromAPI(FrontDatabase.ComputerID, 1, 3))
        Assert.Equal(0, manager.FastFood_GetNumberOfHoldTransactionBySaleModeForNewOrderFromAPI(FrontDatabase.ComputerID, 1, 4))
    End Sub

    <Fact>
    Public Sub ListOf_ListsTheBillsOfEachSaleModeAndComputer()
        AddHoldData()
        Dim holds As List(Of Data_HoldTransaction) = Nothing

        ' The list without an ordering string holds the same bills 1, 2 and 3 that the count
        ' found.
        Assert.True(manager.FastFood_ListOfHoldTransaction(holds, resultText), resultText)
        Assert.Equal({1, 2, 3}, holds.Select(Function(h) h.iTransactionID).OrderBy(Function(i) i))
        Dim first As Data_HoldTransaction = holds.Single(Function(h) h.iTransactionID = 1)
        Assert.Equal({"POS 1", "Q1"}, {first.szComputerName, first.szQueueName})
        ' The hold amount and price sum bill 1's line: 2 items at 25, giving 50.
        Assert.Equal(2D, first.fHoldAmount)
        Assert.Equal(50D, first.fHoldPrice)
        ' The ordering string is used as the sort, so "TransactionID DESC" gives 3, 2, 1.
        Assert.True(manager.FastFood_ListOfHoldTransaction("TransactionID DESC", holds, resultText), resultText)
        Assert.Equal({3, 2, 1}, holds.Select(Function(h) h.iTransactionID))
        ' The bills table goes by the alias ot, so its ComputerID is named that way. Computer 0
        ' lists every computer's fast-food bills.
        Assert.True(manager.FastFood_ListOfHoldTransaction("ot.ComputerID, TransactionID", 0, holds, resultText), resultText)
        Assert.Equal({"1:1", "2:1", "3:1", "5:2"}, Keys(holds))
        Assert.True(manager.FastFood_ListOfHoldTransactionBySaleMode("", FrontDatabase.ComputerID + 1, 2, holds, resultText), resultText)
        Assert.Equal({"7:2"}, Keys(holds))
        Assert.True(manager.FastFood_ListOfHoldTakeAwayTransaction(holds, resultText), resultText)
        Assert.Equal({"6:1"}, Keys(holds))
        Assert.True(manager.FastFood_ListOfHoldTakeAwayTransaction("", holds, resultText), resultText)
        Assert.Equal({"6:1"}, Keys(holds))
        Assert.True(manager.FastFood_ListOfHoldTakeAwayTransaction("TransactionID", 0, holds, resultText), resultText)
        Assert.Equal({"6:1", "7:2"}, Keys(holds))
        Assert.True(manager.FastFood_ListOfHoldDriveThruTransaction("", FrontDatabase.ComputerID, holds, resultText), resultText)
        Assert.Equal({"8:1"}, Keys(holds))
        ' The API list filters on APISaleType 3 and returns only bill 9.
        Assert.True(manager.FastFood_ListOfHoldTransactionBySaleModeForNewOrderFromAPI("", FrontDatabase.ComputerID, 1, 3, holds, resultText), resultText)
        Assert.Equal({"9:1"}, Keys(holds))
        ' TransactionAdditionalType and OrderAPIStatus come from the updates of AddHoldData.
        Assert.Equal(10, holds(0).iTransactionAdditionalType)
        Assert.Equal(1, holds(0).iOrderAPIStatus)
        ' Listing drops the empty bills of earlier days.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront Where TransactionID = 11").Rows.Count)
    End Sub

    ''' <summary>
    ''' Bills of today unless said: this computer's fast food held (1, two orders for 50), open (2), paid half (3) and
    ''' refunded (4); computer 2's fast-food hold (5); take-away holds of both computers (6, 7); a drive-thru hold (8);
    ''' a new web order of API sale type 3 (9); a bill from a deposit (10); an empty hold of yesterday (11).
    ''' </summary>
    Private Sub AddHoldData()
        ' other is the second computer. The literal 1 in the AddBill calls is this computer, as
        ' the keys 1:1 and 5:2 show.
        Dim other As Integer = FrontDatabase.ComputerID + 1
        AddBill(1, 1, 1, 9)
        db.Execute("Update OrderTransactionFront Set QueueName = 'Q1' Where TransactionID = 1")
        ' This line gives bill 1 its amount 2 and price 50 in the list.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) Values(1, 1, 1, 10, 2, 25, 25, 1, 1)")
        AddBill(2, 1, 1, 1)
        AddBill(3, 1, 1, 2)
        AddBill(4, 1, 1, 5)
        AddBill(5, other, 1, 9)
        AddBill(6, 1, 2, 9)
        AddBill(7, other, 2, 1)
        AddBill(8, 1, 6, 9)
        AddBill(9, 1, 1, 1)
        ' Bill 9 differs from an ordinary open bill only by this type and its API row. Those are
        ' what move it out of the hold lists and into the API ones.
        db.Execute("Update OrderTransactionFront Set TransactionAdditionalType = 10 Where TransactionID = 9")
        db.Execute("Insert Into OrderTransactionOrderAPIFront(TransactionID, ComputerID, APISaleType, OrderAPIStatus) Values(9, 1, 3, 1)")
        AddBill(10, 1, 1, 9)
        ' The deposit link is what keeps bill 10 out of the hold counts and lists.
        db.Execute("Update OrderTransactionFront Set FromDepositTransactionID = 1, FromDepositComputerID = 1 Where TransactionID = 10")
        AddBill(11, 1, 1, 9)
        ' Bill 11 falls on the day before the POS date and has no orders, so the listing deletes
        ' it.
        db.Execute("Update OrderTransactionFront Set SaleDate = SaleDate - Interval 1 Day Where TransactionID = 11")
    End Sub

    Private Shared Function Keys(ByVal holds As List(Of Data_HoldTransaction)) As String()
        ' Joining id and computer as "id:computer" lets one Equal check both which bills come back
        ' and their order.
        Return holds.Select(Function(h) h.iTransactionID & ":" & h.iComputerID).ToArray()
    End Function

    Private Sub AddBill(ByVal transID As Integer, ByVal comID As Integer, ByVal saleMode As Integer, ByVal status As Integer)
        ' Bills are written without the manager, with no orders, TableID 0 and the POS date as
        ' sale date. OpenTime is now, which the latest-bill test moves back by an hour.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, OpenTime, SaleMode, TransactionStatusID, TableID) " &
                   "Values(@p0, @p1, @p2, @p3, Now(), @p4, @p5, 0)", transID, comID, FrontDatabase.ShopID, clsUtilData.POSCurrentDate, saleMode, status)
    End Sub

    Private Function NewBill(ByVal saleMode As Integer) As Data_TransactionDetail
        Dim detail As New Data_TransactionDetail
        ' The overload with a sale mode opens the bill for one customer named Guest. A failure
        ' stops the test with its message.
        Assert.True(manager.FastFood_NewTransaction(1, "Guest", 0, saleMode, detail, resultText), resultText)
        Return detail
    End Function

    Private Sub AddOrder(ByVal detail As Data_TransactionDetail)
        ' The line always has OrderDetailID 1, with 2 of product 10 at 25. HasOrder is set by hand
        ' because the manager did not add the line.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, @p0, @p1, 10, 2, 25, 25, 1, 1)", detail.TransactionID, detail.ComputerID)
        db.Execute("Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0 AND ComputerID = @p1", detail.TransactionID, detail.ComputerID)
    End Sub

    Private Function Refresh(ByVal detail As Data_TransactionDetail) As Data_TransactionDetail
        Dim fresh As New Data_TransactionDetail
        ' A new detail is loaded from the database, so changes made by SQL show up in the returned
        ' bill.
        Assert.True(manager.RefreshTransactionDetail(detail.TransactionID, detail.ComputerID, fresh, resultText), resultText)
        Return fresh
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
