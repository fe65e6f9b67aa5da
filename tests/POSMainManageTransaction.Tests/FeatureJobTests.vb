''' <summary>Small features through the public class: the cash drawer, slips to the receipt printer, product search, buffet time and card reading.</summary>
Public Class FeatureJobTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction
    Private ReadOnly standInLog As New StandInLogFile()
    Private resultText As String = ""

    Public Sub New()
        ' Staff 2 with role 2 and a password is the second staff who authorizes the cash drawer
        ' opening; staff 1, seeded by the database, has no role or password.
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffPassword, StaffRoleID) Values(2, 'S2', 'Manee', 'pw2', 2)")
        manager = db.NewManager()
    End Sub

    <Fact>
    Public Sub ManualOpenCashDrawer_OpensOnlyWhenAnotherStaffAuthorizesAndRecordsIt()
        db.Execute("Insert Into PermissionItem(PermissionItemID, PermissionName) Values(5, 'Manual_OpenCashDrawer')")
        db.Execute("Insert Into StaffPermission(StaffRoleID, PermissionItemID) Values(2, 5)")

        ' Cancelling the authorize form must leave no drawer call in the log and no history row.
        Answering(Sub() manager.ManualOpenCashDrawer(), Press("frmPOSAuthorize", "btnCancel"))
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("OpenCashDrawer"))
        Assert.Equal(0, db.Query("Select * From FeatureOnComputerHistory").Rows.Count)

        Answering(Sub() manager.ManualOpenCashDrawer(),
                  Answer("frmPOSAuthorize", Sub(f)
                                                Control(Of TextBox)(f, "txtStaffCode").Text = "S2"
                                                Control(Of TextBox)(f, "txtPassword").Text = "pw2"
                                                Control(Of TextBox)(f, "txtReason").Text = "change"
                                                Control(Of Button)(f, "btnOK").PerformClick()
                                            End Sub))
        ' Only after staff 2's code, password and reason are accepted does the drawer call reach
        ' the log.
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("clsUtilData.OpenCashDrawer"))
        ' Single() fails if cancelling or authorizing wrote more than one history row.
        Dim row As DataRow = db.Query("Select ShopID, TableID, StaffID, ComputerID, FrontFunctionID, ReasonText From FeatureOnComputerHistory").Rows.Cast(Of DataRow)().Single()
        ' The columns join in select order: shop 1, table 0, the authorizing staff 2 rather than
        ' the logged-in staff 1, computer 1, FrontFunctionID 19 and the typed reason.
        Assert.Equal("1:0:2:1:19:change", String.Join(":", row.ItemArray))
    End Sub

    <Fact>
    Public Sub Print_SlipsGoToTheReceiptPrinterWhichIsCreatedWhenMissing()
        ' Clearing the shared receipt printer lets the first print call show that it creates one.
        clsUtilData.POSReceiptPrinter = Nothing
        Assert.True(manager.Print_PrintDataListToReceiptPrinter("P1", False, New List(Of PrintDataListToPrinter_Data), 42, resultText), resultText)
        Assert.NotNull(clsUtilData.POSReceiptPrinter)
        Assert.True(manager.PrintCouponBarCode(New List(Of String) From {"Head"}, "C001", New List(Of String), resultText), resultText)
        Assert.True(manager.PrintActivateMemberPINCode(New CRMActivateMember_Data, resultText), resultText)
        ' The log is read once, after all three prints, because each print appends its own line.
        Dim lines As String() = standInLog.Lines()
        Assert.Contains(lines, Function(l) l.Contains("PrintDataListToReceiptPrinter") AndAlso l.Contains("Printer=P1"))
        Assert.Contains(lines, Function(l) l.Contains("PrintCouponBarCodeToPrinter") AndAlso l.Contains("CouponNo=C001"))
        Assert.Contains(lines, Function(l) l.Contains("PrintCRMActivateMemberPrinter"))
    End Sub

    <Fact>
    Public Sub ReadTextFromMagneticCardReader_GivesTheCardCodeOfASwipeOrTheTypedText()
        Dim errorText As String = ""
        ' Each swipe yields the text between its start mark and the first separator, so
        ' ";12345=2512?" gives "12345" and "%BM001^…" gives "M001". Text without a start mark is
        ' only trimmed.
        Assert.Equal("12345", Global.POSMainManageTransaction.POSMainManageTransaction.ReadTextFromMagneticCardReader(";12345=2512?", errorText))
        Assert.Equal("M001", Global.POSMainManageTransaction.POSMainManageTransaction.ReadTextFromMagneticCardReader("%BM001^SOMCHAI^?", errorText))
        Assert.Equal("M002", Global.POSMainManageTransaction.POSMainManageTransaction.ReadTextFromMagneticCardReader(" M002 ", errorText))
        ' errorText stays empty across all three well-formed inputs.
        Assert.Equal("", errorText)
    End Sub

    <Fact>
    Public Sub ReadTextFromMagneticCardReader_ReportsASwipeWithoutItsEnd()
        Dim errorText As String = ""
        ' A swipe with no closing "?" gives an empty result and a non-empty error instead of the
        ' partial code.
        Assert.Equal("", Global.POSMainManageTransaction.POSMainManageTransaction.ReadTextFromMagneticCardReader(";12345", errorText))
        Assert.NotEqual("", errorText)
    End Sub

    <Fact>
    Public Sub RetrieveUserNamePasswordFromInputText_WithoutAStaffReaderSettingTheCardIsTheUserName()
        Dim userName As String = "", password As String = "old"
        ' With no reader setting, the card code of ";S1=99?" becomes the user name whole, and
        ' password is overwritten from "old" to empty.
        clsUtilData.POSStaffBarCodeReaderSetting = Nothing
        Global.POSMainManageTransaction.POSMainManageTransaction.RetrieveUserNamePasswordFromInputText(";S1=99?", userName, password)
        Assert.Equal("S1", userName)
        Assert.Equal("", password)
    End Sub

    <Fact>
    Public Sub RetrieveUserNamePasswordFromInputText_TakesThePartsWhereTheStaffReaderSettingPlacesThem()
        Dim userName As String = "", password As String = ""
        ' The staff card reader setting (the front end's): the user name is the code's first 2 characters, the password the rest.
        clsUtilData.POSStaffBarCodeReaderSetting = New clsUtilData.StaffBarCodeReaderSetting_Data With {.UserNameLength = 2, .PasswordStartPosition = 2}
        ' The reader setting is shared static state, so Finally resets it even if the call throws.
        Try
            Global.POSMainManageTransaction.POSMainManageTransaction.RetrieveUserNamePasswordFromInputText(";S199?", userName, password)
        Finally
            clsUtilData.POSStaffBarCodeReaderSetting = Nothing
        End Try
        ' ";S199?" has no "=", so the code is "S199"; length 2 gives "S1", and start position 2
        ' counts from zero, giving "99".
        Assert.Equal({"S1", "99"}, {userName, password})
    End Sub

    <Fact>
    Public Sub SearchProduct_FindsByBarCodeAndByCodeOrNameWithTheSaleModePrice()
        db.Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductBarCode) Values(11, 'P11', 'Green curry', '885001'), " &
                   "(12, 'P12', 'Red curry', '885002'), (13, 'P13', 'Old curry', '885003')")
        ' Product 13 keeps its bar code but is marked deleted, so neither search may return it.
        db.Execute("Update Products Set Deleted = 1 Where ProductID = 13")
        ' Only products 11 and 12 get a sale mode 1 price, valid over a range that includes today.
        db.Execute("Insert Into ProductPrice(ProductID, SaleMode, MainPrice, ProductPrice, FromDate, ToDate) Values(11, 1, 1, 60, '2000-01-01', '2100-01-01'), " &
                   "(12, 1, 1, 70, '2000-01-01', '2100-01-01')")
        Dim found As New List(Of Data_SearchProductDetail)

        Assert.True(manager.SearchProduct_GetProductFromBarCode("885002", 1, True, found, resultText), resultText)
        Assert.Equal("12:P12:Red curry:70", String.Join(";", found.Select(Function(p) p.ProductID & ":" & p.ProductCode & ":" & p.ProductName & ":" & CInt(p.ProductPrice))))
        ' found holds only this call's two products afterwards, so the search replaces earlier
        ' results rather than adding to them.
        Assert.True(manager.SearchProduct_SearchProductFromNameAndCode("curry", 1, found, resultText), resultText)
        Assert.Equal("P11:60;P12:70", String.Join(";", found.Select(Function(p) p.ProductCode & ":" & CInt(p.ProductPrice))))

        ' The deleted product's bar code fails with a message and an emptied list.
        Assert.False(manager.SearchProduct_GetProductFromBarCode("885003", 1, True, found, resultText))
        Assert.Empty(found)
        Assert.NotEqual("", resultText)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    <Fact>
    Public Sub Buffet_GetTransactionBuffetTime_SetsTheGuestsFromTheBuffetLinesAndGivesTheirShortestTime()
        ' The shop-level buffet time of 150 minutes is longer than any line's time. LoadFrontState
        ' rereads it into the front-end state.
        db.Execute("Update ProductLevel Set HasBuffetFeature = 1, BuffetTime = 150 Where ProductLevelID = @p0", FrontDatabase.ShopID)
        db.LoadFrontState()
        ' Shared static setting, reset in Finally below so later tests are unaffected.
        clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType = 1
        Dim detail As Data_TransactionDetail = BuffetBill(Date.MinValue)
        ' A third line, product 30 with 4 units, status 3 and a 60-minute setting, must be left
        ' out. Otherwise the time would be 60 and the guests 7.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderStatusID) Values(3, 1, 1, 30, 4, 3)")
        db.Execute("Insert Into ProductBuffetSetting(ProductBuffetID, BuffetTime) Values(30, 60)")
        Try
            ' The counted lines are product 10 (2 guests, 90 minutes) and product 20 (1 guest, 120
            ' minutes). That gives 2+1 = 3 guests and the shortest time, 90.
            Assert.Equal(90, manager.Buffet_GetTransactionBuffetTime(detail))
        Finally
            clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType = 0
        End Try
        Assert.Equal(3, detail.NoCustomer)
        ' The guest count is also written back to the bill's row, not just to detail.
        Assert.Equal(3, CInt(db.Query("Select NoCustomer From OrderTransactionFront Where TransactionID = 1").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Buffet_TheBuffetClockStartsWhenTheTableOpensOrWithTheFirstBuffetOrderSent()
        ' With buffet feature 1, opening the table stamps BeginTime at once.
        db.Execute("Update ProductLevel Set HasBuffetFeature = 1 Where ProductLevelID = @p0", FrontDatabase.ShopID)
        db.Execute("Update ComputerName Set PrintToKitchen = 1")
        db.LoadFrontState()
        db.AddTable(5)
        db.AddTable(6)
        Dim transID, comID As Integer
        Dim status As TableStatus
        Assert.True(manager.OpenNewTransactionFromEmptyTable(5, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        Assert.False(IsDBNull(db.Query("Select BeginTime From OrderTransactionFront Where TableID = 5").Rows(0)(0)))

        ' With feature 3, reloaded into the front-end state, opening leaves BeginTime null until a
        ' buffet order is sent.
        db.Execute("Update ProductLevel Set HasBuffetFeature = 3 Where ProductLevelID = @p0", FrontDatabase.ShopID)
        db.LoadFrontState()
        Assert.True(manager.OpenNewTransactionFromEmptyTable(6, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        Assert.True(IsDBNull(db.Query("Select BeginTime From OrderTransactionFront Where TableID = 6").Rows(0)(0)))
        db.Execute("Insert Into ProductBuffetSetting(ProductBuffetID, BuffetTime) Values(10, 90)")
        ' A buffet line of product 10 on table 6's bill, using the transaction and computer
        ' numbers returned by the opening.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderStatusID) Values(1, @p0, @p1, 10, 2, 2)", transID, comID)
        Dim detail As New Data_TransactionDetail
        ' Refreshing loads that line into detail so SubmitOrderToKitchen sees it.
        Assert.True(manager.RefreshTransactionDetail(6, detail, resultText), resultText)

        Assert.True(manager.SubmitOrderToKitchen(detail, resultText), resultText)

        Assert.NotEqual(Date.MinValue, detail.BeginTime)
        ' The time set on detail is the same value stored on the bill.
        Assert.Equal(detail.BeginTime, CDate(db.Query("Select BeginTime From OrderTransactionFront Where TableID = 6").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Buffet_SetEndTimeAndCalculateExtentFee_EndsTheBuffetTimeAfterItsBeginEvenWhenPast()
        ' A whole hour, three hours back: the 90-minute end is already past, and the value
        ' survives the database's dropping of fractional seconds. Before 3 a.m. it falls on
        ' yesterday.
        Dim begin As Date = Date.Today.AddHours(Date.Now.Hour).AddHours(-3)
        Dim detail As Data_TransactionDetail = BuffetBill(begin)
        Assert.True(manager.Buffet_SetEndTimeAndCalculateExtentFee(detail, resultText), resultText)
        ' The end is begin plus the shortest line time (90 of 90 and 120), not a time counted from
        ' now.
        Assert.Equal(begin.AddMinutes(90), detail.EndTime)
        Assert.Equal(begin.AddMinutes(90), CDate(db.Query("Select EndTime From OrderTransactionFront Where TransactionID = 1").Rows(0)(0)))
    End Sub

    ''' <summary>Bill 1 with buffet lines of products 10 (90 minutes, 2 guests) and 20 (120 minutes, 1 guest).</summary>
    Private Function BuffetBill(ByVal beginTime As Date) As Data_TransactionDetail
        ' Bill 1 on table 0 for 1 guest, dated with the front end's current date. Its row gets no
        ' BeginTime here.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, OpenTime, SaleMode, TransactionStatusID, TableID, NoCustomer) " &
                   "Values(1, 1, @p0, @p1, Now(), 1, 1, 0, 1)", FrontDatabase.ShopID, clsUtilData.POSCurrentDate)
        ' Product 10 with 2 units at status 1 and product 20 with 1 unit at status 5.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, OrderStatusID) Values(1, 1, 1, 10, 2, 1), (2, 1, 1, 20, 1, 5)")
        db.Execute("Insert Into ProductBuffetSetting(ProductBuffetID, BuffetTime) Values(10, 90), (20, 120)")
        ' The returned detail mirrors the row; only BeginTime comes from the argument.
        Return New Data_TransactionDetail With {.TransactionID = 1, .ComputerID = 1, .NoCustomer = 1, .BeginTime = beginTime}
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restores the previous log variable and deletes this instance's file.
        standInLog.Dispose()
        ' The receipt printer is shared static state that the print test sets.
        clsUtilData.POSReceiptPrinter = Nothing
        db.Dispose()
    End Sub
End Class
