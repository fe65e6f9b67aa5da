''' <summary>Members, their reward points and the discount dialogs, through the public class.</summary>
Public Class MemberAndDiscountTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test works on its own
    ''' FrontDatabase, and Dispose releases it again.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager comes from this test's database, so everything it reads and writes lands in the
    ''' same tables that the assertions query.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' The discount-dialog test reads this log through Lines(). Dispose closes it before the
    ''' database.
    ''' </summary>
    Private ReadOnly standInLog As New StandInLogFile()

    Public Sub New()
        ' Member 7, code M007, in group 3, is the member that every test here relies on. Group 3
        ' is what links it to the MemberGroupPromotion rows that some tests insert.
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberGroupID) Values(7, 'M007', 'Ann', 'Lee', 3)")
    End Sub

    <Fact>
    Public Sub GetMemberTotalRewardPoint_AddsTheMembersEarnedAndRedeemedPoints()
        ' Worked example: member 7 has 120 + (-20) = 100. The 50 that belongs to member 8 must not
        ' be counted, and negative (redeemed) rows reduce the total.
        db.Execute("Insert Into MemberRewardPoint(MemberID, RewardPoint) Values(7, 120), (7, -20), (8, 50)")

        Assert.Equal(100D, manager.GetMemberTotalRewardPoint(7))
        ' Both total methods are expected to give the same sum for the same member.
        Assert.Equal(100D, manager.Member_TotalRewardPoint(7))
    End Sub

    <Fact>
    Public Sub Member_SetMemberToTransaction_WritesTheMemberAndItsPromotionPriceGroup()
        ' The window runs from yesterday to tomorrow, so the promotion counts as running whatever
        ' day the test runs. Its group 3 matches member 7.
        db.Execute("Insert Into MemberGroupPromotion(MemberGroupID, FromDate, ToDate, PriceGroupID) Values(3, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day, 4)")
        ' Opens a bill on table 5. The member is then set on this bill, both in its row and in the
        ' returned detail.
        Dim detail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        Assert.True(manager.Member_SetMemberToTransaction(7, detail, resultText), resultText)

        Dim row = db.Query("Select TransactionName, MemberDiscountID, MemberPriceGroupID From OrderTransactionFront").Rows(0)
        ' The expected name holds two spaces between first and last name, exactly as the method
        ' writes TransactionName.
        Assert.Equal("Ann  Lee", CStr(row("TransactionName")))
        Assert.Equal(7, CInt(row("MemberDiscountID")))
        ' Price group 4 comes only from the group-3 promotion running today. Without that row the
        ' assertion fails.
        Assert.Equal(4, CInt(row("MemberPriceGroupID")))
        ' The member is also copied into the in-memory CustomerDetail, not only into
        ' OrderTransactionFront.
        Assert.Equal("M007", detail.CustomerDetail.szMemberCode)
        Assert.Equal(7, detail.CustomerDetail.iMemberID)
    End Sub

    <Fact>
    Public Sub Member_SetOfflineMemberForCalculateRewardPoint_RecordsTheCodeUnderTheAuthorizingStaffAndReason()
        ' Offline members for reward points (the front end's setting); staff 2 may record one.
        clsUtilData.POSHasOfflineMemberForReward = True
        ' Staff S2 with password pw2 has role 2. The next two rows give role 2 the permission
        ' named OfflineMemberForRewardPoint, so the authorization typed below can succeed.
        db.Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffPassword, StaffRoleID) Values(2, 'S2', 'Manee', 'pw2', 2)")
        db.Execute("Insert Into PermissionItem(PermissionItemID, PermissionName) Values(5, 'OfflineMemberForRewardPoint')")
        db.Execute("Insert Into StaffPermission(StaffRoleID, PermissionItemID) Values(2, 5)")
        ' clsUtilData settings are shared, so Finally turns the flag off again even when an
        ' assertion fails.
        Try
            Dim detail = db.OpenBill(manager, 5)
            Dim resultText As String = ""

            ' This is a shared method, so it takes db.DbUtil and db.Conn directly instead of going
            ' through the manager. Answering runs it while the handler fills in frmPOSAuthorize.
            Assert.True(Answering(Function() Global.POSMainManageTransaction.POSMainManageTransaction.Member_SetOfflineMemberForCalculateRewardPoint(db.DbUtil, db.Conn, "M100", detail, resultText),
                                  Answer("frmPOSAuthorize", Sub(f)
                                                                Control(Of TextBox)(f, "txtStaffCode").Text = "S2"
                                                                Control(Of TextBox)(f, "txtPassword").Text = "pw2"
                                                                Control(Of TextBox)(f, "txtReason").Text = "Card at home"
                                                                Control(Of Button)(f, "btnOK").PerformClick()
                                                            End Sub)), resultText)

            ' Single() also fails the test if no row or more than one row was written.
            Dim row As DataRow = db.Query("Select TransactionID, MemberCode, StaffID, ReasonText From OfflineMemberForRewardPoint").Rows.Cast(Of DataRow)().Single()
            ' Worked example: the row reads TransactionID:M100:2:Card at home. That is the member
            ' code passed in, staff ID 2 found from the typed code S2, and the typed reason.
            Assert.Equal(detail.TransactionID & ":M100:2:Card at home", String.Join(":", row.ItemArray))
        Finally
            clsUtilData.POSHasOfflineMemberForReward = False
        End Try
    End Sub

    <Fact>
    Public Sub ListPromotion_MemberPromotion_ListsTheGroupsPromotionsRunningToday()
        ' Three rows are inserted: group 3 running today (price group 4), group 3 that ended five
        ' days ago (5), and group 2 running today (6). Only 4 may come back, so both the group and
        ' today's date must filter.
        db.Execute("Insert Into MemberGroupPromotion(MemberGroupID, FromDate, ToDate, PriceGroupID) Values" &
                   "(3, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day, 4), (3, CurDate() - Interval 9 Day, CurDate() - Interval 5 Day, 5), " &
                   "(2, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day, 6)")
        Dim promos As List(Of Data_PromotionInfo) = Nothing
        Dim resultText As String = ""

        Assert.True(manager.ListPromotion_MemberPromotion(3, promos, resultText), resultText)

        Assert.Equal({4}, promos.Select(Function(p) p.PriceGroupID).ToArray())
    End Sub

    <Fact>
    Public Sub Discount_Dialogs_OpenWithTheBill()
        Dim detail = db.OpenBill(manager, 5)
        Dim resultText As String = ""

        ' Each of the eight calls must return True with the bill open. Their effect is checked
        ' only through the log lines.
        Assert.True(manager.Discount_Member(detail, resultText), resultText)
        Assert.True(manager.Discount_Staff(detail, resultText), resultText)
        Assert.True(manager.Discount_Coupon(detail, resultText), resultText)
        Assert.True(manager.Discount_Voucher(detail, resultText), resultText)
        Assert.True(manager.Discount_VoucherCoupon(detail, resultText), resultText)
        Assert.True(manager.Discount_Other(detail, resultText), resultText)
        Assert.True(manager.Discount_Fast(detail, resultText), resultText)
        Assert.True(manager.Discount_ManageDiscountDialog(detail, resultText), resultText)

        ' The lines are joined with vbLf so one regex can count matches across the whole log.
        Dim log = String.Join(vbLf, standInLog.Lines())
        ' Six matches: Member, Staff, Coupon, Voucher, VoucherCoupon and Other. The fast and
        ' manage calls log different names, and "FastDiscountDialog" does not match this pattern.
        Assert.Equal(6, System.Text.RegularExpressions.Regex.Matches(log, "POSManageOrderModule.DiscountDialog").Count)
        ' The member call records its discount type in the log text.
        Assert.Contains("DiscountType=Member_Discount", log)
        Assert.Contains("POSManageOrderModule.FastDiscountDialog", log)
        Assert.Contains("POSManageOrderModule.ManageTransactionDiscount", log)
    End Sub

    <Fact>
    Public Sub CRMFeature_SaveSyncAndActionLog_LogsEachActionAndSyncsTheActivatedMember()
        ' Dispose switches the CRM flag off again after this test.
        clsUtilData.POSCRMFeature = True
        Dim resultText As String = ""

        ' Four actions for member 7 by staff 2. Their notes are stored as given.
        Assert.True(manager.CRMFeature_ActivateMember_SaveSyncAndActionLog(7, "activate", 2, resultText), resultText)
        Assert.True(manager.CRMFeature_AddNewMember_SaveSyncAndActionLog(7, "add", 2, resultText), resultText)
        Assert.True(manager.CRMFeature_UpdateMember_SaveSyncAndActionLog(7, "update", 2, resultText), resultText)
        Assert.True(manager.CRMFeature_DeleteMember_SaveSyDcAndActionLog(7, "delete", 2, resultText), resultText)

        Dim actions = db.Query("Select ActionType, ActionNote From MemberActionLog Where MemberID = 7 And StaffID = 2 Order By ActionID")
        ' Ordered by ActionID, so the rows follow the calls: activate 3, add 1, update 2, delete
        ' 4.
        Assert.Equal({3, 1, 2, 4}, actions.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ActionType"))).ToArray())
        Assert.Equal("activate", CStr(actions.Rows(0)("ActionNote")))
        ' Only sync type 1 (activate) is a member sync type; type 2 writes no sync row.
        Dim sync = db.Query("Select SyncDataType, Note From MemberSyncData Where MemberID = 7")
        ' Four calls are made, but only the activate call leaves a MemberSyncData row.
        Assert.Equal(1, sync.Rows.Count)
        Assert.Equal(1, CInt(sync.Rows(0)("SyncDataType")))
    End Sub

    <Fact>
    Public Sub CRMFeature_APaidBillIsLoggedForTheCRMSync()
        clsUtilData.POSCRMFeature = True
        db.AddCashAndReceipt()
        Dim bill As Data_TransactionDetail = db.OpenBill(manager, 5)
        ' One line for 80 on product 0, with HasOrder set, gives the bill something to pay.
        db.Execute("Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, RetailPrice, OrderStatusID, SaleMode) Values(1, @p0, @p1, 0, 1, 80, 80, 1, 1)", bill.TransactionID, bill.ComputerID)
        db.Execute("Update OrderTransactionFront Set HasOrder = 1")
        Dim resultText As String = ""
        ' Reloads the bill so that it carries the inserted order line before it is paid.
        Assert.True(manager.RefreshTransactionDetail(5, bill, resultText), resultText)

        ' Paying with the CRM flag on is what writes the Log_SyncTranFront row checked below.
        Assert.True(manager.FastPayTransaction(bill, New Data_PaymentResult, False, resultText), resultText)

        Dim log As DataRow = db.Query("Select * From Log_SyncTranFront").Rows(0)
        ' The expected row has LogSyncType 1, TranKey "TransactionID:ComputerID" and SyncStatus 0.
        Assert.Equal({"1", bill.TransactionID & ":" & bill.ComputerID, "0"}, {log("LogSyncType").ToString(), log("TranKey").ToString(), log("SyncStatus").ToString()})
    End Sub

    <Fact>
    Public Sub CRMFeature_SaveSyncAndActionLog_WritesNothingWithoutTheCRMFeature()
        Dim resultText As String = ""

        ' POSCRMFeature is left False here. The call still reports success but writes no action
        ' row.
        Assert.True(manager.CRMFeature_AddNewMember_SaveSyncAndActionLog(7, "add", 2, resultText), resultText)

        Assert.Equal(0, db.Query("Select * From MemberActionLog").Rows.Count)
    End Sub

    <Fact>
    Public Sub MemberRedeemPoint_OnAMembersBillOpensWithTheMember_WhoCanThenBeCleared()
        db.OpenBill(manager, 5)
        ' Sets the member directly in the row, and Refresh reads it back into the detail, so the
        ' bill opens already carrying member 7.
        db.Execute("Update OrderTransactionFront Set MemberDiscountID = 7")
        Dim detail As Data_TransactionDetail = db.Refresh(manager, 5)
        Dim typed As String = Nothing
        Dim refresh As Boolean
        Dim resultText As String = ""

        ' With a bill that carries a member, frmRedeemPoint opens with that member's code already
        ' typed. The handler reads it and cancels, so nothing is redeemed.
        Answering(Sub() manager.MemberRedeemPoint(detail, refresh),
                  Answer("frmRedeemPoint", Sub(f)
                                               typed = Control(Of TextBox)(f, "txtMemberCode").Text
                                               Control(Of Button)(f, "btnCancel").PerformClick()
                                           End Sub))
        ' Member ID 0 clears the member from both the row and the detail's
        ' TransactionDiscountDetail.
        Assert.True(manager.Member_SetMemberToTransaction(0, detail, resultText), resultText)

        Assert.Equal("M007", typed)
        Assert.Equal(0, CInt(db.Query("Select MemberDiscountID From OrderTransactionFront").Rows(0)(0)))
        Assert.Equal(0, detail.TransactionDiscountDetail.MemberDiscountID)
    End Sub

    <Fact>
    Public Sub MemberRedeemPoint_WritesTheRedeemedPointsAsANegativeRow()
        ' The member starts with 120 points.
        db.Execute("Insert Into MemberRewardPoint(MemberID, RewardPoint) Values(7, 120)")
        Dim typed As String = Nothing

        ' The overload that takes a member ID fills in M007 itself.
        Answering(Sub() manager.MemberRedeemPoint(7),
                  Answer("frmRedeemPoint", Sub(f)
                                               typed = Control(Of TextBox)(f, "txtMemberCode").Text
                                               Control(Of TextBox)(f, "txtRedeemPoint").Text = "30"
                                               Control(Of Button)(f, "btnOK").PerformClick()
                                           End Sub))
        ' The parameterless overload opens the form empty, so the code must be typed.
        Answering(Sub() manager.MemberRedeemPoint(),
                  Answer("frmRedeemPoint", Sub(f)
                                               Control(Of TextBox)(f, "txtMemberCode").Text = "M007"
                                               Control(Of TextBox)(f, "txtRedeemPoint").Text = "50"
                                               Control(Of Button)(f, "btnOK").PerformClick()
                                           End Sub))

        Assert.Equal("M007", typed)
        Dim rows = db.Query("Select RewardPoint, ComputerID, StaffID From MemberRewardPoint Where RewardPoint < 0 Order By RewardPointID")
        ' Each redemption is its own negative row, in the order made. Worked example: 120 - 30 -
        ' 50 = 40.
        Assert.Equal({-30D, -50D}, rows.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("RewardPoint"))).ToArray())
        ' The redeeming staff is the fixture's FrontDatabase.StaffID.
        Assert.Equal(FrontDatabase.StaffID, CInt(rows.Rows(0)("StaffID")))
        Assert.Equal(40D, manager.GetMemberTotalRewardPoint(7))
    End Sub

    <Fact>
    Public Sub MemberRedeemPoint_RefusesMorePointsThanTheMemberHas()
        ' 80 points against a request for 500.
        db.Execute("Insert Into MemberRewardPoint(MemberID, RewardPoint) Values(7, 80)")
        Dim message As String = Nothing

        Answering(Sub() manager.MemberRedeemPoint(7),
                  Answer("frmRedeemPoint", Sub(f)
                                               Control(Of TextBox)(f, "txtRedeemPoint").Text = "500"
                                               ' OK on too large an amount leaves the form open and
                                               ' shows the message. Cancel then closes it.
                                               Control(Of Button)(f, "btnOK").PerformClick()
                                               message = Control(Of Label)(f, "lblMessage").Text
                                               Control(Of Button)(f, "btnCancel").PerformClick()
                                           End Sub))

        Assert.Equal("Not enough reward point", message)
        ' The refused redemption writes no row, so the total stays at 80.
        Assert.Equal(80D, manager.GetMemberTotalRewardPoint(7))
    End Sub

    <Fact>
    Public Sub Prepaid_ViewInfo_ShowsTheMembersPrepaidBalance()
        ' 250.5 is stored and must be shown with two decimals, as "250.50".
        db.Execute("Insert Into MemberPrepaid(MemberID, Balance) Values(7, 250.5)")
        Dim shown As String = Nothing

        Answering(Sub() manager.Prepaid_ViewInfo(),
                  Answer("frmPrepaidInfo", Sub(f)
                                               Control(Of TextBox)(f, "txtMemberCode").Text = "M007"
                                               Control(Of Button)(f, "btnSearch").PerformClick()
                                               shown = Control(Of Label)(f, "lblBalance").Text
                                               Control(Of Button)(f, "btnClose").PerformClick()
                                           End Sub))

        Assert.Equal("250.50", shown)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the log, turns off the CRM flag that some tests set, and then drops the database.
        standInLog.Dispose()
        clsUtilData.POSCRMFeature = False
        db.Dispose()
    End Sub
End Class
