''' <summary>Adding and editing orders on an open table through the public class.</summary>
Public Class OrderAddEditTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own
    ''' database, and Dispose releases it afterwards.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction
    ''' <summary>
    ''' The constructor fills this detail, and each manager call then updates it in place. That is
    ''' why tests read totals and order lists from it after a call, and why OrderRows can filter on
    ''' its TransactionID and ComputerID.
    ''' </summary>
    Private detail As New Data_TransactionDetail
    ''' <summary>
    ''' Receives the manager's message on every call. Tests pass it as the assertion message, so a
    ''' failing call shows why it failed.
    ''' </summary>
    Private resultText As String = ""

    ''' <summary>
    ''' The order of steps matters: table 5 must exist before a bill can be opened on it, and the
    ''' detail must be refreshed before any test can use its transaction keys. Product 10 is added
    ''' last; it does not depend on the bill.
    ''' </summary>
    Public Sub New()
        db.AddTable(5)
        manager = db.NewManager()
        Dim transID, comID As Integer
        Dim status As TableStatus
        ' The out values transID, comID and status are not used later; the refresh on the next
        ' line reads the bill back into the detail instead.
        Assert.True(manager.OpenNewTransactionFromEmptyTable(5, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        Assert.True(manager.RefreshTransactionDetail(5, detail, resultText), resultText)
        ' Product 10 has code "P10" and price 45. The add, barcode and edit tests all rely on
        ' these values.
        db.AddProduct(10, "P10", "Fried rice", 45)
    End Sub

    <Fact>
    Public Sub AddNewProduct_AddsTheProductAtItsPrice()
        ' This asks for product 10 with an amount of 2.
        Assert.True(manager.AddNewProduct(10, 2, 0, detail, resultText), resultText)

        Dim order As DataRow = OrderRows().Rows(0)
        Assert.Equal(10, CInt(order("ProductID")))
        Assert.Equal(2D, CDec(order("Amount")))
        Assert.Equal(45D, CDec(order("Price")))
        ' Per the status list in the delete tests, 2 means the order is not yet sent to the
        ' kitchen, and sale mode 1 is the mode that carries the product's price.
        Assert.Equal(2, CInt(order("OrderStatusID")))
        Assert.Equal(1, CInt(order("SaleMode")))
        ' Adding the first order also sets the HasOrder flag on the bill row, not only on the
        ' detail.
        Assert.Equal(1, CInt(db.Query("Select HasOrder From OrderTransactionFront").Rows(0)(0)))
        Assert.True(detail.HasOrder)
        Assert.Equal("Fried rice", Assert.Single(detail.OrderList).szProductName)
        ' 2 × 45 = 90.
        Assert.Equal(90D, detail.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub AddNewProduct_RefusesAnUnknownProduct()
        ' No product 99 exists in the database.
        Assert.False(manager.AddNewProduct(99, 1, 0, detail, resultText))

        Assert.Equal("ไม่พบสินค้าดังกล่าว", resultText)
        ' A refused add leaves no order row behind.
        Assert.Equal(0, OrderRows().Rows.Count)
    End Sub

    <Fact>
    Public Sub AddNewProduct_RefusesAProductOutOfStock()
        ' Product 10 is marked out of stock after setup, so the lookup succeeds and only the stock
        ' check refuses the order.
        db.Execute("Update Products Set IsOutOfStock = 1 Where ProductID = 10")

        Assert.False(manager.AddNewProduct(10, 1, 0, detail, resultText))

        Assert.Equal("สินค้า Fried rice หมด", resultText)
        Assert.Equal(0, OrderRows().Rows.Count)
    End Sub

    <Fact>
    Public Sub AddNewProduct_RefusesAProductWithNoPriceForTheSaleMode()
        ' Moving every price row to sale mode 2 leaves nothing for sale mode 1, which the bill
        ' orders in.
        db.Execute("Update ProductPrice Set SaleMode = 2")

        Assert.False(manager.AddNewProduct(10, 1, 0, detail, resultText))

        Assert.Equal("ไม่พบราคาของสินค้า Fried rice", resultText)
        Assert.Equal(0, OrderRows().Rows.Count)
    End Sub

    <Fact>
    Public Sub AddNewProductFromBarCode_AddsOneOfTheScannedProduct()
        ' The code is matched against the ProductCode "P10" given in the constructor.
        Assert.True(manager.AddNewProductFromBarCode("P10", 1, 0, detail, resultText), resultText)

        Dim order As DataRow = OrderRows().Rows(0)
        Assert.Equal(10, CInt(order("ProductID")))
        Assert.Equal(1D, CDec(order("Amount")))
        Assert.Equal(45D, CDec(order("Price")))
    End Sub

    <Fact>
    Public Sub AddNewProductFromBarCode_RefusesAnUnknownCode()
        Assert.False(manager.AddNewProductFromBarCode("X99", 1, 0, detail, resultText))

        Assert.Equal("ไม่พบสินค้าดังกล่าว", resultText)
        Assert.Equal(0, OrderRows().Rows.Count)
    End Sub

    <Fact>
    Public Sub AddOtherProduct_AddsTheItemEnteredInTheDialog()
        ' Answering runs the call and, when frmAddOtherProduct opens, the handler fills its name,
        ' price and amount boxes and clicks OK.
        Assert.True(Answering(Function() manager.AddOtherProduct(1, 0, detail, resultText),
                              Answer("frmAddOtherProduct", Sub(f)
                                                               Control(Of TextBox)(f, "txtProductName").Text = "Birthday cake"
                                                               Control(Of TextBox)(f, "txtPrice").Text = "30"
                                                               Control(Of TextBox)(f, "txtAmount").Text = "2"
                                                               Control(Of Button)(f, "btnOK").PerformClick()
                                                           End Sub)), resultText)

        Dim order As DataRow = OrderRows().Rows(0)
        ' A free-text item is stored with ProductID 0 and its name in OtherFoodName.
        Assert.Equal(0, CInt(order("ProductID")))
        Assert.Equal("Birthday cake", order("OtherFoodName"))
        Assert.Equal(30D, CDec(order("Price")))
        Assert.Equal(2D, CDec(order("Amount")))
        ' 30 × 2 = 60.
        Assert.Equal(60D, detail.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub EditOrderAmount_SetsTheAmount()
        Assert.True(manager.AddNewProduct(10, 1, 0, detail, resultText), resultText)

        ' The first order added to a fresh bill has OrderDetailID 1, so this changes its amount
        ' from 1 to 3.
        Assert.True(manager.EditOrderAmount(1, 3, detail, resultText), resultText)

        Assert.Equal(3D, CDec(OrderRows().Rows(0)("Amount")))
        ' 3 × 45 = 135.
        Assert.Equal(135D, detail.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub EditOrderAmount_RefusesAnAmountOfZero()
        Assert.True(manager.AddNewProduct(10, 1, 0, detail, resultText), resultText)

        Assert.False(manager.EditOrderAmount(1, 0, detail, resultText))

        Assert.Equal("จำนวนสินค้าต้องมากกว่า 0", resultText)
        ' The refused edit keeps the amount of 1.
        Assert.Equal(1D, CDec(OrderRows().Rows(0)("Amount")))
    End Sub

    <Fact>
    Public Sub EditOrderAmount_RefusesAnOrderNotInTheTransaction()
        ' No order with ID 7 exists on this bill.
        Assert.False(manager.EditOrderAmount(7, 2, detail, resultText))

        Assert.Equal("ไม่พบรายการที่ต้องการแก้ไข", resultText)
    End Sub

    <Fact>
    Public Sub EditOrderDetail_SetsTheVATTypeChosenInTheDialog()
        Assert.True(manager.AddNewProduct(10, 1, 0, detail, resultText), resultText)

        ' The handler sets the VAT type to 2 in the dialog and confirms.
        Assert.True(Answering(Function() manager.EditOrderDetail(1, Nothing, detail, resultText),
                              Answer("frmEditOrderDetail", Sub(f)
                                                               Control(Of NumericUpDown)(f, "nudVATType").Value = 2
                                                               Control(Of Button)(f, "btnOK").PerformClick()
                                                           End Sub)), resultText)

        Assert.Equal(2, CInt(OrderRows().Rows(0)("VATType")))
    End Sub

    <Fact>
    Public Sub EditOrderForFlexibleProduct_SetsTheSetAndItemAmounts()
        ' Product 20 is the set, with productSet 6, and product 21 is an item in it, with -6. Both
        ' orders are written directly, then a link row ties order 2 to order link 1 at 1 item per
        ' set.
        db.AddProduct(20, "SET1", "Lunch set", 100, productSet:=6)
        db.AddProduct(21, "D1", "Iced tea", 0, productSet:=-6)
        AddOrder(1, 20, 6, 1)
        AddOrder(2, 21, -6, 1)
        db.Execute("Insert Into OrderProductSetLinkDetailFront(OrderDetailID, TransactionID, ComputerID, OrderLinkID, AmountInFlexiblePerUnit, ProductID) " &
                   "Values(2, @p0, @p1, 1, 1, 21)", detail.TransactionID, detail.ComputerID)

        Assert.True(Answering(Function() manager.EditOrderForFlexibleProduct(1, detail, resultText),
                              Answer("frmEditFlexibleProduct", Sub(f)
                                                                   ' Two sets are entered, with 3 of item 2 in each.
                                                                   Control(Of TextBox)(f, "txtSetAmount").Text = "2"
                                                                   Control(Of TextBox)(f, "txtItem2").Text = "3"
                                                                   Control(Of Button)(f, "btnOK").PerformClick()
                                                               End Sub)), resultText)

        Dim orders As DataTable = OrderRows()
        Assert.Equal(2D, CDec(orders.Rows(0)("Amount")))
        ' The item row's amount is sets × items per set: 2 × 3 = 6.
        Assert.Equal(6D, CDec(orders.Rows(1)("Amount")))
        Assert.Equal(3D, CDec(db.Query("Select AmountInFlexiblePerUnit From OrderProductSetLinkDetailFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub EditOrderForFlexibleProduct_RefusesAnOrderThatIsNotAFlexibleSet()
        ' The order of plain product 10 has ProductSetType 0, not a set type, so the flexible edit
        ' refuses it.
        Assert.True(manager.AddNewProduct(10, 1, 0, detail, resultText), resultText)

        Assert.False(manager.EditOrderForFlexibleProduct(1, detail, resultText))

        Assert.Equal("รายการที่เลือกไม่ใช่สินค้าแบบ Flexible", resultText)
    End Sub

    ''' <summary>
    ''' Writes an order straight into the table, bypassing the manager, with status 2, sale mode 1
    ''' and no price.
    ''' </summary>
    Private Sub AddOrder(ByVal orderID As Integer, ByVal productID As Integer, ByVal productSetType As Integer, ByVal amount As Decimal)
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductSetType, OrderStatusID, SaleMode, Amount) " &
                   "Values(@p0, @p1, @p2, @p3, @p4, 2, 1, @p5)", orderID, detail.TransactionID, detail.ComputerID, productID, productSetType, amount)
    End Sub

    ''' <summary>
    ''' Sorting by OrderDetailID makes Rows(0) the first order added.
    ''' </summary>
    Private Function OrderRows() As DataTable
        Return db.Query("Select * From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 Order By OrderDetailID", detail.TransactionID, detail.ComputerID)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
