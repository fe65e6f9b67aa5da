''' <summary>Web/API orders (read, search by reference, assign a table, acknowledge) and QR ordering requests, through the public class.</summary>
Public Class OrderFromWebAPITests
    Implements IDisposable

    ''' <summary>
    ''' No manager field here; each test makes its own with NewManager.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    <Fact>
    Public Sub GetTransactionFromWebAPIDetail_ReadsTheWebOrderAndItsBill()
        AddWebOrder(7, "W-100", "Malee")
        Dim apiDetail As Data_TransactionFromWebAPIDetail = Nothing
        ' The text starts as "x", so a success is shown to clear it to "".
        Dim resultText As String = "x"

        Assert.True(db.NewManager().OrderFromWebAPI_GetTransactionFromWebAPIDetail(7, FrontDatabase.ComputerID, apiDetail, resultText), resultText)

        Assert.Equal("", resultText)
        Assert.Equal(7, apiDetail.TransactionDetail.TransactionID)
        ' These values are the ones AddWebOrder writes: status NewOrder, sale type 2 and the
        ' contact fields. ReceiptNo is "" because nothing has been paid.
        Assert.Equal(CInt(POSMySQL.POSControl.OrderAPIStatusEnum.NewOrder), apiDetail.OrderAPIStatus)
        Assert.Equal(2, apiDetail.APISaleType)
        Assert.Equal("Malee", apiDetail.CustomerName)
        Assert.Equal("0811111111", apiDetail.CustomerMobile)
        Assert.Equal("order@example.com", apiDetail.CustomerEMail)
        Assert.Equal("", apiDetail.ReceiptNo)
        Assert.Equal(New Date(2024, 1, 2, 11, 30, 0), apiDetail.PickupTime)
    End Sub

    <Fact>
    Public Sub GetTransactionFromWebAPIDetail_PaidNewOrder_GetsItsCloseTotals()
        AddWebOrder(7, "W-100", "Malee")
        ' This sets up one sent order of 2 × 60, a payment of 120, and bill status 2.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(10, 'P10', 'Pad Thai', 1)")
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) " &
                   "Values(1, 7, @p0, 10, 2, 60, 60, 1, 1)", FrontDatabase.ComputerID)
        db.Execute("Insert Into PayDetailFront(TransactionID, ComputerID, PayDetailID, PayTypeID, PayPrice, CashChange, PaidBy) Values(7, @p0, 1, 1, 120, 0, '')", FrontDatabase.ComputerID)
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2 Where TransactionID = 7")
        Dim apiDetail As Data_TransactionFromWebAPIDetail = Nothing
        Dim resultText As String = "x"

        Assert.True(db.NewManager().OrderFromWebAPI_GetTransactionFromWebAPIDetail(7, FrontDatabase.ComputerID, apiDetail, resultText), resultText)

        Assert.True(apiDetail.TransactionDetail.IsPaymentComplete)
        Dim row As DataRow = db.Query("Select ReceiptTotalAmount, ReceiptPayPrice From OrderTransactionFront Where TransactionID = 7").Rows(0)
        ' Reading the paid new order writes its close totals to the bill row: the order amount of
        ' 2 and the pay price of 120. It also writes a discount row for order 1.
        Assert.Equal(2D, CDec(row("ReceiptTotalAmount")))
        Assert.Equal(120D, CDec(row("ReceiptPayPrice")))
        Assert.Equal(1, db.Query("Select * From OrderDiscountDetailFront Where TransactionID = 7 AND OrderDetailID = 1").Rows.Count)
    End Sub

    <Fact>
    Public Sub SearchTransactionFromWebAPIDetailFromReferenceNo_FindsTheDaysOrder()
        AddWebOrder(7, "W-100", "Malee")
        AddWebOrder(8, "W-200", "Somsri")
        Dim apiDetail As Data_TransactionFromWebAPIDetail = Nothing
        Dim resultText As String = ""

        ' Two orders of today exist, and only W-200 matches, so transaction 8 is returned.
        Assert.True(db.NewManager().OrderFromWebAPI_SearchTransactionFromWebAPIDetailFromReferenceNo("W-200", apiDetail, resultText), resultText)

        Assert.Equal(8, apiDetail.TransactionID)
        Assert.Equal("Somsri", apiDetail.CustomerName)
    End Sub

    <Fact>
    Public Sub SearchTransactionFromWebAPIDetailFromReferenceNo_UnknownReference_IsNotFound()
        AddWebOrder(7, "W-100", "Malee")
        Dim apiDetail As Data_TransactionFromWebAPIDetail = Nothing
        Dim resultText As String = "x"

        Assert.False(db.NewManager().OrderFromWebAPI_SearchTransactionFromWebAPIDetailFromReferenceNo("W-999", apiDetail, resultText))

        Assert.Equal("", resultText)
        ' Not found is reported as False with empty text and both IDs set to -1.
        Assert.Equal(-1, apiDetail.TransactionID)
        Assert.Equal(-1, apiDetail.ComputerID)
    End Sub

    <Fact>
    Public Sub AssignTableToTransactionDetail_PutsTheWebOrderOnTheTable()
        AddWebOrder(7, "W-100", "Malee")
        db.AddTable(5)
        Dim detail As Data_TransactionDetail = Nothing
        Dim resultText As String = ""

        ' Assigning table 5 records it on the bill and the detail, links the bill to the table,
        ' and puts the table on hold. It also logs a move from table 0 to 5 with front function
        ' 48.
        Assert.True(db.NewManager().OrderFromWebAPI_AssignTableToTransactionDetail(7, FrontDatabase.ComputerID, 5, detail, resultText), resultText)

        Assert.Equal(5, detail.TableID)
        Assert.Equal(5, CInt(db.Query("Select TableID From OrderTransactionFront Where TransactionID = 7").Rows(0)(0)))
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TransactionID = 7 AND TableNo = 5").Rows.Count)
        Assert.Equal(CInt(TableStatus.orderonhold_table), CInt(db.Query("Select Status From TableNo Where TableID = 5").Rows(0)(0)))
        Assert.Equal(48, CInt(db.Query("Select FrontFunctionID From HistoryOfMoveTable Where FromTransactionID = 7 AND FromTableID = 0 AND ToTableID = 5").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SetAcknowledgeTime_MarksTheNewOrderAcknowledgedByTheStaff()
        AddWebOrder(7, "W-100", "Malee")
        Dim manager = db.NewManager()
        Dim apiDetail As Data_TransactionFromWebAPIDetail = Nothing
        Dim resultText As String = ""
        ' The API detail must be read first; SetAcknowledgeTime works from it.
        Assert.True(manager.OrderFromWebAPI_GetTransactionFromWebAPIDetail(7, FrontDatabase.ComputerID, apiDetail, resultText), resultText)

        manager.OrderFromWebAPI_SetAcknowledgeTime(apiDetail)

        Dim row As DataRow = db.Query("Select * From OrderTransactionOrderAPIFront Where TransactionID = 7").Rows(0)
        Assert.Equal(CInt(POSMySQL.POSControl.OrderAPIStatusEnum.Acknowledge), CInt(row("OrderAPIStatus")))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("AcknowledgeStaffID")))
        ' The acknowledge time stored on the row is the same value placed on apiDetail.
        Assert.Equal(CDate(row("AcknowledgeTime")), apiDetail.AcknowledgeTime)
    End Sub

    <Fact>
    Public Sub GetNumberRequestForQROrdering_CountsTodaysRequestsOfTheShop()
        AddRequest(5, 0)
        AddRequest(6, 0)
        ' An offset of -1 dates the request yesterday, so only the two requests of today are
        ' counted.
        AddRequest(7, -1)

        Assert.Equal(2, db.NewManager().OrderFromWebAPI_GetNumberRequestForQROrdering())
    End Sub

    <Fact>
    Public Sub QROrderingCodes_GoWhenTheTableClosesAndCodesAndRequestsAtTheEndOfTheDay()
        ' The feature flag is set on the class, not the instance, so Dispose turns it off again
        ' for later tests.
        clsUtilData.POSOrderingFromWebAPIFeature = True
        db.AddTable(5)
        ' Both tables get an ordering code, and table 6 also has a pending request.
        db.Execute("Insert Into OrderingCodeForQROrdering(TableID, SaleDate, ShopID, OrderingCode) Values(5, CurDate(), @p0, '123'), (6, CurDate(), @p0, '456')", FrontDatabase.ShopID)
        AddRequest(6, 0)
        Dim manager = db.NewManager()
        Dim transID, comID As Integer
        Dim status As TableStatus
        Dim resultText As String = ""
        Assert.True(manager.OpenNewTransactionFromEmptyTable(5, 2, "Guest", 0, transID, comID, status, resultText), resultText)

        ' Closing table 5 removes only its own code; table 6's code stays.
        Assert.True(manager.CloseTable(5, resultText), resultText)
        Assert.Equal({"6"}, db.Query("Select TableID From OrderingCodeForQROrdering").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))

        ' Ending the day needs an open session and the POS_EndDay permission, and the confirm
        ' dialog is answered Yes.
        db.OpenSession()
        db.GrantPermission("POS_EndDay")
        Assert.True(Answering(Function() manager.Session_EndCurrentDay(resultText), Press("frmPOSConfirm", "btnYes")), resultText)
        ' The sum of the two counts is 0 only when both tables are empty.
        Assert.Equal(0, db.Query("Select * From OrderingCodeForQROrdering").Rows.Count + db.Query("Select * From RequestReferenceForQROrdering").Rows.Count)
    End Sub

    <Fact>
    Public Sub DisplayRequestForQROrderingDetail_GivesTheTableACodeAndListsItAsCurrent()
        db.AddTable(5)
        AddRequest(5, 0)
        Dim requested, afterwards, current As String
        ' The handlers assign these, so they start as "" to have a value even if a dialog never
        ' opens.
        requested = "" : afterwards = "" : current = ""
        Dim messages As New List(Of String)

        ' The answers are given in the order the dialogs open. First the request list opens and a
        ' cell is clicked. Then the message is read, and the list reopens. Then the current-code
        ' list is shown and closed, and finally the request list is closed.
        Answering(Sub() db.NewManager().OrderFromWebAPI_DisplayRequestForQROrderingDetail(),
                  Answer("frmDisplayRequestOrderingCode", Sub(f)
                                                              requested = Rows(f)
                                                              ' Clicking column 3 of row 0 gives table 5 its code.
                                                              ClickCell(Control(Of XPTable.Models.Table)(f, "xptRequestOrderingCode"), 0, 3)
                                                          End Sub),
                  ReadMessage(messages),
                  Answer("frmDisplayRequestOrderingCode", Sub(f)
                                                              afterwards = Rows(f)
                                                              Control(Of Button)(f, "xcmdDisplayCurrentOrderingCode").PerformClick()
                                                          End Sub),
                  Answer("frmDisplayCurrentOrderingCode", Sub(f)
                                                              current = Rows(f)
                                                              Control(Of Button)(f, "xcmdCancel").PerformClick()
                                                          End Sub),
                  Press("frmDisplayRequestOrderingCode", "xcmdCancel"))

        Dim code As String = db.Query("Select OrderingCode From OrderingCodeForQROrdering Where TableID = 5 AND SaleDate = CurDate() AND ShopID = @p0", FrontDatabase.ShopID).Rows(0)(0).ToString()
        Assert.Matches("^[0-9]{3}$", code)
        ' The message ends with the table and its new code. Afterwards the request list is empty,
        ' and the code is listed as current.
        Assert.StartsWith("T5|", requested)
        Assert.EndsWith("T5 = " & code, messages.Single())
        Assert.Equal("", afterwards)
        Assert.Equal("T5|" & code, current)
        ' Giving out the code also removes the table's request.
        Assert.Equal(0, db.Query("Select * From RequestReferenceForQROrdering").Rows.Count)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    ''' <summary>A web order of today as the web system writes it: a bill with no table, its reference number and its API row.</summary>
    Private Sub AddWebOrder(ByVal transID As Integer, ByVal referenceNo As String, ByVal customerName As String)
        ' TableID 0 leaves the bill without a table, and today's SaleDate lets the reference
        ' search find it.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, SaleMode, TableID, TransactionStatusID, TransactionName, ReferenceNo, TransactionAdditionalType, OpenTime, OpenStaffID, NoCustomer) " &
                   "Values(@p0, @p1, @p2, CurDate(), 1, 0, 1, @p3, @p4, @p5, Now(), @p6, 1)",
                   transID, FrontDatabase.ComputerID, FrontDatabase.ShopID, customerName, referenceNo, CInt(POSMySQL.POSControl.TransactionAdditionalTypeEnum.WebAPI), FrontDatabase.StaffID)
        ' The pickup time and contact details are fixed literals that the read test checks.
        db.Execute("Insert Into OrderTransactionOrderAPIFront(TransactionID, ComputerID, ShopID, SaleMode, APISaleType, OrderAPIStatus, InsertDate, PickupTime, CustomerName, CustomerMobile, CustomerEMail) " &
                   "Values(@p0, @p1, @p2, 1, 2, @p3, Now(), '2024-01-02 11:30:00', @p4, '0811111111', 'order@example.com')",
                   transID, FrontDatabase.ComputerID, FrontDatabase.ShopID, CInt(POSMySQL.POSControl.OrderAPIStatusEnum.NewOrder), customerName)
    End Sub

    Private Sub AddRequest(ByVal tableID As Integer, ByVal dayOffset As Integer)
        ' dayOffset is added to today's date: 0 is today and -1 is yesterday.
        db.Execute("Insert Into RequestReferenceForQROrdering(TableID, SaleDate, ShopID, RequestTime) Values(@p0, CurDate() + Interval @p1 Day, @p2, Now())", tableID, dayOffset, FrontDatabase.ShopID)
    End Sub

    ''' <summary>The rows of the dialog's list: the table name and the third column, rows joined by ";".</summary>
    Private Shared Function Rows(ByVal f As Form) As String
        ' An empty list gives "".
        Return String.Join(";", Control(Of XPTable.Models.Table)(f, "xptRequestOrderingCode").TableModel.Rows.Cast(Of XPTable.Models.Row)().Select(Function(r) r.Cells(1).Text & "|" & r.Cells(2).Text))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        clsUtilData.POSOrderingFromWebAPIFeature = False
        db.Dispose()
    End Sub
End Class
