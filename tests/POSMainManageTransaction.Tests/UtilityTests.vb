''' <summary>Front utilities through the public class: unapproved stock counts, the minimum stock list, staff log in/out.</summary>
Public Class UtilityTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh database for each test, released in Dispose.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    Public Sub New()
        ' A shared static, reset in Dispose so the inventory ID does not reach other tests.
        clsUtilData.POSInvID = 7
        ' Rice is below its minimum (3 < 5); sugar is above it.
        db.Execute("Insert Into Materials(MaterialID, MaterialCode, MaterialName, UnitName, MinimumStock, MinimumSaleStock) Values(1, 'M01', 'Rice', 'kg', 5, 2), (2, 'M02', 'Sugar', 'kg', 1, 1)")
        ' Inventory 7 holds 10 - 7 = 3 of rice, below its minimum of 5, and 4 of sugar, above its
        ' minimum of 1. The 100 rice belongs to inventory 8 and must not count.
        db.Execute("Insert Into StockCard(InventoryID, MaterialID, StockDate, Amount) Values(7, 1, CurDate() - Interval 1 Day, 10), (7, 1, CurDate(), -7), (7, 2, CurDate(), 4), (8, 1, CurDate(), 100)")
    End Sub

    <Fact>
    Public Sub Inv_NumberOfNotApproveStockcountDocument_CountsTheUnapprovedStockCountsOfTheInventory()
        ' Five documents across several types, statuses and product levels, one of them on level
        ' 8. The count for inventory 7 must come to 2.
        db.Execute("Insert Into Document(DocumentID, ShopID, DocumentTypeID, DocumentStatus, ProductLevelID) Values(1, 1, 24, 1, 7), (2, 1, 7, 1, 7), (3, 1, 30, 2, 7), (4, 1, 24, 1, 8), (5, 1, 1, 1, 7)")

        Assert.Equal(2, db.NewManager().Inv_NumberOfNotApproveStockcountDocument())
    End Sub

    <Fact>
    Public Sub MaterialMinimumStock_DisplayMinimumStock_ShowsTheMaterialsBelowTheirMinimum()
        Dim shown As New List(Of String)
        ' Answering runs the call and, when the named form opens, lets the handler read it and
        ' then close it with cmdClose so the call can return.
        Answering(Sub() db.NewManager().MaterialMinimumStock_DisplayMinimumStock(),
                  Answer("frmListMaterialMinimumStock", Sub(f)
                                                            For Each item As ListViewItem In Control(Of ListView)(f, "lvwDisplayMaterialAmount").Items
                                                                ' Sub-items 1 to 5 hold code, name, minimum, current
                                                                ' stock and unit, with the two numbers trimmed by
                                                                ' "0.##".
                                                                shown.Add(item.SubItems(1).Text & "|" & item.SubItems(2).Text & "|" & CDec(item.SubItems(3).Text).ToString("0.##") & "|" & CDec(item.SubItems(4).Text).ToString("0.##") & "|" & item.SubItems(5).Text)
                                                            Next
                                                            Control(Of Button)(f, "cmdClose").PerformClick()
                                                        End Sub))

        ' Only rice is listed: minimum 5 and stock 3 from inventory 7.
        Assert.Equal({"M01|Rice|5|3|kg"}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub MaterialMinimumStock_AtStart_ExitProgramAsksTheCallerToExit()
        Dim exitProgram As Boolean = False
        ' Pressing the exit button on the start-up list sets the ByRef flag.
        Answering(Sub() db.NewManager().MaterialMinimumStock_CheckAndDisplayMinimumStockWhenStartProgram(exitProgram),
                  Press("frmListMaterialMinimumStock", "xcmdExitProgram"))

        Assert.True(exitProgram)
    End Sub

    <Fact>
    Public Sub MaterialMinimumStock_EmptyList_SkipsTheFormAtStartButShowsItOnDemand()
        ' With every minimum at 0, no material is below its minimum.
        db.Execute("Update Materials Set MinimumStock = 0")
        ' Starts as True to prove that the call writes False.
        Dim exitProgram As Boolean = True
        ' At start-up, an empty list shows no form.
        Assert.False(Shows("frmListMaterialMinimumStock", Sub() db.NewManager().MaterialMinimumStock_CheckAndDisplayMinimumStockWhenStartProgram(exitProgram)))
        Assert.False(exitProgram)

        ' Starts at -1 to prove that the handler ran.
        Dim rows As Integer = -1
        Answering(Sub() db.NewManager().MaterialMinimumStock_DisplayMinimumStock(),
                  Answer("frmListMaterialMinimumStock", Sub(f)
                                                            rows = Control(Of ListView)(f, "lvwDisplayMaterialAmount").Items.Count
                                                            Control(Of Button)(f, "cmdClose").PerformClick()
                                                        End Sub))
        ' On demand, the form is shown even with no rows.
        Assert.Equal(0, rows)
    End Sub

    <Fact>
    Public Sub StaffLogInOut_LogInWritesARowAndLogOutClosesIt()
        Dim manager = db.NewManager()
        Dim computerName As String = Nothing
        Dim logInTime As Date

        ' Staff 2 logs in on this computer and then logs out.
        Assert.True(manager.StaffLogInOut_CheckAndInsertStaffLogIn(2, computerName, logInTime))
        Assert.True(manager.StaffLogInOut_UpdateStaffLogForLogOut(2))

        Dim row As DataRow = db.Query("Select * From StaffLogInOutTime Where StaffID = 2").Rows(0)
        Assert.Equal(FrontDatabase.ComputerID, CInt(row("ComputerID")))
        Assert.Equal(1, CInt(row("ProgramTypeID")))
        ' The sale date recorded is the front's current date.
        Assert.Equal(clsUtilData.POSCurrentDate, CDate(row("SaleDate")))
        Assert.False(IsDBNull(row("LogInTime")))
        Assert.False(IsDBNull(row("LogOutTime")))
    End Sub

    <Fact>
    Public Sub StaffLogInOut_RefusesAStaffLoggedInOnAnotherComputer_AndLogOutOfAStaffNotLoggedInChangesNothing()
        ' Staff 2 is already logged in on computer 2, with no log-out.
        db.Execute("Insert Into StaffLogInOutTime(StaffID, ComputerID, SaleDate, LogInTime, ProgramTypeID) Values(2, 2, CurDate(), '2024-01-02 08:30:00', 1)")
        Dim manager = db.NewManager()
        Dim computerName As String = Nothing
        Dim logInTime As Date

        ' Refused. The ByRef arguments name the other computer and give its log-in time.
        Assert.False(manager.StaffLogInOut_CheckAndInsertStaffLogIn(2, computerName, logInTime))
        Assert.Equal("POS 2", computerName)
        Assert.Equal(#1/2/2024 8:30:00 AM#, logInTime)

        ' Log-out on this computer still reports success, but computer 2's row is left unchanged.
        Assert.True(manager.StaffLogInOut_UpdateStaffLogForLogOut(2))
        Assert.Equal(1, db.Query("Select * From StaffLogInOutTime").Rows.Count)
        Assert.True(IsDBNull(db.Query("Select LogOutTime From StaffLogInOutTime").Rows(0)(0)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Resets the static set in the constructor.
        clsUtilData.POSInvID = 0
        db.Dispose()
    End Sub
End Class
