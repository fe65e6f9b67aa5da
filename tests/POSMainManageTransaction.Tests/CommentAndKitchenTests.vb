''' <summary>Comments on orders and bills, sending orders to the kitchen and reprinting them, through the public class.</summary>
Public Class CommentAndKitchenTests
    Implements IDisposable

    ''' <summary>
    ''' Tests build their own manager through NewManager after any LoadFrontState, so each manager
    ''' sees the settings that test wrote.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' Searched for the routine name and arguments written by kitchen printing and reprinting, such
    ''' as OrderDetailIDs=2,3.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()

    Public Sub New()
        ' Fried rice (F01) with two fixed comments of department 10; a drink comment in department 11;
        ' a bill comment (product set 16) in department 20.
        db.Execute("Insert Into ProductDept(ProductDeptID, ProductDeptCode, ProductDeptName, ProductGroupID) Values(10, 'D10', 'Food', 1), (11, 'D11', 'Drink', 1), (20, 'D20', 'Bill', 2)")
        ' The arguments are ID, code, name, department, product set and CommRate. Fried rice is
        ' the product that orders are placed on in most tests.
        AddProduct(1, "F01", "Fried rice", 1, 0, 0)
        ' The fixed-comment test expects C01, with CommRate 2, listed as CommentProduct, and C02,
        ' with CommRate 1 and a price, as DetailRelatedFree.
        AddProduct(101, "C01", "No chili", 10, 0, 2)
        AddProduct(102, "C02", "Add egg", 10, 0, 1)
        AddProduct(103, "C03", "Less ice", 11, 0, 2)
        ' Product set 16 puts this comment among the bill comments rather than the order comments.
        AddProduct(201, "B01", "Pack separately", 20, 16, 0)
        ' The price of C02 is valid from yesterday to tomorrow, so it is current on whatever day
        ' the test runs. It is the 10 expected as fAmount and as the added line's price.
        db.Execute("Insert Into ProductPrice(ProductID, ProductPrice, MainPrice, SaleMode, FromDate, ToDate) Values(102, 10, 1, 1, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day)")
        ' Fixed comments are linked by product code, not by ID.
        db.Execute("Insert Into ProductFixCommentData(ProductCode, CommentCode) Values('F01', 'C01'), ('F01', 'C02')")
    End Sub

    <Fact>
    Public Sub ListFastCommentForProduct_ListsTheFixedCommentsOfTheProduct()
        Dim comments As List(Of Data_CommentProduct) = Nothing
        Dim resultText As String = ""

        Assert.True(db.NewManager().ListFastCommentForProduct(1, "F01", comments, resultText), resultText)

        ' Both fixed comments come back, in the order C01, C02.
        Assert.Equal({"C01", "C02"}, comments.Select(Function(c) c.szProductCode).ToArray())
        Assert.Equal(CInt(ProductSetType.CommentProduct), comments(0).iProductSetType)
        Assert.Equal(CInt(ProductSetType.DetailRelatedFree), comments(1).iProductSetType)
        ' The amount of the paid comment comes from its current price row.
        Assert.Equal(10D, comments(1).fAmount)
    End Sub

    <Fact>
    Public Sub ListCommentForProduct_ListsTheCommentsOfTheDepartment()
        Dim comments As List(Of Data_CommentProduct) = Nothing
        Dim resultText As String = ""

        ' Department 11 is asked for, so only the drink comment C03 is listed, even though the
        ' product is in no department of that kind.
        Assert.True(db.NewManager().ListCommentForProduct(1, "F01", 11, comments, resultText), resultText)

        Assert.Equal(1, comments.Count)
        Assert.Equal("Less ice", comments(0).szProductName)
        Assert.Equal(11, comments(0).iProductDeptID)
    End Sub

    <Fact>
    Public Sub ListAvailaleCommentDeptForProduct_KeepsTheDepartmentsOfTheFixedComments()
        ' Comment product type 1: only the departments holding the product's fixed comments.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue, PropertyTextValue) Values(@p0, 1, '0')", CInt(POSTypeProgramProperty.Comment_Product_Type))
        ' The property only takes effect after the reload, and the manager on the next lines is
        ' built afterwards.
        db.LoadFrontState()
        Dim all As New List(Of FrontCenterObjectLib.clsProductDeptInfo)
        ' All three departments are offered as candidates.
        For Each id As Integer In {10, 11, 20}
            all.Add(New FrontCenterObjectLib.clsProductDeptInfo With {.iPDeptID = id, .szPDeptCode = "D" & id})
        Next
        Dim available As List(Of FrontCenterObjectLib.clsProductDeptInfo) = Nothing
        Dim resultText As String = ""

        Assert.True(db.NewManager().ListAvailaleCommentDeptForProduct(all, 1, "F01", available, resultText), resultText)

        ' Only department 10 is kept, because both fixed comments of F01 (C01 and C02) belong to
        ' it.
        Assert.Equal({10}, available.Select(Function(d) d.iPDeptID).ToArray())
    End Sub

    <Fact>
    Public Sub ListCommentForTransaction_ListsTheBillComments()
        Dim comments As List(Of Data_CommentProduct) = Nothing
        Dim resultText As String = ""

        ' The call is made with -1, and B01, the only product with set 16, is returned.
        Assert.True(db.NewManager().ListCommentForTransaction(-1, comments, resultText), resultText)

        Assert.Equal({"B01"}, comments.Select(Function(c) c.szProductCode).ToArray())
        Assert.Equal(16, comments(0).iProductSetType)
    End Sub

    <Fact>
    Public Sub AddCommentToOrder_AddsACommentLineAndTheNote()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' Order 1 is fried rice, 2 x 50, with status 2, so it has not been sent to the kitchen.
        AddOrder(detail, 1, 1, 2, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        ' The arguments are the target order ID 1, the comment lines and the note "Extra hot",
        ' which goes on the order itself.
        Assert.True(manager.AddCommentToOrder(1, {NewComment(101, "No chili", 14)}.ToList(), "Extra hot", detail, resultText), resultText)

        ' The comment becomes a new line with the next ID, 2.
        Dim line As DataRow = db.Query("Select * From OrderDetailFront Where TransactionID = @p0 AND OrderDetailID = 2", detail.TransactionID).Rows(0)
        Assert.Equal(101, CInt(line("ProductID")))
        ' The comment line takes the order's amount of 2.
        Assert.Equal(2D, CDec(line("Amount")))
        Assert.Equal(14, CInt(line("ProductSetType")))
        ' The comment line gets status 2, the same as its order.
        Assert.Equal(2, CInt(line("OrderStatusID")))
        Assert.Equal(1, db.Query("Select * From OrderCommentLinkFront Where TransactionID = @p0 AND OrderDetailID = 2 AND CommentForOrderID = 1", detail.TransactionID).Rows.Count)
        Assert.Equal("Extra hot", db.Query("Select Comment From OrderDetailFront Where TransactionID = @p0 AND OrderDetailID = 1", detail.TransactionID).Rows(0)(0))
        ' The call also refreshes the passed detail, which now holds the order and its comment
        ' line.
        Assert.Equal(2, detail.OrderList.Count)
    End Sub

    <Fact>
    Public Sub AddCommentToOrder_RefusesAnOrderNotInTheBill()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        ' Order 9 is not on the bill, so the Thai not-found message is returned and nothing is
        ' written.
        Assert.False(manager.AddCommentToOrder(9, {NewComment(101, "No chili", 14)}.ToList(), "", detail, resultText))

        Assert.Equal("ไม่พบรายการที่ต้องการเพิ่ม comment", resultText)
        Assert.Equal(1, db.Query("Select * From OrderDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub AddCommentToOrder_RefusesASentOrderWhenPrintedOrdersAreLocked()
        ' The shop does not allow editing printed orders (AllowEditPrintedOrder 0) and this computer prints to the kitchen.
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' The order is already sent, which together with the locked setting makes it uneditable.
        AddOrder(detail, 1, 1, 1, 50, CInt(OrderStatus.SendToKitchen))
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.False(manager.AddCommentToOrder(1, {NewComment(101, "No chili", 14)}.ToList(), "", detail, resultText))

        Assert.Equal("รายการที่ต้องเพิ่มมีการพิมพ์ไปแล้ว ไม่สามารถแก้ไขรายการได้", resultText)
        Assert.Equal(1, db.Query("Select * From OrderDetailFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub AddCommentToOrder_RefusesAFlexibleLine()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' A line of product set type FlexibleProduct cannot take comments.
        AddOrder(detail, 1, 1, 1, 50, 2, CInt(ProductSetType.FlexibleProduct))
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.False(manager.AddCommentToOrder(1, {NewComment(101, "No chili", 14)}.ToList(), "", detail, resultText))

        Assert.Equal("รายการที่เลือกไม่สามารถให้เพิ่ม comment ได้", resultText)
    End Sub

    <Fact>
    Public Sub AddCommentToOrder_OnACommentLineGoesToItsOrder()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        AddOrder(detail, 2, 101, 1, 0, 2, 14)
        LinkComment(detail, 2, 1, 101)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.True(manager.AddCommentToOrder(2, {NewComment(102, "Add egg", 15, 10)}.ToList(), "", detail, resultText), resultText)

        Assert.Equal(1, db.Query("Select * From OrderCommentLinkFront Where TransactionID = @p0 AND OrderDetailID = 3 AND CommentForOrderID = 1", detail.TransactionID).Rows.Count)
        Assert.Equal(10D, CDec(db.Query("Select Price From OrderDetailFront Where TransactionID = @p0 AND OrderDetailID = 3", detail.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub AddTransactionComment_AddsABillCommentLine()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' A bill comment is added without any target order.
        Assert.True(manager.AddTransactionComment({NewComment(201, "Pack separately", 16)}.ToList(), detail, resultText), resultText)

        Dim line As DataRow = db.Query("Select * From OrderDetailFront Where TransactionID = @p0", detail.TransactionID).Rows(0)
        Assert.Equal(201, CInt(line("ProductID")))
        Assert.Equal(1D, CDec(line("Amount")))
        ' CommentForOrderID 0 marks the comment as belonging to the bill rather than to an order.
        Assert.Equal(1, db.Query("Select * From OrderCommentLinkFront Where TransactionID = @p0 AND OrderDetailID = @p1 AND CommentForOrderID = 0", detail.TransactionID, line("OrderDetailID")).Rows.Count)
        ' The detail now holds just that one line, because the bill had no orders.
        Assert.Single(detail.OrderList)
    End Sub

    <Fact>
    Public Sub ListCurrentOrderComment_ListsTheCommentsOfTheOrderLeftOnIt()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 2, 50, 2)
        AddOrder(detail, 2, 101, 2, 0, 2, 14)
        LinkComment(detail, 2, 1, 101)
        ' A voided comment on the same order, which the listing is expected to leave out.
        AddOrder(detail, 3, 102, 2, 10, CInt(OrderStatus.Void), 15)
        LinkComment(detail, 3, 1, 102)
        Dim comments As List(Of Data_CommentForOrder) = Nothing
        Dim resultText As String = ""

        ' The detail is not refreshed after the inserts, yet the comment lines written to the rows
        ' are expected to be found.
        Assert.True(manager.ListCurrentOrderComment(1, detail, comments, resultText), resultText)

        Assert.Equal(1, comments.Count)
        Assert.Equal(101, comments(0).iProductID)
        Assert.Equal("No chili", comments(0).szProductName)
        ' fAddAmount is the comment line's amount, 2.
        Assert.Equal(2D, comments(0).fAddAmount)
    End Sub

    <Fact>
    Public Sub ListCurrentTransactionComment_ListsTheBillComments()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        AddOrder(detail, 2, 201, 1, 0, 2, 16)
        ' Linking the comment to 0 makes it a bill comment.
        LinkComment(detail, 2, 0, 201)
        Dim comments As List(Of Data_CommentForOrder) = Nothing
        Dim resultText As String = ""

        Assert.True(manager.ListCurrentTransactionComment(detail, comments, resultText), resultText)

        Assert.Equal({201}, comments.Select(Function(c) c.iProductID).ToArray())
        Assert.Equal("Pack separately", comments(0).szProductName)
    End Sub

    <Fact>
    Public Sub SubmitOrderToKitchen_SendsAndPrintsTheNewOrders()
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' Order 1 is already sent. Orders 2 and 3 (a comment line) have status 2 and are the new
        ' ones to send.
        AddOrder(detail, 1, 1, 1, 50, CInt(OrderStatus.SendToKitchen))
        AddOrder(detail, 2, 1, 2, 50, 2)
        AddOrder(detail, 3, 101, 2, 0, 2, 14)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.True(manager.SubmitOrderToKitchen(detail, resultText), resultText)

        ' Both new lines are expected to get status 1 and a submit time.
        Dim rows As DataTable = db.Query("Select OrderStatusID, SubmitOrderDateTime From OrderDetailFront Where OrderDetailID In (2, 3)")
        Assert.All(rows.Rows.Cast(Of DataRow)(), Sub(r)
                                                     Assert.Equal(1, CInt(r("OrderStatusID")))
                                                     Assert.False(IsDBNull(r("SubmitOrderDateTime")))
                                                 End Sub)
        ' The passed detail is updated as well, so every line in it shows status 1.
        Assert.All(detail.OrderList, Sub(o) Assert.Equal(1, o.iOrderStatus))
        ' Only the new lines, 2 and 3, go to kitchen printing.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("SubmitAndPrintProduct") AndAlso l.Contains("OrderDetailIDs=2,3"))
    End Sub

    <Fact>
    Public Sub SubmitOrderToKitchen_SendsNothingWhenThisComputerDoesNotPrintToTheKitchen()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        ' This computer's PrintToKitchen is left off. The call returns True but the order keeps
        ' status 2 and nothing is printed.
        Assert.True(manager.SubmitOrderToKitchen(detail, resultText))

        Assert.Equal(2, CInt(db.Query("Select OrderStatusID From OrderDetailFront").Rows(0)(0)))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("SubmitAndPrintProduct"))
    End Sub

    <Fact>
    Public Sub SubmitOrderToKitchen_RefusesAfterTheEndOfDay()
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        ' An end-of-day row for today at the shop's level.
        db.Execute("Insert Into SessionEndDayDetail(SessionDate, ProductLevelID, IsEndDay) Values(CurDate(), @p0, 1)", FrontDatabase.ShopID)
        ' The session date is made today's date so that the end-of-day row applies. Dispose clears
        ' it again.
        clsUtilData.POSCurrentSessionDate = clsUtilData.POSCurrentDate
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.False(manager.SubmitOrderToKitchen(detail, resultText))

        ' The message only has to start with the end-of-day text, and the order is left unsent.
        Assert.StartsWith("ได้มีการปิดรอบวัน(End Day)", resultText)
        Assert.Equal(2, CInt(db.Query("Select OrderStatusID From OrderDetailFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ConfirmOrder_SendsTheNewOrdersWithoutPrintingThem()
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        ' After Yes in the confirmation dialog, the order gets status 1 without being printed.
        Assert.True(Answering(Function() manager.ConfirmOrder(detail, resultText), Press("frmPOSConfirm", "btnYes")), resultText)

        Assert.Equal(1, CInt(db.Query("Select OrderStatusID From OrderDetailFront").Rows(0)(0)))
        Assert.Equal(1, detail.OrderList(0).iOrderStatus)
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("SubmitAndPrintProduct"))
    End Sub

    <Fact>
    Public Sub ConfirmOrder_SendsNothingWhenTheStaffAnswersNo()
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        ' After No, False is returned and the order keeps status 2.
        Assert.False(Answering(Function() manager.ConfirmOrder(detail, resultText), Press("frmPOSConfirm", "btnNo")))

        Assert.Equal(2, CInt(db.Query("Select OrderStatusID From OrderDetailFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ReprintOrder_PrintsTheSentOrdersAgain()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, CInt(OrderStatus.SendToKitchen))
        AddOrder(detail, 2, 1, 1, 50, 2)
        detail = db.Refresh(manager, 5)
        ' resultText starts out non-empty to show that a successful reprint clears it.
        Dim resultText As String = "x"

        Assert.True(manager.ReprintOrder(detail, resultText))

        Assert.Equal("", resultText)
        ' Only the sent order 1 is reprinted. With no reprint option set, the logged-in staff is
        ' recorded as the authorizer without a dialog.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("ReprintOrder") AndAlso l.Contains("OrderDetailIDs=1,") AndAlso l.Contains("AuthorizeStaffID=" & FrontDatabase.StaffID))
    End Sub

    <Fact>
    Public Sub ReprintOrder_WithOption2AStaffMustAuthorize()
        db.GrantPermission("RePrintOrderDetail")
        ' A password is set so that S1 can type it into the authorization dialog.
        db.Execute("Update Staffs Set StaffPassword = 'pw'")
        db.Execute("Update ComputerName Set RePrintOrderOption = 2")
        db.LoadFrontState()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        AddOrder(detail, 1, 1, 1, 50, CInt(OrderStatus.SendToKitchen))
        detail = db.Refresh(manager, 5)
        Dim resultText As String = "x"

        ' Cancelling returns False and prints nothing.
        Assert.False(Answering(Function() manager.ReprintOrder(detail, resultText), Press("frmPOSAuthorize", "btnCancel")))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("ReprintOrder"))

        Assert.True(Answering(Function() manager.ReprintOrder(detail, resultText),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtStaffCode").Text = "S1"
                                                            Control(Of TextBox)(f, "txtPassword").Text = "pw"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub)))
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("ReprintOrder") AndAlso l.Contains("AuthorizeStaffID=" & FrontDatabase.StaffID))
    End Sub

    <Fact>
    Public Sub ReturnProduct_WritesTheReturnedAmountAsANegativeLine()
        Dim manager = db.NewManager()
        Dim detail As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' Order 1 is 3 x 50 and already sent.
        AddOrder(detail, 1, 1, 3, 50, CInt(OrderStatus.SendToKitchen))
        detail = db.Refresh(manager, 5)
        Dim resultText As String = ""

        Assert.True(Answering(Function() manager.ReturnProduct(detail, resultText),
                              Answer("frmReturnProduct", Sub(f)
                                                             ' The first order is chosen and 1 of its 3 is
                                                             ' returned.
                                                             Control(Of ListBox)(f, "lstOrder").SelectedIndex = 0
                                                             Control(Of NumericUpDown)(f, "nudAmount").Value = 1
                                                             Control(Of Button)(f, "btnOK").PerformClick()
                                                         End Sub)), resultText)

        Dim line As DataRow = db.Query("Select * From OrderDetailFront Where TransactionID = @p0 AND OrderDetailID = 2", detail.TransactionID).Rows(0)
        Assert.Equal(1, CInt(line("ProductID")))
        Assert.Equal(-1D, CDec(line("Amount")))
        Assert.Equal(FrontDatabase.StaffID, CInt(line("OrderStaffID")))
        Assert.Equal(1, db.Query("Select * From OrderReturnProductLinkTemp Where TransactionID = @p0 AND OrderDetailID = 2 AND ReturnFromOrderDetailID = 1", detail.TransactionID).Rows.Count)
        ' Subtotal 3 x 50 - 1 x 50 = 100, so the refreshed detail includes the negative line.
        Assert.Equal(100D, detail.TransactionSummary.fSubTotalPrice)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Sub AddProduct(ByVal productID As Integer, ByVal code As String, ByVal name As String, ByVal deptID As Integer, ByVal productSet As Integer, ByVal commRate As Integer)
        ' Products are inserted active and not deleted, so the comment listings can find them.
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductSet, CommRate, ProductActivate, Deleted) Values(@p0, @p1, @p2, @p3, @p4, @p5, 1, 0)",
                   productID, code, name, deptID, productSet, commRate)
    End Sub

    Private Sub AddOrder(ByVal detail As Data_TransactionDetail, ByVal orderID As Integer, ByVal productID As Integer, ByVal amount As Decimal,
                         ByVal price As Decimal, ByVal orderStatus As Integer, Optional ByVal productSetType As Integer = 0)
        ' Unlike the bill-print tests, HasOrder is not set here, and the caller chooses the
        ' product, status and set type. The price is used as both Price and RetailPrice.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, ProductSetType, SaleMode, OrderTableID) " &
                   "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p5, @p6, @p7, 1, @p8)",
                   orderID, detail.TransactionID, detail.ComputerID, productID, amount, price, orderStatus, productSetType, detail.TableID)
    End Sub

    Private Sub LinkComment(ByVal detail As Data_TransactionDetail, ByVal commentOrderID As Integer, ByVal forOrderID As Integer, ByVal productID As Integer)
        ' Links comment line commentOrderID to order forOrderID; 0 means the whole bill.
        db.Execute("Insert Into OrderCommentLinkFront(OrderDetailID, TransactionID, ComputerID, CommentForOrderID, ProductID) Values(@p0, @p1, @p2, @p3, @p4)",
                   commentOrderID, detail.TransactionID, detail.ComputerID, forOrderID, productID)
    End Sub

    Private Shared Function NewComment(ByVal productID As Integer, ByVal name As String, ByVal setType As Integer, Optional ByVal price As Decimal = 0) As Data_CommentForOrder
        ' Builds a comment for the given product, name, price and set type, with the other
        ' arguments fixed as 0, 1, 2 and 0 for every test.
        Return Data_CommentForOrder.NewCommentForOrderProduct(productID, name, 0, price, setType, 1, 2, 0)
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        ' The session date set by the end-of-day test is cleared, so it cannot carry into later
        ' tests.
        clsUtilData.POSCurrentSessionDate = Nothing
        db.Dispose()
    End Sub
End Class
