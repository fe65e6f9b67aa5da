''' <summary>The ReserveTable_ calls and opening a bill from a reservation, through the public class.</summary>
Public Class ReserveCallTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    ''' <summary>
    ''' The manager is built from this instance's database, and every test in the class uses it.
    ''' </summary>
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' One message variable is shared by all calls in a test. Each call overwrites it.
    ''' </summary>
    Private resultText As String = ""

    <Fact>
    Public Sub AddNewRoundTimeTable_WritesATrimmedRoundWithTheNextID()
        ' Round 4 already exists, so the new round gets the next ID, 4 + 1 = 5.
        AddRound(4, "Lunch")
        Dim round As Data_ReserveTimeTableDetail = Nothing

        ' The surrounding spaces of "  Dinner " must be trimmed before the name is stored.
        Assert.True(manager.ReserveTable_AddNewRoundTimeTable("  Dinner ", At(18), At(21), round, resultText), resultText)

        Assert.Equal(5, round.TimeTableID)
        ' The round is stored under this shop's ProductLevelID, not deleted, with the start time
        ' as passed.
        Dim row As DataRow = db.Query("Select * From ReserveRoundTimeTable Where TimeTableID = 5 AND ProductLevelID = @p0", FrontDatabase.ShopID).Rows(0)
        Assert.Equal("Dinner", row("TimeTableName"))
        Assert.Equal(At(18), CDate(row("StartTime")))
        Assert.Equal(0, CInt(row("Deleted")))
    End Sub

    <Fact>
    Public Sub UpdateRoundTimeTable_RewritesNameAndTimes()
        AddRound(1, "Lunch")
        Dim round As Data_ReserveTimeTableDetail = Nothing

        ' Round 1 keeps its ID while its name and end time are replaced.
        Assert.True(manager.ReserveTable_UpdateRoundTimeTable(1, "Late lunch", At(12), At(15), round, resultText), resultText)

        Dim row As DataRow = db.Query("Select * From ReserveRoundTimeTable Where TimeTableID = 1").Rows(0)
        Assert.Equal("Late lunch", row("TimeTableName"))
        Assert.Equal(At(15), CDate(row("EndTime")))
    End Sub

    <Fact>
    Public Sub DeleteRoundTimeTable_MarksTheRoundDeleted()
        AddRound(1, "Lunch")

        ' Deleting only sets the Deleted flag; the row stays.
        Assert.True(manager.ReserveTable_DeleteRoundTimeTable(1, resultText), resultText)

        Assert.Equal(1, CInt(db.Query("Select Deleted From ReserveRoundTimeTable Where TimeTableID = 1").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ListCurrentReserveRoundTimeTable_LeavesOutDeletedRounds()
        AddRound(1, "Lunch")
        AddRound(2, "Dinner")
        ' Round 1 is flagged deleted directly in the table, so only Dinner should be listed.
        db.Execute("Update ReserveRoundTimeTable Set Deleted = 1 Where TimeTableID = 1")

        Dim rounds As List(Of Data_ReserveTimeTableDetail) = manager.ReserveTable_ListCurrentReserveRoundTimeTable()

        Assert.Equal("Dinner", Assert.Single(rounds).TimeTableName)
    End Sub

    <Fact>
    Public Sub AddNewReserveDetail_WritesAReservedRowForTheTableAndRound()
        ' Table 3 must exist, because the result's table name "T3" is read from it.
        db.AddTable(3)
        AddRound(1, "Lunch")
        Dim data As Data_ReserveDetail = Nothing

        ' This books four customers on table 3, in round 1 at 12:00 today.
        Assert.True(manager.ReserveTable_AddNewReserveDetail(Today, 1, At(12), 3, 0, "Malee", "Sukjai", "0811111111", 4, "window", data, resultText), resultText)

        Assert.Equal(1, data.ReserveID)
        Assert.Equal("T3", data.TableName)
        Assert.Equal("Lunch", data.ReserveTimeTableName)
        Dim row As DataRow = db.Query("Select * From ReserveDetail Where ReserveID = 1 AND ProductLevelID = @p0", FrontDatabase.ShopID).Rows(0)
        ' A new reservation is stored with status 3 and type 1, the same values AddReservation
        ' writes for the other tests.
        Assert.Equal(3, CInt(row("ReserveStatusID")))
        Assert.Equal(1, CInt(row("ReserveType")))
        Assert.Equal("0811111111", row("ReserveTelephone"))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("InsertStaffID")))
    End Sub

    <Fact>
    Public Sub GetReserveDetail_ReadsTheRowWithItsStaffAndLink()
        Dim reserveID As Integer = AddReservation(3, 12)
        ' This links the reservation to transaction 7, so the read should fill
        ' LinkToTransactionID.
        db.Execute("Insert Into ReserveLink(ReserveID, ProductLevelID, TransactionID, ComputerID) Values(@p0, @p1, 7, 1)", reserveID, FrontDatabase.ShopID)
        Dim data As Data_ReserveDetail = Nothing

        Assert.True(manager.ReserveTable_GetReserveDetail(reserveID, FrontDatabase.ShopID, data, resultText), resultText)

        Assert.Equal("Malee", data.ReserveFirstName)
        Assert.Equal(7, data.LinkToTransactionID)
        Assert.Equal("S1", data.InsertStaffCode)
    End Sub

    <Fact>
    Public Sub SearchReserveListByDate_ListsReservationsOfTheStatusInTimeOrder()
        Dim late As Integer = AddReservation(3, 19)
        Dim early As Integer = AddReservation(4, 12)
        Dim cancelled As Integer = AddReservation(5, 13)
        ' Status 4 is cancelled, as the cancel test shows. That reservation should drop out of the
        ' current list even though its 13:00 time falls between the other two.
        db.Execute("Update ReserveDetail Set ReserveStatusID = 4 Where ReserveID = @p0", cancelled)
        Dim list As List(Of Data_ReserveDetail) = Nothing

        Assert.True(manager.ReserveTable_SearchReserveListByDate(Data_ReserveDetail.ReserveViewStatus.CurrentReserve, Today, Today, -1, -1,
                                                                 Data_ReserveDetail.ReserveViewOrderBy.ReserveTime, list, resultText), resultText)

        ' Results are in reserve time order: 12:00 comes before 19:00.
        Assert.Equal({early, late}, list.Select(Function(r) r.ReserveID).ToArray())
    End Sub

    <Fact>
    Public Sub SearchReserveListByTableID_ListsOnlyThatTable()
        Dim onTable3 As Integer = AddReservation(3, 12)
        ' This reservation on table 4 must not appear in the table 3 search.
        AddReservation(4, 12)
        Dim list As List(Of Data_ReserveDetail) = Nothing

        Assert.True(manager.ReserveTable_SearchReserveListByTableID(Data_ReserveDetail.ReserveViewStatus.All, Today, 3,
                                                                    Data_ReserveDetail.ReserveViewOrderBy.ReserveTime, list, resultText), resultText)

        Assert.Equal(onTable3, Assert.Single(list).ReserveID)
    End Sub

    <Fact>
    Public Sub UpdateReserveDetail_ByIDs_RewritesTheStoredReservation()
        Dim reserveID As Integer = AddReservation(3, 12)
        db.AddTable(4)
        Dim data As Data_ReserveDetail = Nothing

        ' The reservation is moved to table 4 at 13:00 for six customers. The returned data gives
        ' that table's name.
        Assert.True(manager.ReserveTable_UpdateReserveDetail(reserveID, FrontDatabase.ShopID, Today, 1, At(13), 4, 0, "Malee", "Dee", "0822222222", 6, "", data, resultText), resultText)

        Dim row As DataRow = db.Query("Select * From ReserveDetail Where ReserveID = @p0", reserveID).Rows(0)
        Assert.Equal(4, CInt(row("TableID")))
        Assert.Equal(6, CInt(row("NoOfCustomer")))
        Assert.Equal("Dee", row("ReserveLastName"))
        Assert.Equal("T4", data.TableName)
        ' The update rewrites the row in place and does not add a second reservation.
        Assert.Equal(1, db.Query("Select * From ReserveDetail").Rows.Count)
    End Sub

    <Fact>
    Public Sub UpdateReserveDetail_ByData_UpdatesTheReservationItHolds()
        Dim reserveID As Integer = AddReservation(3, 12)
        Dim data As Data_ReserveDetail = Nothing
        Assert.True(manager.ReserveTable_GetReserveDetail(reserveID, FrontDatabase.ShopID, data, resultText), resultText)

        ' The data loaded above identifies which row to rewrite.
        Assert.True(manager.ReserveTable_UpdateReserveDetail(Today, 1, At(12), 3, 0, "Mana", "Sukjai", "0811111111", 2, "birthday", data, resultText), resultText)

        Dim row As DataRow = db.Query("Select * From ReserveDetail Where ReserveID = @p0", reserveID).Rows(0)
        Assert.Equal("Mana", row("ReserveFirstName"))
        Assert.Equal("birthday", row("ReserveNote"))
    End Sub

    <Fact>
    Public Sub ConfirmReserve_SetsConfirmedOnlyWhenTheUserSaysYes()
        Dim data As Data_ReserveDetail = Reservation(AddReservation(3, 12))

        ' Answering No returns False, leaves resultText empty and keeps status 3.
        Assert.False(Answering(Function() manager.ReserveTable_ConfirmReserve(data, resultText), Press("frmPOSConfirm", "btnNo")))
        Assert.Equal("", resultText)
        Assert.Equal(3, Status(data.ReserveID))

        Assert.True(Answering(Function() manager.ReserveTable_ConfirmReserve(data, resultText), Press("frmPOSConfirm", "btnYes")), resultText)
        ' Answering Yes sets status 10.
        Assert.Equal(10, Status(data.ReserveID))
    End Sub

    <Fact>
    Public Sub CancelReserve_WritesTheReasonAndCancelStaff()
        Dim data As Data_ReserveDetail = Reservation(AddReservation(3, 12))

        ' After the confirm, only a reason is typed in frmPOSAuthorize. The cancel staff recorded
        ' is the logged-in staff.
        Assert.True(Answering(Function() manager.ReserveTable_CancelReserve(data, resultText), Press("frmPOSConfirm", "btnYes"),
                              Answer("frmPOSAuthorize", Sub(f)
                                                        Control(Of TextBox)(f, "txtReason").Text = "no show"
                                                        Control(Of Button)(f, "btnOK").PerformClick()
                                                    End Sub)), resultText)

        Dim row As DataRow = db.Query("Select * From ReserveDetail Where ReserveID = @p0", data.ReserveID).Rows(0)
        Assert.Equal(4, CInt(row("ReserveStatusID")))
        Assert.Equal("no show", row("CancelNote"))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("CancelStaffID")))
        ' The passed-in data is updated along with the row.
        Assert.Equal(Data_ReserveDetail.ReserveDetailStatus.Cancel, CType(data.ReserveStatus, Data_ReserveDetail.ReserveDetailStatus))
    End Sub

    <Fact>
    Public Sub CancelReserve_WithoutAReasonKeepsTheReservation()
        Dim data As Data_ReserveDetail = Reservation(AddReservation(3, 12))

        ' OK with an empty reason refuses the cancel, so the status stays 3.
        Assert.False(Answering(Function() manager.ReserveTable_CancelReserve(data, resultText), Press("frmPOSConfirm", "btnYes"), Press("frmPOSAuthorize", "btnOK")))

        Assert.Equal("กรุณาใส่เหตุผลในการยกเลิกการจองก่อน", resultText)
        Assert.Equal(3, Status(data.ReserveID))
    End Sub

    <Fact>
    Public Sub OpenNewTransactionFromReserveTable_OpensALinkedBillOnTheTableOnce()
        Dim reserveID As Integer = AddReservation(3, 12)
        Dim transID, comID, again, againCom As Integer
        Dim tableState As TableStatus

        ' This opens a bill on table 3 for four customers. The new bill's ID and computer come
        ' back through the ByRef arguments.
        Assert.True(manager.OpenNewTransactionFromReserveTable(reserveID, FrontDatabase.ShopID, 3, 4, 1, transID, comID, tableState, resultText), resultText)

        Dim bill As DataRow = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", transID, comID).Rows(0)
        ' The bill name is the first and last names joined with two spaces.
        Assert.Equal("Malee  Sukjai", bill("TransactionName"))
        Assert.Equal(4, CInt(bill("NoCustomer")))
        Assert.Equal(FrontDatabase.StaffID, CInt(bill("ReserveStaffID")))
        ' Opening the bill sets the reservation to status 1 and writes its link. It also puts the
        ' bill on table 3 and marks the table as not free.
        Assert.Equal(1, Status(reserveID))
        Assert.Equal(1, db.Query("Select * From ReserveLink Where ReserveID = @p0 AND TransactionID = @p1 AND ComputerID = @p2", reserveID, transID, comID).Rows.Count)
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TransactionID = @p0 AND TableNo = 3", transID).Rows.Count)
        Assert.NotEqual(0, CInt(db.Query("Select Status From TableNo Where TableID = 3").Rows(0)(0)))

        ' A second call finds the linked bill, returns the same ID and opens no new bill.
        Assert.True(manager.OpenNewTransactionFromReserveTable(reserveID, FrontDatabase.ShopID, 3, 4, 1, again, againCom, tableState, resultText), resultText)
        Assert.Equal(transID, again)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub OpenNewTransactionFromReserveTable_OpensTheBillAlreadyLinkedToTheReservation()
        Dim reserveID As Integer = AddReservation(3, 12)
        ' Bill 9 already exists with other values and is linked to the reservation before the
        ' call.
        db.Execute("Insert Into OrderTransactionFront(TransactionID, ComputerID, TransactionName, NoCustomer, OpenStaffID, TransactionStatusID) Values(9, @p0, 'Booked', 2, 0, 1)", FrontDatabase.ComputerID)
        db.Execute("Insert Into ReserveLink(ReserveID, ProductLevelID, TransactionID, ComputerID) Values(@p0, @p1, 9, @p2)", reserveID, FrontDatabase.ShopID, FrontDatabase.ComputerID)
        Dim transID, comID As Integer
        Dim tableState As TableStatus

        Assert.True(manager.OpenNewTransactionFromReserveTable(reserveID, FrontDatabase.ShopID, 3, 6, 1, transID, comID, tableState, resultText), resultText)

        Assert.Equal({9, FrontDatabase.ComputerID}, {transID, comID})
        Dim bill As DataRow = Assert.Single(db.Query("Select * From OrderTransactionFront").Rows.Cast(Of DataRow)())
        ' The linked bill is reused and rewritten: reservation name, the new count of 6, the
        ' current staff and table 3.
        Assert.Equal({"Malee  Sukjai", "6", FrontDatabase.StaffID.ToString(), "3"}, {bill("TransactionName").ToString(), bill("NoCustomer").ToString(), bill("OpenStaffID").ToString(), bill("TableID").ToString()})
        Assert.Equal(1, Status(reserveID))
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TransactionID = 9 AND TableNo = 3").Rows.Count)
    End Sub

    <Fact>
    Public Sub OpenNewTransactionFromReserveTable_RefusesACancelledReservation()
        Dim reserveID As Integer = AddReservation(3, 12)
        ' Status 4 marks the reservation cancelled before the bill is opened.
        db.Execute("Update ReserveDetail Set ReserveStatusID = 4 Where ReserveID = @p0", reserveID)
        Dim transID, comID As Integer
        Dim tableState As TableStatus

        Assert.False(manager.OpenNewTransactionFromReserveTable(reserveID, FrontDatabase.ShopID, 3, 4, 1, transID, comID, tableState, resultText))

        Assert.Equal("Reserve is already cancel.", resultText)
        ' The refusal writes neither a bill nor a link.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Assert.Equal(0, db.Query("Select * From ReserveLink").Rows.Count)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Shared Function At(ByVal hour As Integer) As Date
        ' This gives today's midnight plus the hour, so At(12) is noon today.
        Return Today.AddHours(hour)
    End Function

    Private Sub AddRound(ByVal id As Integer, ByVal name As String)
        ' Every round runs from 11:00 to 14:00 today for this shop and is not deleted.
        db.Execute("Insert Into ReserveRoundTimeTable(TimeTableID, ProductLevelID, TimeTableName, StartTime, EndTime, Deleted) Values(@p0, @p1, @p2, @p3, @p4, 0)",
                   id, FrontDatabase.ShopID, name, At(11), At(14))
    End Sub

    ''' <summary>A reservation of today for the table at the hour, made by the test staff in round 1.</summary>
    Private Function AddReservation(ByVal tableID As Integer, ByVal hour As Integer) As Integer
        ' The table and round 1 are created only when missing, so repeated calls in one test share
        ' them.
        If db.Query("Select * From TableNo Where TableID = @p0", tableID).Rows.Count = 0 Then db.AddTable(tableID)
        If db.Query("Select * From ReserveRoundTimeTable Where TimeTableID = 1").Rows.Count = 0 Then AddRound(1, "Lunch")
        ' The next ID is the highest ReserveID plus 1, or 1 on an empty table through IfNull.
        Dim reserveID As Integer = CInt(db.Query("Select IfNull(Max(ReserveID), 0) + 1 From ReserveDetail").Rows(0)(0))
        db.Execute("Insert Into ReserveDetail(ReserveID, ProductLevelID, ReserveDate, TimeTableID, ReserveTime, ReserveFirstName, ReserveLastName, ReserveMemberID, " &
                   "ReserveStatusID, ReserveType, ReserveNote, NoOfCustomer, TableID, ReserveTelephone, InsertDate, InsertStaffID, UpdateDate, UpdateStaffID) " &
                   "Values(@p0, @p1, @p2, 1, @p3, 'Malee', 'Sukjai', 0, 3, 1, '', 4, @p4, '0811111111', Now(), @p5, Now(), @p5)",
                   reserveID, FrontDatabase.ShopID, Today, At(hour), tableID, FrontDatabase.StaffID)
        Return reserveID
    End Function

    Private Function Reservation(ByVal reserveID As Integer) As Data_ReserveDetail
        Dim data As Data_ReserveDetail = Nothing
        ' The reservation is read through the manager, and the read must succeed, so callers get
        ' the manager's own view of the row.
        Assert.True(manager.ReserveTable_GetReserveDetail(reserveID, FrontDatabase.ShopID, data, resultText), resultText)
        Return data
    End Function

    Private Function Status(ByVal reserveID As Integer) As Integer
        Return CInt(db.Query("Select ReserveStatusID From ReserveDetail Where ReserveID = @p0", reserveID).Rows(0)(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose releases this instance's database after each test.
        db.Dispose()
    End Sub
End Class
