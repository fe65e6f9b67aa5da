''' <summary>Queue tickets (orders, seating, cancelling, printing) and the shop's counts, through the public class.</summary>
Public Class QueueCustomerTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    Private ReadOnly standInLog As New StandInLogFile()
    Private resultText As String = ""
    Private detail As New Data_TransactionDetail

    Public Sub New()
        ' Each product gets prices for sale modes 1 and 2, because the queue calls can add orders
        ' in either mode.
        AddProduct(10, "Fried rice", 45)
        AddProduct(11, "Iced tea", 20)
        ' Queue 7 starts with status 0, with no bill linked and three customers, whose name and
        ' count the opened bill must copy.
        AddQueue(7, "Malee", 3)
    End Sub

    <Fact>
    Public Sub QueueCustomer_AddTransactionAndOrder_OpensTheQueuesBillWithTheProducts()
        Dim transID, comID As Integer

        ' Product 99 does not exist, and it is left out without failing the call, so only 10 and
        ' 11 become orders.
        Assert.True(manager.QueueCustomer_AddTransactionAndOrder(7, FrontDatabase.ShopID, Products(10, 2D, 11, 1D, 99, 1D), transID, comID, resultText), resultText)

        Dim trans As DataRow = db.Query("Select * From OrderTransactionFront").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(transID, CInt(trans("TransactionID")))
        Assert.Equal(FrontDatabase.ComputerID, comID)
        Assert.Equal("Malee", trans("TransactionName").ToString())
        Assert.Equal(3, CInt(trans("NoCustomer")))
        ' This overload gives no sale mode, and the bill is opened in mode 1.
        Assert.Equal(1, CInt(trans("SaleMode")))
        ' The queue row is linked to the new bill by transaction ID and computer ID.
        Assert.Equal(New Integer() {transID, comID}, QueueLink(7))
        Dim orders As DataTable = db.Query("Select ProductID, Amount From OrderDetailFront Where TransactionID = @p0 Order By ProductID", transID)
        Assert.Equal(New Integer() {10, 11}, orders.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ProductID"))).ToArray())
        Assert.Equal(2D, CDec(orders.Rows(0)("Amount")))
    End Sub

    <Fact>
    Public Sub QueueCustomer_AddTransactionAndOrder_AddsToTheBillTheQueueAlreadyHas()
        Dim transID, comID, againID, againComID As Integer
        Assert.True(manager.QueueCustomer_AddTransactionAndOrder(7, FrontDatabase.ShopID, 2, Products(10, 1D), transID, comID, resultText), resultText)

        ' A second call for the same queue reuses its linked bill and adds the new order to it,
        ' instead of opening another bill.
        Assert.True(manager.QueueCustomer_AddTransactionAndOrder(7, FrontDatabase.ShopID, 2, Products(11, 1D), againID, againComID, resultText), resultText)

        Assert.Equal(transID, againID)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
        ' Both calls passed sale mode 2, and the bill keeps it.
        Assert.Equal(2, CInt(db.Query("Select SaleMode From OrderTransactionFront").Rows(0)(0)))
        Assert.Equal(2, db.Query("Select * From OrderDetailFront Where TransactionID = @p0", transID).Rows.Count)
    End Sub

    <Fact>
    Public Sub QueueCustomer_Calls_RefuseAQueueNotFound()
        Dim transID, comID As Integer
        Assert.False(manager.QueueCustomer_AddTransactionAndOrder(8, FrontDatabase.ShopID, Products(10, 1D), transID, comID, resultText))
        Assert.Equal("Queue Customer is not found.", resultText)
        Assert.False(manager.QueueCustomer_GetTransactionDetail(8, FrontDatabase.ShopID, detail, resultText))
        Assert.Equal("Queue Customer is not found.", resultText)
        db.AddTable(1)
        ' Queue 7 exists but not under this shop ID, so the lookup needs both the queue and the
        ' shop to match.
        Assert.False(manager.QueueCustomer_MoveQueueToTable(7, FrontDatabase.ShopID + 1, 1, detail, resultText))
        Assert.Equal("Queue Customer is not found.", resultText)
        Assert.False(manager.QueueCustomer_CancelQueue(8, FrontDatabase.ShopID, resultText))
        Assert.Equal("Queue Customer is not found.", resultText)

        ' After all four refusals nothing has changed: there is no bill, table 1 is free and the
        ' queue is still at status 0.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo").Rows(0)(0)))
        Assert.Equal(0, CInt(db.Query("Select QueueStatusID From QueueCustomerFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub QueueCustomer_GetTransactionDetail_LoadsTheQueuesBill()
        Dim transID As Integer = OpenQueueBill(7, 10)

        Assert.True(manager.QueueCustomer_GetTransactionDetail(7, FrontDatabase.ShopID, detail, resultText), resultText)

        Assert.Equal(transID, detail.TransactionID)
        Assert.Equal("Fried rice", Assert.Single(detail.OrderList).szProductName)
    End Sub

    <Fact>
    Public Sub QueueCustomer_PrintQueueReceipt_PrintsTheTicket()
        Assert.True(manager.QueueCustomer_PrintQueueReceipt(7, FrontDatabase.ShopID, resultText), resultText)

        ' The print is checked through the lines captured by standInLog, which must name the
        ' queue.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("PrintQueueCustomerRceipt") AndAlso l.Contains("QueueID=7"))
    End Sub

    <Fact>
    Public Sub QueueCustomer_MoveQueueToTable_SeatsTheQueueWithANewBill()
        db.AddTable(4)

        ' With no bill linked yet, seating the queue opens one on table 4 with the queue's three
        ' customers.
        Assert.True(manager.QueueCustomer_MoveQueueToTable(7, FrontDatabase.ShopID, 4, detail, resultText), resultText)

        Dim trans As DataRow = db.Query("Select * From OrderTransactionFront").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(4, CInt(trans("TableID")))
        Assert.Equal(3, CInt(trans("NoCustomer")))
        Assert.Equal(detail.TransactionID, CInt(trans("TransactionID")))
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TableNo = 4 AND TransactionID = @p0", detail.TransactionID).Rows.Count)
        ' The table is marked in use, the queue moves to status 2 with a check-in time, and it is
        ' linked to the new bill.
        Assert.Equal(1, CInt(db.Query("Select Status From TableNo Where TableID = 4").Rows(0)(0)))
        Dim queue As DataRow = db.Query("Select * From QueueCustomerFront").Rows(0)
        Assert.Equal(2, CInt(queue("QueueStatusID")))
        Assert.False(IsDBNull(queue("CheckInDateTime")))
        Assert.Equal(New Integer() {detail.TransactionID, detail.ComputerID}, QueueLink(7))
    End Sub

    <Fact>
    Public Sub QueueCustomer_MoveQueueToTable_SeatsTheBillTheQueueAlreadyHas()
        Dim transID As Integer = OpenQueueBill(7, 10)
        db.AddTable(4)

        ' When a bill is already linked, seating moves that bill to the table, keeping its one
        ' order, instead of opening a new one.
        Assert.True(manager.QueueCustomer_MoveQueueToTable(7, FrontDatabase.ShopID, 4, 2, detail, resultText), resultText)

        Assert.Equal(transID, detail.TransactionID)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(4, CInt(db.Query("Select TableID From OrderTransactionFront").Rows(0)(0)))
        Assert.Single(detail.OrderList)
    End Sub

    <Fact>
    Public Sub QueueCustomer_MoveQueueToTable_RefusesATableInUse()
        db.AddTable(4)
        ' Table 4 is set to status 1 before the queue is seated, so it counts as in use.
        db.Execute("Update TableNo Set Status = 1 Where TableID = 4")

        Assert.False(manager.QueueCustomer_MoveQueueToTable(7, FrontDatabase.ShopID, 4, detail, resultText))

        ' The refusal text is checked word for word, and neither a bill nor a queue status change
        ' may follow.
        Assert.Equal("โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้", resultText)
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, CInt(db.Query("Select QueueStatusID From QueueCustomerFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub QueueCustomer_ClearAllOrder_EmptiesTheBillAndKeepsIt()
        Dim transID As Integer = OpenQueueBill(7, 10)
        Assert.True(manager.QueueCustomer_GetTransactionDetail(7, FrontDatabase.ShopID, detail, resultText), resultText)

        ' Clearing removes the order rows and empties the in-memory order list but keeps the bill
        ' row.
        Assert.True(manager.QueueCustomer_ClearAllOrder(detail, resultText), resultText)

        Assert.Equal(0, db.Query("Select * From OrderDetailFront").Rows.Count)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront Where TransactionID = @p0", transID).Rows.Count)
        Assert.Empty(detail.OrderList)
    End Sub

    <Fact>
    Public Sub QueueCustomer_CancelQueue_DeletesTheOrdersAndBillAndCancelsTheQueue()
        Dim transID As Integer = OpenQueueBill(7, 10)

        ' Cancelling a queue that has a bill deletes both the orders and the bill, sets the queue
        ' to status 3 and stamps UpdateDateTime.
        Assert.True(manager.QueueCustomer_CancelQueue(7, FrontDatabase.ShopID, resultText), resultText)

        Assert.Equal(0, db.Query("Select * From OrderDetailFront").Rows.Count)
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Dim queue As DataRow = db.Query("Select * From QueueCustomerFront").Rows(0)
        Assert.Equal(3, CInt(queue("QueueStatusID")))
        Assert.False(IsDBNull(queue("UpdateDateTime")))
    End Sub

    <Fact>
    Public Sub QueueCustomer_CancelQueue_CancelsAQueueWithNoBill()
        Assert.True(manager.QueueCustomer_CancelQueue(7, FrontDatabase.ShopID, resultText), resultText)

        Assert.Equal(3, CInt(db.Query("Select QueueStatusID From QueueCustomerFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub QueueCustomer_CancelQueue_LeavesTheQueueWhenItsBillIsGone()
        ' The queue is linked to transaction 5 on computer 1, and no such bill exists.
        db.Execute("Update QueueCustomerFront Set TransactionID = 5, ComputerID = 1")

        ' The missing bill stops the cancel, and the queue stays at status 0.
        Assert.False(manager.QueueCustomer_CancelQueue(7, FrontDatabase.ShopID, resultText))

        Assert.Equal("Transaction Not Found.", resultText)
        Assert.Equal(0, CInt(db.Query("Select QueueStatusID From QueueCustomerFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CallForCheckBill_GetNumberOfCallForCheckBill_CountsTodaysOpenBillsCallingForTheBill()
        ' Apart from bill 1, each bill differs in status, call value or day, and only two of the
        ' six must be counted.
        AddBill("OrderTransactionFront", 1, 1, 1, 0, callForCheckBill:=1)
        AddBill("OrderTransactionFront", 2, 9, 1, 0, callForCheckBill:=2)
        AddBill("OrderTransactionFront", 3, 1, 1, 0)
        AddBill("OrderTransactionFront", 4, 1, 1, 0, callForCheckBill:=99)
        AddBill("OrderTransactionFront", 5, 2, 1, 0, callForCheckBill:=1)
        AddBill("OrderTransactionFront", 6, 1, 1, 0, callForCheckBill:=1, daysAgo:=1)

        Assert.Equal(2, manager.CallForCheckBill_GetNumberOfCallForCheckBill())
    End Sub

    <Fact>
    Public Sub NumberOfCustomerInShop_CountsTodaysPaidAndSeatedCustomers()
        AddBill("OrderTransaction", 1, 2, 4, 11)
        AddBill("OrderTransaction", 2, 2, 2, 12)
        AddBill("OrderTransaction", 3, 2, 5, 11, daysAgo:=1)
        AddBill("OrderTransactionFront", 4, 1, 3, 0)
        AddBill("OrderTransactionFront", 5, 9, 1, 0)
        AddBill("OrderTransactionFront", 6, 2, 6, 13)
        Dim inTransaction, inFront As Integer

        ' In OrderTransaction, today's bills with status 2 give 4 + 2 = 6, leaving out the bill
        ' from yesterday. In the front table the open bills give 3 + 1 = 4 and the status-2 bill
        ' with 6 customers is left out, so the total is 10.
        Assert.Equal(10, manager.NumberOfCustomerInShop(inTransaction, inFront))
        Assert.Equal(6, inTransaction)
        Assert.Equal(4, inFront)
    End Sub

    Private Sub AddProduct(ByVal productID As Integer, ByVal name As String, ByVal price As Decimal)
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate, VATType, PrinterID) Values(@p0, @p1, @p2, 1, 1, '1')",
                   productID, "P" & productID, name)
        ' The price runs from yesterday to tomorrow, so it is current whenever the test runs, and
        ' @p2 picks the sale mode.
        db.Execute("Insert Into ProductPrice(ProductID, SaleMode, MainPrice, ProductPrice, FromDate, ToDate) " &
                   "Values(@p0, @p2, 1, @p1, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day)", productID, price, 1)
        db.Execute("Insert Into ProductPrice(ProductID, SaleMode, MainPrice, ProductPrice, FromDate, ToDate) " &
                   "Values(@p0, @p2, 1, @p1, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day)", productID, price, 2)
    End Sub

    Private Sub AddQueue(ByVal queueID As Integer, ByVal name As String, ByVal customers As Integer)
        ' The queue is dated today and has TransactionID and ComputerID set to 0, which the calls
        ' treat as no bill.
        db.Execute("Insert Into QueueCustomerFront(QueueID, ShopID, QueueIndex, CustomerName, NoOfCustomer, QueueDate, QueueStatusID, MemberID, TransactionID, ComputerID, InsertDateTime) " &
                   "Values(@p0, @p1, 1, @p2, @p3, CurDate(), 0, 0, 0, 0, Now())", queueID, FrontDatabase.ShopID, name, customers)
    End Sub

    Private Sub AddBill(ByVal table As String, ByVal transID As Integer, ByVal status As Integer, ByVal customers As Integer, ByVal receiptID As Integer,
                        Optional ByVal callForCheckBill As Integer = 0, Optional ByVal daysAgo As Integer = 0)
        ' The table name is concatenated so that the same insert fills either the front or the
        ' real transaction table, and daysAgo moves SaleDate back from today.
        db.Execute("Insert Into " & table & "(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, NoCustomer, ReceiptID, CallForCheckBill) " &
                   "Values(@p0, 1, @p1, CurDate() - Interval @p2 Day, @p3, @p4, @p5, @p6)", transID, FrontDatabase.ShopID, daysAgo, status, customers, receiptID, callForCheckBill)
    End Sub

    ''' <summary>The queue's bill opened through the public class, with one of the product.</summary>
    Private Function OpenQueueBill(ByVal queueID As Integer, ByVal productID As Integer) As Integer
        Dim transID, comID As Integer
        Assert.True(manager.QueueCustomer_AddTransactionAndOrder(queueID, FrontDatabase.ShopID, Products(productID, 1D), transID, comID, resultText), resultText)
        Return transID
    End Function

    Private Shared Function Products(ByVal ParamArray idAndAmount() As Object) As List(Of Data_AddProductInTransaction)
        Dim list As New List(Of Data_AddProductInTransaction)
        ' The arguments are read as id and amount pairs, so an odd count throws when the last
        ' amount is read.
        For i As Integer = 0 To idAndAmount.Length - 1 Step 2
            list.Add(New Data_AddProductInTransaction With {.iProductID = CInt(idAndAmount(i)), .fAddAmount = CDec(idAndAmount(i + 1))})
        Next
        Return list
    End Function

    Private Function QueueLink(ByVal queueID As Integer) As Integer()
        Dim row As DataRow = db.Query("Select TransactionID, ComputerID From QueueCustomerFront Where QueueID = @p0", queueID).Rows(0)
        Return New Integer() {CInt(row(0)), CInt(row(1))}
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        ' The log is disposed before the database.
        standInLog.Dispose()
        db.Dispose()
    End Sub
End Class
