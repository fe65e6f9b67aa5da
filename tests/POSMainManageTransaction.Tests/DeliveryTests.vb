''' <summary>Delivery bills (sale mode 3): their counts and lists, address, dispatcher, times and transfer to another shop, through the public class.</summary>
Public Class DeliveryTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager is built from this test's db when the instance is created, so every call in one
    ''' test shares it.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' resultText receives each call's error text and is passed as the assert message, so a failure
    ''' shows why the call returned False.
    ''' </summary>
    Private resultText As String = ""

    Public Sub New()
        ' The inventory rows supply shop names for transfer lists, and province 10 in the current
        ' POS language supplies szProvinceName.
        db.Execute("Insert Into InventoryView(InventoryID, InventoryName) Values(2, 'Branch 2'), (3, 'Branch 3')")
        db.Execute("Insert Into Provinces(ProvinceID, LangID, ProvinceName) Values(10, @p0, 'Bangkok')", POSLanguageFunction.POSLangID)
    End Sub

    <Fact>
    Public Sub FastFood_GetNumberOfDelivery_CountsTheOpenDeliveriesOfTodayBySource()
        ' The arguments are transaction, computer and status. Bill 2 is on computer 2 with status
        ' 9, bill 4 has sale mode 1, bill 5 has status 99, and bill 6 is dated yesterday.
        AddDeliveryBill(1, 1, 1)
        AddDeliveryBill(2, 2, 9)
        AddDeliveryBill(3, 1, 2)
        AddDeliveryBill(4, 1, 1, saleMode:=1)
        AddDeliveryBill(5, 1, 99)
        AddDeliveryBill(6, 1, 1, daysAgo:=1)
        AddDeliveryBill(7, 1, 1)
        For id As Integer = 1 To 6
            ' Bills 1 to 6 each get a delivery row; bill 2's row uses computer 2 so that it
            ' matches its bill.
            Assert.True(manager.Delivery_UpdateAddressDetail(id, If(id = 2, 2, 1), "Customer " & id, 0, "", "", "", 0, "", "", "", "", resultText), resultText)
        Next
        ' Bill 7 is sent to shop 2, so it is counted as transferred out and not as open.
        Assert.True(manager.Delivery_SetTransferOutDetail(7, 1, 2, "Nok", "02", "08", "", resultText), resultText)
        ' Bill 8 is a delivery received from shop 2.
        AddTransferIn(8, 2)

        ' Bill 4 is no delivery, 5 is closed, 6 is yesterday's: 1, 2 and 3 are open deliveries.
        Assert.Equal(3, manager.FastFood_GetNumberOfDeliveryTransaction())
        ' With the optional argument 2, the count of the three open bills narrows to one.
        Assert.Equal(1, manager.FastFood_GetNumberOfDeliveryTransaction(2))
        Assert.Equal(1, manager.FastFood_GetNumberOfDeliveryTransferOutTransaction())
        ' The same argument leaves no transfer-out bill to count.
        Assert.Equal(0, manager.FastFood_GetNumberOfDeliveryTransferOutTransaction(2))
        ' Only bill 8 counts as transferred in.
        Assert.Equal(1, manager.FastFood_GetNumberOfDeliveryTransferInTransaction())
    End Sub

    <Fact>
    Public Sub FastFood_ListOfDeliveryTransaction_ListsTheDeliveriesOfThisComputerWithAddressAndDispatcher()
        ' Staff 7 becomes the dispatcher, and the list should return its code and names.
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffLastName) Values(7, 'D7', 'Dang', 'Rider')")
        ' Queue names run against the IDs (bill 1 is Q2, bill 2 is Q1) so the default sort by
        ' queue name can be seen; bill 3 belongs to computer 2.
        AddDeliveryBill(1, 1, 1, "Q2")
        AddDeliveryBill(2, 1, 1, "Q1")
        AddDeliveryBill(3, 2, 1, "Q0")
        ' These totals should be copied unchanged into the list item.
        db.Execute("Update OrderTransactionFront Set ReceiptTotalAmount = 120, ReceiptPayPrice = 110 Where TransactionID = 1")
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali", 0, "1 Silom Rd", "Floor 2", "Bang Rak", 10, "10500", "021", "081", "Ring twice", resultText), resultText)
        Assert.True(manager.Delivery_UpdateAddressDetail(2, 1, "Niran", 0, "", "", "", 0, "", "", "", "", resultText), resultText)
        Assert.True(manager.Delivery_UpdateAddressDetail(3, 2, "Other computer", 0, "", "", "", 0, "", "", "", "", resultText), resultText)
        ' Dispatching bill 1 stamps its DispatchTime and links staff 7.
        Assert.True(manager.Delivery_UpdateDispatchID(1, 1, 7, resultText), resultText)
        Dim list As List(Of Data_DeliveryTransaction) = Nothing

        ' The default overload lists only computer 1's bills, ordered by queue name, so bill 2
        ' (Q1) comes before bill 1 (Q2).
        Assert.True(manager.FastFood_ListOfDeliveryTransaction(list, resultText), resultText)

        Assert.Equal({"Q1:Niran", "Q2:Mali"}, list.Select(Function(d) d.szQueueName & ":" & d.szTransactionName).ToArray())
        Dim mali As Data_DeliveryTransaction = list(1)
        Assert.Equal({"1 Silom Rd", "Floor 2", "Bang Rak", "Bangkok", "10500", "021", "081", "Ring twice"},
                     {mali.szDeliveryAddress1, mali.szDeliveryAddress2, mali.szDeliveryCity, mali.szProvinceName, mali.szDeliveryZipCode,
                      mali.szDeliveryTelephone, mali.szDeliveryMobile, mali.szDeliveryNote})
        Assert.Equal({"7", "D7", "Dang", "Rider"}, {CStr(mali.iDispatchID), mali.szDispatchStaffCode, mali.szDispatchFirstName, mali.szDispatchLastName})
        ' DispatchTime was stamped by UpdateDispatchID, while CompleteTime was never set and comes
        ' back as Date.MinValue.
        Assert.NotEqual(Date.MinValue, mali.dtDispatchTime)
        Assert.Equal(Date.MinValue, mali.dtCompleteTime)
        Assert.Equal(120D, mali.fReceiptTotalAmount)
        Assert.Equal(110D, mali.fReceiptPayPrice)
        ' The computer name comes from the fixture's computer 1.
        Assert.Equal("POS 1", mali.szComputerName)
        ' No quote time stored: the default one.
        Assert.Equal(Data_DeliveryTransaction.DEFAULT_QUOTETIME, mali.iDeliveryQuoteTime)

        ' With an explicit order and 0 as the filter argument, computer 2's bill is listed as
        ' well, sorted by name in descending order.
        Assert.True(manager.FastFood_ListOfDeliveryTransaction("TransactionName DESC", 0, list, resultText), resultText)
        Assert.Equal({"Other computer", "Niran", "Mali"}, list.Select(Function(d) d.szTransactionName).ToArray())
    End Sub

    <Fact>
    Public Sub FastFood_ListOfDeliveryTransaction_BringsTheMembersOfBillAndDeliveryInLine()
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName) Values(3, 'M3', 'Pim', 'Dee'), (4, 'M4', 'Ton', 'Kla')")
        AddDeliveryBill(1, 1, 1)
        AddDeliveryBill(2, 1, 1)
        ' Both delivery rows get member 3; bill 1 itself has no member, because AddDeliveryBill
        ' writes MemberDiscountID 0.
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "", 3, "", "", "", 0, "", "", "", "", resultText), resultText)
        Assert.True(manager.Delivery_UpdateAddressDetail(2, 1, "", 3, "", "", "", 0, "", "", "", "", resultText), resultText)
        ' Bill 2's own member is then changed to 4, so the bill and its delivery now disagree.
        db.Execute("Update OrderTransactionFront Set MemberDiscountID = 4 Where TransactionID = 2")
        Dim list As List(Of Data_DeliveryTransaction) = Nothing

        ' Listing does more than read: the asserts below show that it also writes the reconciled
        ' members back to both tables.
        Assert.True(manager.FastFood_ListOfDeliveryTransaction("TransactionID", list, resultText), resultText)

        ' A bill without member takes the delivery's member and name; otherwise the delivery takes the bill's member.
        Assert.Equal({"1:3:Pim Dee:M3", "2:4::M4"}, list.Select(Function(d) d.iTransactionID & ":" & d.iMemberID & ":" & d.szTransactionName & ":" & d.szMemberCode).ToArray())
        ' Bill 1 now stores member 3, taken from its delivery.
        Assert.Equal(3, CInt(db.Query("Select MemberDiscountID From OrderTransactionFront Where TransactionID = 1").Rows(0)(0)))
        ' Bill 2's delivery row now stores member 4, taken from the bill.
        Assert.Equal(4, CInt(db.Query("Select MemberID From OrderTransactionDeliveryDetailFront Where TransactionID = 2").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub FastFood_NewTransaction_ADeliveryForAMemberIsNamedAndReachedAsTheMember()
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberTelephone) Values(3, 'M3', 'Pim', 'Dee', '0812345678')")
        Dim bill As New Data_TransactionDetail

        ' The arguments include member 3 and sale mode 3, so a delivery row is created along with
        ' the bill.
        Assert.True(manager.FastFood_NewTransaction(1, "", 3, 3, bill, resultText), resultText)

        ' The bill is named by joining the member's first and last names, and the member's
        ' telephone becomes the delivery telephone.
        Assert.Equal("Pim Dee", db.Query("Select TransactionName From OrderTransactionFront Where TransactionID = @p0", bill.TransactionID).Rows(0)(0))
        Dim delivery As DataRow = db.Query("Select * From OrderTransactionDeliveryDetailFront Where TransactionID = @p0", bill.TransactionID).Rows(0)
        Assert.Equal({"3", "0812345678"}, {delivery("MemberID").ToString(), delivery("DeliveryTelephone").ToString()})
    End Sub

    <Fact>
    Public Sub FastFood_ListOfDeliveryTransferOutTransaction_ListsTheSentDeliveriesWithTheirShops()
        AddDeliveryBill(1, 1, 1)
        AddDeliveryBill(2, 1, 1)
        ' Bill 2 keeps its delivery here, while bill 1 is sent to shop 3 with a note.
        Assert.True(manager.Delivery_UpdateAddressDetail(2, 1, "Kept here", 0, "", "", "", 0, "", "", "", "", resultText), resultText)
        Assert.True(manager.Delivery_SetTransferOutDetail(1, 1, 3, "Nok", "02", "08", "Hot", resultText), resultText)
        Dim list As List(Of Data_DeliveryTransaction) = Nothing

        ' Only the sent bill appears in the list.
        Assert.True(manager.FastFood_ListOfDeliveryTransferOutTransaction("", 0, list, resultText), resultText)

        Assert.Equal({1}, list.Select(Function(d) d.iTransactionID).ToArray())
        Dim transfer As Data_DeliveryTransferDetail = list(0).DeliveryTransferDetail
        ' The from-shop name is this fixture's shop, and the to-shop name comes from InventoryView
        ' row 3.
        Assert.Equal({"Nok", "02", "08", "Hot", "Shop", "Branch 3"}, {transfer.szTransferOutName, transfer.szTransferOutTelephone, transfer.szTransferOutMobile,
                                                                       transfer.szTransferOutNote, transfer.szFromShopName, transfer.szToShopName})
        ' SendToStatus is still 0 because the delivery has not been sent or cancelled yet.
        Assert.Equal(0, transfer.iSendToStatus)
    End Sub

    <Fact>
    Public Sub FastFood_ListOfDeliveryTransferInTransaction_ListsTheReceivedDeliveriesWithTheSendingShop()
        ' AddTransferIn writes the rows that the sending shop's system would write.
        AddTransferIn(1, 2)
        Dim list As List(Of Data_DeliveryTransaction) = Nothing

        Assert.True(manager.FastFood_ListOfDeliveryTransferInTransaction("", 0, list, resultText), resultText)

        Dim transfer As Data_DeliveryTransferDetail = list.Single().DeliveryTransferDetail
        ' Shop 2 is resolved to its inventory name, and the destination is this shop, ID 1.
        Assert.Equal({"2:Branch 2", "1:Shop", "Lek"}, {transfer.iFromShopID & ":" & transfer.szFromShopName, transfer.iToShopID & ":" & transfer.szToShopName, transfer.szTransferOutName})
    End Sub

    <Fact>
    Public Sub Delivery_UpdateAddressDetail_CreatesTheDeliveryRowAndWritesTheDeliveryTime()
        AddDeliveryBill(1, 1, 1)

        ' This short overload has no delivery time, so DeliveryDateTime stays null.
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali", 0, "1 Silom Rd", "", "Bang Rak", 10, "10500", "021", "081", "", resultText), resultText)
        Assert.True(IsDBNull(Delivery(1)("DeliveryDateTime")))
        ' The overload with a DateTime stores that time, and the second call updates the existing
        ' row rather than adding a new one.
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali S", 0, "2 Sathorn Rd", "", "Bang Rak", 10, "10120", "021", "081", "Gate B",
                                                         New DateTime(2024, 5, 1, 18, 30, 0), resultText), resultText)

        Assert.Equal(1, db.Query("Select * From OrderTransactionDeliveryDetailFront").Rows.Count)
        Dim row As DataRow = Delivery(1)
        Assert.Equal({"2 Sathorn Rd", "10120", "Gate B"}, {row("DeliveryAddress1").ToString(), row("DeliveryZipCode").ToString(), row("DeliveryNote").ToString()})
        Assert.Equal(New DateTime(2024, 5, 1, 18, 30, 0), CDate(row("DeliveryDateTime")))
        ' The bill's TransactionName follows the latest name given.
        Assert.Equal("Mali S", db.Query("Select TransactionName From OrderTransactionFront Where TransactionID = 1").Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub Delivery_UpdateAddressDetail_WritesTheAddressInParts()
        AddDeliveryBill(1, 1, 1)

        ' Each part of the address goes into its own column: here 10 is the province, 66 the
        ' country, 1, 2 and 3 the area levels, and 45 the quote time.
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali", 0, 5, "Office", "B1", "12", "1203", "Silom", "99", "Soi 3", "Moo 4", "Silom Rd", "",
                                                         "Bangkok", "Bang Rak", 10, 66, "10500", "Next to the bank", 1, 2, 3, "021", "081", "Call first", 45, resultText), resultText)

        Dim row As DataRow = Delivery(1)
        Assert.Equal({"5", "Office", "B1", "12", "1203", "Silom", "99", "Soi 3", "Moo 4", "Bang Rak", "10", "66", "Next to the bank", "1", "2", "3", "45"},
                     {"DeliveryCustomerID", "DeliveryAddressName", "DeliveryBuildingNo", "DeliveryFloor", "DeliveryRoomNumber", "DeliveryAddressArea",
                      "DeliveryAddressNumber", "DeliverySoi", "DeliveryMoo", "DeliveryDistrict", "DeliveryProvince", "DeliveryCountry", "DeliveryGeneralDirection",
                      "DeliveryAreaLV1ID", "DeliveryAreaLV2ID", "DeliveryAreaLV3ID", "QuoteTime"}.Select(Function(c) row(c).ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub Delivery_UpdateAddressDetail_CopiesTheCustomersSavedAddress()
        AddDeliveryBill(1, 1, 1)
        db.Execute("Insert Into CustomerAddress(CustomerAddressID, CustomerID, ContactName, AddressName, Address1, City, ProvinceID, ZipCode, PhoneNumber) " &
                   "Values(11, 5, 'Mali', 'Home', '7 Rama 4 Rd', 'Bangkok', 10, '10110', '029')")

        ' This overload takes customer address 11, with 40 as the quote time and a note, and
        ' copies the saved address fields into the delivery.
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, 11, 0, 40, "Leave at door", resultText), resultText)

        Dim row As DataRow = Delivery(1)
        ' The customer ID 5 comes from the address row, and the floor is empty because the saved
        ' address has none.
        Assert.Equal({"5", "Home", "7 Rama 4 Rd", "Bangkok", "10", "10110", "029", "", "Leave at door", "40"},
                     {"DeliveryCustomerID", "DeliveryAddressName", "DeliveryAddress1", "DeliveryCity", "DeliveryProvince", "DeliveryZipCode", "DeliveryTelephone",
                      "DeliveryFloor", "DeliveryNote", "QuoteTime"}.Select(Function(c) row(c).ToString()).ToArray())
        ' The address's contact name becomes the bill name.
        Assert.Equal("Mali", db.Query("Select TransactionName From OrderTransactionFront Where TransactionID = 1").Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub Delivery_UpdateAddressDetail_RefusesAnUnknownCustomerAddress()
        AddDeliveryBill(1, 1, 1)

        ' Address 11 does not exist, so the call returns False with a message.
        Assert.False(manager.Delivery_UpdateAddressDetail(1, 1, 11, 0, 40, "Leave at door", resultText))

        Assert.Equal("This Customer Address Is Not Found", resultText)
        ' The note is not written when the address lookup fails.
        Assert.True(IsDBNull(Delivery(1)("DeliveryNote")))
    End Sub

    <Fact>
    Public Sub Delivery_UpdateDispatchID_GivesTheDispatcherAllItsCurrentDeliveriesAsOneTask()
        For id As Integer = 1 To 3
            AddDeliveryBill(id, 1, 1)
            Assert.True(manager.Delivery_UpdateAddressDetail(id, 1, "Customer " & id, 0, "", "", "", 0, "", "", "", "", resultText), resultText)
        Next
        ' Bills 1 and 3 are dispatched to staff 7 and bill 3 is then completed, so only bill 1
        ' remains outstanding for that dispatcher.
        Assert.True(manager.Delivery_UpdateDispatchID(1, 1, 7, resultText), resultText)
        Assert.True(manager.Delivery_UpdateDispatchID(3, 1, 7, resultText), resultText)
        Assert.True(manager.Delivery_CompleteDeliveryTime(3, 1, resultText), resultText)

        ' Dispatching bill 2 groups it with staff 7's outstanding bill 1 under a single new task.
        Assert.True(manager.Delivery_UpdateDispatchID(2, 1, 7, resultText), resultText)

        ' Delivery 3 is complete: the task is 1 and 2, each row counting two tasks.
        Dim links As DataTable = db.Query("Select TaskID, TransactionID, DispatchID, ShopID, DeliveryDate From Delivery_DispatcherTaskLinkFront Order By TransactionID")
        Assert.Equal({"1:7", "2:7", "3:7"}, links.Rows.Cast(Of DataRow)().Select(Function(r) r("TransactionID") & ":" & r("DispatchID")).ToArray())
        ' Bills 1 and 2 share a TaskID, while bill 3 keeps the one from its earlier dispatch.
        Assert.Equal(links.Rows(0)("TaskID"), links.Rows(1)("TaskID"))
        Assert.NotEqual(links.Rows(0)("TaskID"), links.Rows(2)("TaskID"))
        ' DeliveryDate is the POS business date, not the clock date.
        Assert.Equal(clsUtilData.POSCurrentDate, CDate(links.Rows(0)("DeliveryDate")))
        ' Bill 3's count is rewritten to 2 even though it is complete.
        Assert.Equal({"1:7:2", "2:7:2", "3:7:2"}, db.Query("Select TransactionID, DispatchID, TotalTaskForDispatcher From OrderTransactionDeliveryDetailFront Order By TransactionID").Rows _
                     .Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & ":" & r(2)).ToArray())
        Assert.False(IsDBNull(Delivery(2)("DispatchTime")))
    End Sub

    <Fact>
    Public Sub Delivery_ToCustomerTime_StampsTheTimeTheDeliveryLeaves()
        AddDeliveryBill(1, 1, 1)
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali", 0, "", "", "", 0, "", "", "", "", resultText), resultText)

        ' Only ToCustomerTime is stamped; CompleteTime stays null until
        ' Delivery_CompleteDeliveryTime is called.
        Assert.True(manager.Delivery_ToCustomerTime(1, 1, resultText), resultText)

        Assert.False(IsDBNull(Delivery(1)("ToCustomerTime")))
        Assert.True(IsDBNull(Delivery(1)("CompleteTime")))
    End Sub

    <Fact>
    Public Sub Delivery_CompleteDeliveryTime_StampsTheTimeTheDeliveryArrives()
        AddDeliveryBill(1, 1, 1)
        Assert.True(manager.Delivery_UpdateAddressDetail(1, 1, "Mali", 0, "", "", "", 0, "", "", "", "", resultText), resultText)

        Assert.True(manager.Delivery_CompleteDeliveryTime(1, 1, resultText), resultText)

        Assert.False(IsDBNull(Delivery(1)("CompleteTime")))
    End Sub

    <Fact>
    Public Sub Delivery_SetTransferOutDetail_MarksTheDeliverySentOutAndKeepsOneTransferRow()
        AddDeliveryBill(1, 1, 1)

        Assert.True(manager.Delivery_SetTransferOutDetail(1, 1, 2, "Nok", "02", "08", "", resultText), resultText)
        ' The second call replaces the transfer row instead of adding one, so shop 3 and the note
        ' "Hot" are what remain.
        Assert.True(manager.Delivery_SetTransferOutDetail(1, 1, 3, "Nok", "02", "08", "Hot", resultText), resultText)

        ' Setting a transfer out also sets the delivery row's SourceID to 1.
        Assert.Equal(1, CInt(Delivery(1)("SourceID")))
        Dim transfer As DataTable = db.Query("Select ShopID, ToShopID, TransferOutName, TransferOutNote From Delivery_TransferOutTransactionFront")
        Assert.Equal({"1:3:Nok:Hot"}, transfer.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & ":" & r(2) & ":" & r(3)).ToArray())
    End Sub

    <Fact>
    Public Sub Delivery_CancelSendToDestinationForDeliveryTransferOut_CancelsTheSendingAndKeepsItInTheRealTable()
        AddDeliveryBill(1, 1, 1)
        Assert.True(manager.Delivery_SetTransferOutDetail(1, 1, 2, "Nok", "02", "08", "", resultText), resultText)

        ' Cancelling sets SendToStatus 99 and a SendTime, and the asserts below check this in the
        ' front table and in the real table.
        Assert.True(manager.Delivery_CancelSendToDestinationForDeliveryTransferOut(1, 1, resultText), resultText)

        For Each table As String In {"Delivery_TransferOutTransactionFront", "Delivery_TransferOutTransaction"}
            Dim row As DataRow = db.Query("Select SendToStatus, SendTime, ToShopID From " & table & " Where TransactionID = 1 AND ComputerID = 1").Rows(0)
            Assert.Equal(99, CInt(row("SendToStatus")))
            Assert.False(IsDBNull(row("SendTime")))
            ' The destination shop from the original send is kept.
            Assert.Equal(2, CInt(row("ToShopID")))
        Next
    End Sub

    <Fact>
    Public Sub DisplayDeliveryTransactionListFromCustomerID_ListsTheCustomersPaidDeliveriesNewestFirst()
        ' Two delivery bills to customer 5's address, each paid in cash and moved to the real tables as the front end does.
        db.Execute("Insert Into CustomerAddress(CustomerAddressID, CustomerID, AddressName) Values(11, 5, 'Home')")
        ' Product 10 costs 250 in sale mode 3, and AddCashAndReceipt prepares a cash payment and a
        ' receipt document.
        db.AddProduct(10, "P10", "Pizza", 250, saleMode:=3)
        db.AddCashAndReceipt()
        Dim paid As New List(Of Integer)
        ' Amounts 1 and 2 give pay prices of 250 and 500.
        For amount As Integer = 1 To 2
            Dim bill As New Data_TransactionDetail
            Dim payComplete As Boolean
            Assert.True(manager.FastFood_NewTransaction(1, "", 0, 3, bill, resultText), resultText)
            Assert.True(manager.Delivery_UpdateAddressDetail(bill.TransactionID, bill.ComputerID, 11, 0, 40, "", resultText), resultText)
            Assert.True(manager.AddNewProduct(10, amount, 0, bill, resultText), resultText)
            Assert.True(manager.FastPayTransaction(bill, New Data_PaymentResult, payComplete, resultText), resultText)
            Assert.True(manager.MoveCompleteTransaction(bill.TransactionID, bill.ComputerID, resultText), resultText)
            ' Inserting at index 0 leaves paid ordered newest first, which is the order the
            ' listing should return.
            paid.Insert(0, bill.TransactionID)
            ' PaidTime is moved forward by amount hours, so the second bill is clearly the newer
            ' one.
            db.Execute("Update OrderTransaction Set PaidTime = PaidTime + Interval @p1 Hour Where TransactionID = @p0", bill.TransactionID, amount)
        Next

        ' With a limit of 10, both bills for customer 5 come back, newest first.
        Assert.Equal(paid, manager.DisplayDeliveryTransactionListFromCustomerID(5, 10).Select(Function(b) b.iTransactionID))
        Dim newest As Data_PaidTransactionDetail = manager.DisplayDeliveryTransactionListFromCustomerID(5, 1).Single()
        ' With a limit of 1, only the newest bill comes back: 2 × 250 = 500.
        Assert.Equal({paid(0), 500}, {newest.iTransactionID, CInt(newest.fReceiptPayPrice)})
        ' A customer with no deliveries gets an empty list.
        Assert.Empty(manager.DisplayDeliveryTransactionListFromCustomerID(6, 10))
    End Sub

    Private Sub AddDeliveryBill(ByVal transID As Integer, ByVal comID As Integer, ByVal status As Integer, Optional ByVal queueName As String = "",
                                Optional ByVal saleMode As Integer = 3, Optional ByVal daysAgo As Integer = 0)
        ' The placeholders follow argument order, so @p5 is daysAgo and @p6 is queueName. The sale
        ' date is today minus daysAgo, and MemberDiscountID 0 means the bill has no member.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, SaleMode, TransactionStatusID, QueueName, MemberDiscountID) " &
                   "Values(@p0, @p1, @p2, CurDate() - Interval @p5 Day, @p3, @p4, @p6, 0)", transID, comID, FrontDatabase.ShopID, saleMode, status, daysAgo, queueName)
    End Sub

    ''' <summary>A delivery that shop 2 sent to this shop (written by the other shop's system).</summary>
    Private Sub AddTransferIn(ByVal transID As Integer, ByVal fromShopID As Integer)
        AddDeliveryBill(transID, 1, 1)
        ' The delivery row uses SourceID 2, and the transfer-in row names the sending shop.
        db.Execute("Insert Into OrderTransactionDeliveryDetailFront(TransactionID, ComputerID, SourceID) Values(@p0, 1, 2)", transID)
        db.Execute("Insert Into Delivery_TransferInTransactionFront(TransactionID, ComputerID, ShopID, FromShopID, TransferOutName) Values(@p0, 1, @p1, @p2, 'Lek')",
                   transID, FrontDatabase.ShopID, fromShopID)
    End Sub

    Private Function Delivery(ByVal transID As Integer) As DataRow
        ' This reads computer 1's delivery row; Rows(0) throws if the row does not exist.
        Return db.Query("Select * From OrderTransactionDeliveryDetailFront Where TransactionID = @p0 AND ComputerID = 1", transID).Rows(0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
