''' <summary>ReserveTable: the reservation list and its detail, legend, round-time-table and search-table dialogs.</summary>
Public Class ReserveDialogTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own
    ''' FrontDatabase, which the constructor sets up and Dispose releases.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    ''' <summary>
    ''' Gives each test a shop that may take reservations, one table and one time round. The feature
    ''' flag is written before LoadFrontState so that the reloaded state sees it, and the last test
    ''' reverses exactly these two steps to get the refusal.
    ''' </summary>
    Public Sub New()
        db.Execute("Update ProductLevel Set HasReserveFeature = 1 Where ProductLevelID = @p0", FrontDatabase.ShopID)
        db.LoadFrontState()
        ' Table 5 is the one the tests expect to find as T5 in zone Hall, both when its name is
        ' typed and when it is picked through the search dialog.
        db.AddTable(5)
        ' Round 1 runs from 00:00 to 23:59. That is why a reservation made at any hour today is
        ' expected to land in TimeTableID 1, and why the round list shows exactly one row ending
        ' in #1.
        db.Execute("Insert Into ReserveRoundTimeTable(TimeTableID, ProductLevelID, TimeTableName, StartTime, EndTime, Deleted) Values(1, @p0, 'All day', '2000-01-01 00:00:00', '2000-01-01 23:59:00', 0)", FrontDatabase.ShopID)
    End Sub

    ''' <summary>
    ''' Scripted path: Add on the list opens the detail form, the filled form is submitted, and the
    ''' list comes back showing the new reservation before it is closed. ReserveTable is expected to
    ''' return True and set isUpdate.
    ''' </summary>
    <Fact>
    Public Sub ReserveTable_AddsAReservationThroughTheDetailDialog()
        Dim isUpdate As Boolean
        Dim resultText As String = ""
        Dim listed As String = ""

        ' resultText is passed as the assertion message, so a False result shows the text
        ' ReserveTable set.
        Assert.True(Answering(Function() db.NewManager().ReserveTable(isUpdate, resultText),
                              Press("frmDisplayReserveList", "xcmdAddNewReserve"),
                              Answer("frmReserveDetail", Sub(f)
                                                             Control(Of TextBox)(f, "txtCustomerFirstName").Text = "Malee"
                                                             Control(Of TextBox)(f, "txtCustomerLastName").Text = "Suk"
                                                             Control(Of TextBox)(f, "txtReserveTelephone").Text = "0812345678"
                                                             Control(Of TextBox)(f, "txtNoCustomer").Text = "3"
                                                             ' Only the table name is typed; the saved row is
                                                             ' expected to carry TableID 5, resolved from that
                                                             ' name.
                                                             Control(Of TextBox)(f, "txtTableName").Text = "T5"
                                                             Control(Of TextBox)(f, "txtReserveNote").Text = "Window"
                                                             Control(Of Button)(f, "xcmdSubmitReserve").PerformClick()
                                                         End Sub),
                              Answer("frmDisplayReserveList", Sub(f)
                                                                  ' Column 3 of the first list row is expected to hold
                                                                  ' the first and last name joined by a space.
                                                                  listed = Control(Of ListView)(f, "lvwDisplayReserveList").Items(0).SubItems(3).Text
                                                                  Control(Of Button)(f, "xcmdClose").PerformClick()
                                                              End Sub)), resultText)

        Assert.True(isUpdate)
        Assert.Equal("Malee Suk", listed)
        Dim row As DataRow = db.Query("Select * From ReserveDetail").Rows(0)
        ' Expected values: ReserveID 1 for the first reservation, the shop's level, status 3 (the
        ' same status AddReservation inserts), type 1, table 5 from T5, 3 guests from
        ' txtNoCustomer, round 1 from the all-day round, and member 0 because no member was
        ' chosen.
        Assert.Equal({1, FrontDatabase.ShopID, 3, 1, 5, 3, 1, 0}, {CInt(row("ReserveID")), CInt(row("ProductLevelID")), CInt(row("ReserveStatusID")), CInt(row("ReserveType")), CInt(row("TableID")), CInt(row("NoOfCustomer")), CInt(row("TimeTableID")), CInt(row("ReserveMemberID"))})
        Assert.Equal({"Malee", "Suk", "0812345678", "Window"}, {row("ReserveFirstName"), row("ReserveLastName"), row("ReserveTelephone"), row("ReserveNote")})
        Assert.Equal(Date.Today, CDate(row("ReserveDate")))
        ' InsertStaffID is the staff the front state was loaded with.
        Assert.Equal(FrontDatabase.StaffID, CInt(row("InsertStaffID")))
    End Sub

    ''' <summary>
    ''' Both refusals happen inside one detail form: first a submit without a customer name, then a
    ''' submit as member M9, whose expiration was yesterday. Cancel then leaves the form, and
    ''' nothing is stored.
    ''' </summary>
    <Fact>
    Public Sub ReserveTable_RefusesAReservationWithoutANameOrForAnExpiredMember()
        ' The expiration is set to yesterday relative to the machine date, so the member counts as
        ' expired whatever day the test runs.
        db.Execute("Insert Into Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberExpiration) Values(9, 'M9', 'Ton', 'Kla', @p0)", Date.Today.AddDays(-1))
        Dim isUpdate As Boolean
        Dim resultText As String = ""
        Dim messages As New List(Of String)

        ' The two ReadMessage entries take the message boxes raised by the two submits, in that
        ' order. The asserted list therefore pairs its first text with the missing name and its
        ' second with the expired member.
        Answering(Function() db.NewManager().ReserveTable(isUpdate, resultText),
                  Press("frmDisplayReserveList", "xcmdAddNewReserve"),
                  Answer("frmReserveDetail", Sub(f)
                                                 Control(Of TextBox)(f, "txtReserveTelephone").Text = "0812345678"
                                                 Control(Of TextBox)(f, "txtTableName").Text = "T5"
                                                 Control(Of Button)(f, "xcmdSubmitReserve").PerformClick()
                                                 ' Switching to member mode after the first refusal
                                                 ' relies on the form staying open and editable after
                                                 ' a refused submit.
                                                 Control(Of RadioButton)(f, "optMember").Checked = True
                                                 Control(Of TextBox)(f, "txtMemberCode").Text = "M9"
                                                 Control(Of Button)(f, "xcmdSubmitReserve").PerformClick()
                                                 Control(Of Button)(f, "xcmdCancel").PerformClick()
                                             End Sub),
                  ReadMessage(messages),
                  ReadMessage(messages),
                  Press("frmDisplayReserveList", "xcmdClose"))

        Assert.Equal({"กรุณาใส่ชื่อลูกค้าที่ทำการจองก่อน", "สมาชิกคนนี้หมดอายุแล้ว กรุณาติดต่อเจ้าหน้าที่ก่อน"}, messages)
        ' An empty ReserveDetail proves that neither refused submit saved anything.
        Assert.Equal(0, db.Query("Select * From ReserveDetail").Rows.Count)
    End Sub

    ''' <summary>
    ''' The first cancel attempt is confirmed but gives an empty reason, so it is refused with a
    ''' message and the list still shows the reservation unchanged. The second attempt gives a
    ''' reason and cancels it.
    ''' </summary>
    <Fact>
    Public Sub ReserveTable_CancelsAReservationOnlyWithAReason()
        ' Reservation 1 starts in status 3, at table 5, for today.
        AddReservation(1, "Anan")
        Dim isUpdate As Boolean
        Dim resultText As String = ""
        Dim messages As New List(Of String)
        Dim icons As New List(Of Integer)

        Assert.True(Answering(Function() db.NewManager().ReserveTable(isUpdate, resultText),
                              Answer("frmDisplayReserveList", Sub(f)
                                                                  Control(Of Button)(f, "xcmdViewReserve").PerformClick()
                                                                  ' A row must be selected for Cancel to act on
                                                                  ' reservation 1.
                                                                  Control(Of ListView)(f, "lvwDisplayReserveList").Items(0).Selected = True
                                                                  Control(Of Button)(f, "xcmdCancelReserve").PerformClick()
                                                              End Sub),
                              Press("frmPOSConfirm", "btnYes"),
                              Press("frmPOSAuthorize", "btnOK"),
                              ReadMessage(messages),
                              Answer("frmDisplayReserveList", Sub(f)
                                                                  ' This image index is read after the refused
                                                                  ' attempt; 0 shows that the status did not change.
                                                                  icons.Add(Control(Of ListView)(f, "lvwDisplayReserveList").Items(0).ImageIndex)
                                                                  Control(Of Button)(f, "xcmdCancelReserve").PerformClick()
                                                              End Sub),
                              Press("frmPOSConfirm", "btnYes"),
                              Answer("frmPOSAuthorize", Sub(f)
                                                            Control(Of TextBox)(f, "txtReason").Text = "Customer called"
                                                            Control(Of Button)(f, "btnOK").PerformClick()
                                                        End Sub),
                              Answer("frmDisplayReserveList", Sub(f)
                                                                  icons.Add(Control(Of ListView)(f, "lvwDisplayReserveList").Items(0).ImageIndex)
                                                                  Control(Of Button)(f, "xcmdClose").PerformClick()
                                                              End Sub)), resultText)

        Assert.Equal({"กรุณาใส่เหตุผลในการยกเลิกการจองก่อน"}, messages)
        ' The icon is 0 before the cancel and 2 after it, the same image indexes the legend dialog
        ' lists for its states.
        Assert.Equal({0, 2}, icons.ToArray())
        Assert.True(isUpdate)
        Dim row As DataRow = db.Query("Select * From ReserveDetail Where ReserveID = 1").Rows(0)
        ' A successful cancel writes status 4 together with the typed reason, the cancelling staff
        ' and a cancel date.
        Assert.Equal(4, CInt(row("ReserveStatusID")))
        Assert.Equal("Customer called", row("CancelNote"))
        Assert.Equal(FrontDatabase.StaffID, CInt(row("CancelStaffID")))
        Assert.False(IsDBNull(row("CancelDate")))
    End Sub

    ''' <summary>
    ''' Three side dialogs are opened from the list and the detail form. The detail form is finally
    ''' cancelled, so only reads and the table pick happen and ReserveDetail stays empty.
    ''' </summary>
    <Fact>
    Public Sub ReserveTable_OpensTheLegendRoundTimeTableAndSearchTableDialogs()
        Dim isUpdate As Boolean
        Dim resultText As String = ""
        Dim legend, rounds As New List(Of String)
        Dim zoneTables As New List(Of String)
        Dim chosenTable As String = ""

        Assert.True(Answering(Function() db.NewManager().ReserveTable(isUpdate, resultText),
                              Press("frmDisplayReserveList", "xcmdReserveLegend"),
                              Answer("frmReserveLegend", Sub(f)
                                                             For Each item As ListViewItem In Control(Of ListView)(f, "lvwDisplayReserveStatus").Items
                                                                 legend.Add(item.ImageIndex & ":" & item.SubItems(1).Text)
                                                             Next
                                                             Control(Of Button)(f, "xcmdCancel").PerformClick()
                                                         End Sub),
                              Press("frmDisplayReserveList", "xcmdDisplayReserveRoundTimeTable"),
                              Answer("frmSetReserveRoundTimeTable", Sub(f)
                                                                        For Each item As ListViewItem In Control(Of ListView)(f, "lvwDisplayTimeTable").Items
                                                                            ' Columns 1 to 3 give the name, start and end, and
                                                                            ' column 8 is expected to show 1, the TimeTableID
                                                                            ' inserted by the constructor.
                                                                            rounds.Add(item.SubItems(1).Text & " " & item.SubItems(2).Text & "-" & item.SubItems(3).Text & " #" & item.SubItems(8).Text)
                                                                        Next
                                                                        Control(Of Button)(f, "xcmdClose").PerformClick()
                                                                    End Sub),
                              Press("frmDisplayReserveList", "xcmdAddNewReserve"),
                              Press("frmReserveDetail", "xcmdSearchTableName"),
                              Answer("frmSearchTable", Sub(f)
                                                           ' Zone index 2 is expected to list only table T5 in
                                                           ' Hall; the first listed table is then picked.
                                                           Control(Of ComboBox)(f, "cboTableZone").SelectedIndex = 2
                                                           Dim lvw As ListView = Control(Of ListView)(f, "lvwTableName")
                                                           For Each item As ListViewItem In lvw.Items
                                                               zoneTables.Add(item.SubItems(1).Text & "/" & item.SubItems(2).Text)
                                                           Next
                                                           lvw.Items(0).Selected = True
                                                           ' OK copies the picked table's name into
                                                           ' txtTableName of the detail form, which is checked
                                                           ' through chosenTable.
                                                           Control(Of Button)(f, "xcmdOk").PerformClick()
                                                       End Sub),
                              Answer("frmReserveDetail", Sub(f)
                                                             chosenTable = Control(Of TextBox)(f, "txtTableName").Text
                                                             Control(Of Button)(f, "xcmdCancel").PerformClick()
                                                         End Sub),
                              Press("frmDisplayReserveList", "xcmdClose")), resultText)

        ' Legend rows come in image order 0, 3, 1, 2, 4, each shown as its index and its text.
        Assert.Equal({"0:จอง", "3:มีการเปิดโต๊ะแล้ว", "1:ยืนยันการจอง", "2:ยกเลิกการจอง", "4:จองแต่ลูกค้าไม่มา"}, legend.ToArray())
        Assert.Single(rounds)
        Assert.StartsWith("All day ", rounds(0))
        Assert.EndsWith(" #1", rounds(0))
        Assert.Equal({"Hall/T5"}, zoneTables.ToArray())
        Assert.Equal("T5", chosenTable)
        Assert.Equal(0, db.Query("Select * From ReserveDetail").Rows.Count)
    End Sub

    ''' <summary>
    ''' With the feature off no dialog opens, so ReserveTable is called directly and must return
    ''' False with the English text in resultText.
    ''' </summary>
    <Fact>
    Public Sub ReserveTable_RefusesAShopWithoutTheReserveFeature()
        ' There is no Where clause, so every ProductLevel row loses the feature before the state
        ' is reloaded.
        db.Execute("Update ProductLevel Set HasReserveFeature = 0")
        db.LoadFrontState()
        Dim isUpdate As Boolean
        Dim resultText As String = ""

        Assert.False(db.NewManager().ReserveTable(isUpdate, resultText))
        Assert.Equal("This shop does not has Reserve Feature.", resultText)
    End Sub

    '---- helpers ----------------------------------------------------------------------------

    Private Sub AddReservation(ByVal reserveID As Integer, ByVal firstName As String)
        ' Inserts a reservation dated by the database's CurDate() and Now(): round 1, status 3,
        ' type 1, 2 guests at table 5, inserted and updated by the test staff, and CancelStaffID
        ' 0. @p3 fills both staff columns.
        db.Execute("Insert Into ReserveDetail(ReserveID, ProductLevelID, ReserveDate, TimeTableID, ReserveTime, ReserveFirstName, ReserveLastName, ReserveMemberID, ReserveStatusID, ReserveType, ReserveNote, NoOfCustomer, TableID, ReserveTelephone, InsertDate, InsertStaffID, UpdateDate, UpdateStaffID, CancelStaffID) " &
                   "Values(@p0, @p1, CurDate(), 1, Now(), @p2, '', 0, 3, 1, '', 2, 5, '', Now(), @p3, Now(), @p3, 0)", reserveID, FrontDatabase.ShopID, firstName, FrontDatabase.StaffID)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases the database made for this test instance.
        db.Dispose()
    End Sub
End Class
