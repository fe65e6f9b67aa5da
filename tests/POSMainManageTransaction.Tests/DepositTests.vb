''' <summary>
''' Deposits (paid receipts kept for a later pickup): counts, lists and product summaries by pickup and deposit date,
''' detail, and the pickup sale made from a deposit. Deposit receipts are written straight into the real tables.
''' </summary>
Public Class DepositTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()

    Public Sub New()
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate, Deleted) Values(1, 'C01', 'Cake', 1, 0)")
        db.Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 1, 0, 'DP')")
    End Sub

    ''' <summary>A paid deposit receipt (transID, computer 1) with one line of 2 cakes, picked up daysAhead days after today.</summary>
    Private Sub AddDeposit(ByVal transID As Integer, ByVal daysAhead As Integer, ByVal status As Integer)
        db.Execute("Insert Into OrderTransaction(TransactionID, ComputerID, ShopID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, TransactionStatusID, " &
                   "SaleDate, PaidStaffID, MemberDiscountID, NoCustomer) Values(@p0, 1, 1, 8, Year(CurDate()), Month(CurDate()), @p0, 2, CurDate(), 1, 0, 1)", transID)
        db.Execute("Insert Into DepositTransaction(TransactionID, ComputerID, ShopID, DepositDate, PickupDate, DepositStatus, DepositPrice, TransactionName, TransactionNote) " &
                   "Values(@p0, 1, 1, CurDate(), CurDate() + Interval @p1 Day, @p2, 100, 'Birthday', 'No nuts')", transID, daysAhead, status)
        db.Execute("Insert Into OrderTransactionDeliveryDetail(TransactionID, ComputerID, DeliveryAddress1) Values(@p0, 1, '1 Main Rd')", transID)
        db.Execute("Insert Into DepositOrderDetail(DepositOrderID, TransactionID, ComputerID, ProductID, Amount, Price, SalePrice, TotalPrice, TotalRetailPrice) " &
                   "Values(1, @p0, 1, 1, 2, 250, 500, 500, 500)", transID)
    End Sub

    <Fact>
    Public Sub CountsListsAndSummaries_ByPickupAndDepositDate()
        AddDeposit(10, 0, 1)
        AddDeposit(11, 3, 1)
        AddDeposit(12, 0, 4)
        Dim manager = db.NewManager()
        Dim today As Date = clsUtilData.POSCurrentDate
        Dim list As New List(Of Data_DepositTransactionDetail)
        Dim products As New List(Of Data_DepositProductDetailByDate)
        Dim resultText As String = "x"

        Assert.Equal(1, manager.Deposit_GetNumberOfCurrentDepositByPickupDate(1, "1"))
        Assert.Equal(2, manager.Deposit_GetNumberOfCurrentDepositByDepositDate(1, "1"))
        Assert.Equal(3, manager.Deposit_GetNumberOfCurrentDepositByDepositDate(1, "1, 4"))

        Assert.True(manager.Deposit_ListDepositByPickupDate(1, "1", today.AddDays(1), today.AddDays(5), list, resultText), resultText)
        Assert.Equal({11}, list.Select(Function(d) d.iTransactionID))
        Assert.Equal("Birthday", list(0).szDepositName)
        Assert.Equal(today.AddDays(3), list(0).dPickUpDate)
        Assert.True(manager.Deposit_ListDepositByDepositDate(1, "1", today, today, list, resultText), resultText)
        Assert.Equal({10, 11}, list.Select(Function(d) d.iTransactionID))

        Assert.True(manager.Deposit_ListSummaryDepositProductByPickupDate(1, "1", today, today.AddDays(5), products, resultText), resultText)
        Assert.Equal({"C01:2:" & today.ToShortDateString(), "C01:2:" & today.AddDays(3).ToShortDateString()},
                     products.Select(Function(p) p.szProductCode & ":" & CInt(p.fAmount) & ":" & p.dViewDate.ToShortDateString()))
        Assert.True(manager.Deposit_ListSummaryDepositProductByDepositDate(1, "1", today, today, products, resultText), resultText)
        Assert.Equal({4}, products.Select(Function(p) CInt(p.fAmount)))
        Assert.False(products(0).bViewByPickupDate)
        Assert.True(manager.Deposit_PrintListDepositByProductToPrinter(products, resultText), resultText)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
