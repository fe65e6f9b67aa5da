''' <summary>The GARLARIA counter-service and privilege screens and the PTT loyalty calls, through the public class.</summary>
Public Class CounterServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run for each test instance, so every test starts with a fresh
    ''' FrontDatabase and an empty standInLog, and Dispose releases both.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The tests read standInLog.Lines() to see which loyalty-system calls were made and in what
    ''' order.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()

    <Fact>
    Public Sub PTT_Loyalty_CallsTheLoyaltySystemOnlyWhenTheFeatureIsOn()
        ' HasLoyaltyFeature is still at its default here, so ManageLoyalty must leave the log
        ' empty.
        Dim manager = db.NewManager()
        manager.PTT_Loyalty_ManageLoyalty()
        Assert.Empty(standInLog.Lines())

        ' HasLoyaltyFeature is shared state on clsUtilData rather than on the manager, so setting
        ' it affects every later call in the process.
        clsUtilData.POSPTTProperty.HasLoyaltyFeature = True
        manager.PTT_Loyalty_ManageLoyalty()
        manager.PTT_Loyalty_ReSendUnSuccessDataToLoyaltySystem()
        Dim lines = standInLog.Lines()
        ' There are exactly two lines, one for each call made after the flag was set, and none
        ' from the earlier call made while the feature was off.
        Assert.Equal(2, lines.Length)
        Assert.Contains("PTTLoyalty_ManagePTTLoyalty", lines(0))
        Assert.Contains("PTTLoyalty_RunReSendUnSuccessDataToLoyaltyProcess", lines(1))
    End Sub

    <Fact>
    Public Sub GARLARIA_CounterServiceFeature_AsksForTheInvoiceNumberBeforeSearching()
        Dim messages As New List(Of String)
        Dim manager = db.NewManager()

        ' Answering runs the manager call, passes the counter-service form to the script below,
        ' and collects the text of each message box into messages.
        Answering(Sub() manager.GARLARIA_CounterServiceFeature(),
                  Answer("frmCounterService", Sub(f)
                                                  ' The invoice number is left empty, so the search
                                                  ' click has to stop at a prompt before any lookup
                                                  ' starts.
                                                  Control(Of TextBox)(f, "txtInvoiceNo").Text = ""
                                                  Control(Of Button)(f, "xcmdSearchInvoice").PerformClick()
                                                  Control(Of Button)(f, "cmdClose").PerformClick()
                                              End Sub),
                  ReadMessage(messages))

        ' Only the one prompt appears, and the loyalty log stays empty because nothing was paid.
        Assert.Equal({"กรุณาใส่หมายเลข Invoice No. ก่อน"}, messages)
        Assert.Empty(standInLog.Lines())
    End Sub

    <Fact>
    Public Sub GARLARIA_CounterServiceFeature_PaysTheInvoiceAsOneSaleOfItsMappedProduct()
        ' These are the rows the pay path reads: a document type for the receipt, pay type 20 for
        ' the payment, and product 50 registered in the mapping table as the counter-service
        ' product.
        db.Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 0, 0, 'RC')")
        db.Execute("Insert Into PayType(PayTypeID, PayTypeName, IsStockOnly) Values(20, 'Counter service', 1)")
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductActivate) Values(50, 'CS', 'Invoice payment', 1)")
        db.Execute("Insert Into GARLARIA_CounterService_MappingProduct(ProductID) Values(50)")
        Dim shownLines As Integer
        Dim manager = db.NewManager()

        Answering(Sub() manager.GARLARIA_CounterServiceFeature(),
                  Answer("frmCounterService", Sub(f)
                                                  ' The invoice header totals 150 and its two order
                                                  ' lines are 100 + 50, so the sale's one line and its
                                                  ' payment should each come to 150.
                                                  Control(Of TextBox)(f, "txtTestJSonInvoice").Text = "{""InvoiceNo"":""INV-7"",""CustomerName"":""Malee"",""TaxID"":""0105"",""InvoiceDate"":""2026-12-01"",""NetPrice"":150}"
                                                  Control(Of TextBox)(f, "txtTestJsonInvoiceOrder").Text = "[{""OrderID"":1,""ServiceType"":""Water"",""Amount"":1,""PricePerUnit"":100,""TotalPrice"":100}," &
                                                                                                           "{""OrderID"":2,""ServiceType"":""Power"",""Amount"":1,""PricePerUnit"":50,""TotalPrice"":50}]"
                                                  ' The form's hidden test button fills the invoice from the two texts, as the web service would.
                                                  Control(Of Button)(f, "cmdTestJSon").Visible = True
                                                  Control(Of Button)(f, "cmdTestJSon").PerformClick()
                                                  ' This is read before paying; the list should show
                                                  ' one row for each invoice order, which is 2 here.
                                                  shownLines = Control(Of ListView)(f, "lvwInvoiceOrderDetail").Items.Count
                                                  Control(Of Button)(f, "xcmdPayInvoice").PerformClick()
                                                  Control(Of Button)(f, "cmdClose").PerformClick()
                                              End Sub),
                  Press("frmPOSPayment", "btnPay"))

        ' The two invoice orders were shown on screen but are not sold as two lines.
        Assert.Equal(2, shownLines)
        ' The paid sale has moved to the real tables.
        Assert.Empty(db.Query("Select * From OrderTransactionFront").Rows)
        ' The bill is expected to carry status 2 and receipt 1, the first receipt issued on this
        ' fixture.
        Dim bill As DataRow = db.Query("Select * From OrderTransaction").Rows(0)
        Assert.Equal({2, 1}, {CInt(bill("TransactionStatusID")), CInt(bill("ReceiptID"))})
        ' There is one order line: mapped product 50, amount 1, priced at the invoice's NetPrice
        ' of 150, and named after the product.
        Assert.Equal({"50:1.0000:150.0000:Invoice payment"}, db.Query("Select Concat(ProductID, ':', Amount, ':', Price, ':', OtherFoodName) From OrderDetail").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
        ' The whole 150 is paid with pay type 20.
        Assert.Equal({"20:150.0000"}, db.Query("Select Concat(PayTypeID, ':', PayPrice) From PayDetail").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
        ' The invoice header is stored against the new bill's TransactionID, with
        ' FrontDatabase.StaffID recorded as the staff member who took the payment.
        Dim invoice As DataRow = db.Query("Select * From GARLARIA_CounterService_InvoiceDetail").Rows(0)
        Assert.Equal({"INV-7", "Malee", "0105"}, {invoice("InvoiceNo"), invoice("CustomerName"), invoice("TaxID")})
        Assert.Equal({CInt(bill("TransactionID")), 150, FrontDatabase.StaffID}, {CInt(invoice("TransactionID")), CInt(invoice("NetPrice")), CInt(invoice("PaidStaffID"))})
        Assert.Equal(New Date(2026, 12, 1), CDate(invoice("InvoiceDate")))
        ' Each invoice order is kept in its own row with its own total, 100 and 50.
        Assert.Equal({"1:Water:100.0000", "2:Power:50.0000"}, db.Query("Select Concat(OrderID, ':', ServiceType, ':', TotalPrice) From GARLARIA_CounterService_InvoiceOrderDetail Order By OrderID").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub GARLARIA_MemberUsePrivilege_RefusesToSaveWithNoPrivilegePicked()
        Dim messages As New List(Of String)
        Dim manager = db.NewManager()

        Answering(Sub() manager.GARLARIA_MemberUsePrivilege(),
                  Answer("frmGARLARIAUsePrivilege", Sub(f)
                                                        ' The use button is clicked with no member loaded
                                                        ' and no privilege picked.
                                                        Control(Of Button)(f, "xcmdUsePrivilege").PerformClick()
                                                        Control(Of Button)(f, "xcmdClose").PerformClick()
                                                    End Sub),
                  ReadMessage(messages))

        ' The refusal message is shown and no front bill is created.
        Assert.Contains("คุณยังไม่ได้ใส่รายการที่ใช้", messages.Single())
        Assert.Equal(0L, CLng(db.Query("Select Count(*) From OrderTransactionFront").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub GARLARIA_MemberUsePrivilege_SellsTheUsedPrivilegeAndRecordsItsUse()
        db.Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 0, 0, 'RC')")
        ' Member 7 has two privileges: R1 with 3 uses left and R2 with 1.
        db.Execute("Insert Into GARLARIA_Member(MemberID, MemberCode, MemberName, Telephone) Values(7, 'G007', 'Ann Lee', '0811111111')")
        db.Execute("Insert Into GARLARIA_MemberPrivilege(PrivilegeRequestID, MemberID, PrivilegeID, PrivilegeName, PrivilegeCurrentAmount) " &
                   "Values('R1', 7, 'P1', 'Free coffee', 3), ('R2', 7, 'P2', 'Free cake', 1)")
        Dim listed As String = Nothing
        Dim messages As New List(Of String)
        Dim manager = db.NewManager()

        Answering(Sub() manager.GARLARIA_MemberUsePrivilege(),
                  Answer("frmGARLARIAUsePrivilege", Sub(f)
                                                        Dim code = Control(Of TextBox)(f, "txtMemberCode")
                                                        code.Text = "G007"
                                                        ' Enter (character 13) is raised through the
                                                        ' protected OnKeyPress by reflection, just as a key
                                                        ' press would be, which makes the form load the
                                                        ' member for the typed code.
                                                        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(code, {New KeyPressEventArgs(ChrW(13))})
                                                        Dim privileges = Control(Of XPTable.Models.Table)(f, "xptMemberPrivilege")
                                                        ' The member name and each row's privilege name and
                                                        ' amount (cells 1 and 2) are captured so the loaded
                                                        ' data can be checked.
                                                        listed = Control(Of Label)(f, "txtMemberName").Text & ": " & String.Join(", ", privileges.TableModel.Rows.Cast(Of XPTable.Models.Row)().Select(Function(r) r.Cells(1).Text & " " & r.Cells(2).Text))
                                                        ' Clicking cell 3 of row 0 twice picks two uses of
                                                        ' R1, which the saved use row later confirms as
                                                        ' UseAmount 2.
                                                        ClickCell(privileges, 0, 3)
                                                        ClickCell(privileges, 0, 3)
                                                        Control(Of Button)(f, "xcmdUsePrivilege").PerformClick()
                                                        Control(Of Button)(f, "xcmdClose").PerformClick()
                                                    End Sub),
                  ReadMessage(messages))

        Assert.Equal("Ann Lee: Free coffee 3, Free cake 1", listed)
        ' The only message is the success message.
        Assert.Equal({"ทำรายการเรียกใช้ privilege เรียบร้อยแล้ว"}, messages)
        ' The paid sale has moved to the real tables.
        Dim bill As DataRow = db.Query("Select * From OrderTransaction").Rows(0)
        ' The bill is in the real table with status 2 and the member's ID 7 as MemberDiscountID.
        Assert.Equal({2, 7}, {CInt(bill("TransactionStatusID")), CInt(bill("MemberDiscountID"))})
        Dim use As DataRow = db.Query("Select * From GARLARIA_MemberPrivilegeUseDetail").Rows(0)
        ' The use row records 2 uses of R1, with 1 remaining (3 − 2), and is tied to the same
        ' TransactionID as the bill.
        Assert.Equal({bill("TransactionID").ToString(), "G007", "R1", "P1", "2", "1"},
                     {use("TransactionID").ToString(), use("MemberCode").ToString(), use("PrivilegeRequestID").ToString(), use("PrivilegeID").ToString(), use("UseAmount").ToString(), use("RemainAmount").ToString()})
        ' Ordered by request ID, R1 drops from 3 to 1 while R2 stays at 1.
        Assert.Equal({1, 1}, db.Query("Select PrivilegeCurrentAmount From GARLARIA_MemberPrivilege Order By PrivilegeRequestID").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray())
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        db.Dispose()
    End Sub
End Class
