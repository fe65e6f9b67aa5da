''' <summary>Accessing, leaving, listing, reading and closing tables through the public class.</summary>
Public Class TableAccessTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' Shared by all calls in a test; each manager call overwrites it, and asserts pass it as their
    ''' failure message.
    ''' </summary>
    Private resultText As String = ""

    <Fact>
    Public Sub SelectTableToAccess_ClaimsAnOpenTableForThisComputer()
        OpenTable(2)
        ' OpenTable leaves the table held by this computer, so the hold is cleared first to make
        ' the claim observable.
        db.Execute("Update TableNo Set CurrentAccessComputer = 0 Where TableID = 2")

        Assert.True(manager.SelectTableToAccess(2, resultText), resultText)

        Assert.Equal(FrontDatabase.ComputerID, AccessComputer(2))
    End Sub

    <Fact>
    Public Sub SelectTableToAccess_RefusesATableInUseOnAnotherComputer()
        OpenTable(2)
        ' Another computer, ID 2, holds the table.
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 2")

        Assert.False(manager.SelectTableToAccess(2, resultText))

        ' The refusal names the holding computer, and the hold stays with computer 2.
        Assert.Contains("POS 2", resultText)
        Assert.Equal(2, AccessComputer(2))
    End Sub

    <Fact>
    Public Sub SelectTableToAccess_RefusesAnAvailableTable()
        ' AddTable leaves a table at status 0 with no holder.
        db.AddTable(1)

        Assert.False(manager.SelectTableToAccess(1, resultText))

        Assert.Equal("โต๊ะตัวนี้ไม่มีมีคนนั่งหรือจ่ายเงินแล้วจึงไม่สามารถให้เลือกโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น", resultText)
        Assert.Equal(0, AccessComputer(1))
    End Sub

    <Fact>
    Public Sub SelectTableToAccess_ClosesAnInUseTableThatHasNoBill()
        db.AddTable(3)
        ' Status 1 with no bill behind it: the table is marked in use but has nothing to load.
        db.Execute("Update TableNo Set Status = 1 Where TableID = 3")
        Dim shown As New List(Of String)

        ' Answering captures the message the manager shows; the call returns False, and Single()
        ' checks that exactly one message was shown.
        Assert.False(Answering(Function() manager.SelectTableToAccess(3, resultText),
                               ReadMessage(shown)))

        Assert.StartsWith("ไม่พบรายการของโต๊ะที่เลือก", shown.Single())
        ' The manager frees the orphaned table by setting it back to status 0.
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo Where TableID = 3").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub LeaveTableAfterAccess_ReleasesTheTableOfAnUnpaidBill()
        OpenTable(2)
        Dim detail As New Data_TransactionDetail
        ' This overload is given the table ID, not the transaction ID.
        Assert.True(manager.RefreshTransactionDetail(2, detail, resultText), resultText)

        Assert.True(manager.LeaveTableAfterAccess(detail, resultText), resultText)

        Assert.Equal(0, AccessComputer(2))
        ' Leaving an unpaid bill drops only the hold; the table stays at status 1.
        Assert.Equal(1, CInt(db.Query("Select Status From TableNo Where TableID = 2").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub LeaveTableAfterAccess_ServesClosedTheTableOfAPaidBillAndTransfersIt()
        Dim transID As Integer = OpenTable(2)
        ' The bill is marked paid (status 2) before it is read, so the detail carries that status.
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2 Where TransactionID = @p0", transID)
        Dim paid As Data_TransactionDetail = Detail(2)
        paid.IsPaymentComplete = True

        Assert.True(manager.LeaveTableAfterAccess(paid, resultText), resultText)

        Dim table As DataRow = db.Query("Select Status, CurrentAccessComputer From TableNo Where TableID = 2").Rows(0)
        ' Leaving a paid table sets status 3, paid but not cleared, and drops the hold.
        Assert.Equal(3, CInt(table("Status")))
        Assert.Equal(0, CInt(table("CurrentAccessComputer")))
        ' The table's order link is kept with HistoryTrack 99 rather than deleted.
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TableNo = 2 AND HistoryTrack = 99").Rows.Count)
        ' The paid bill is copied to OrderTransaction with its status 2.
        Assert.Equal(2, CInt(db.Query("Select TransactionStatusID From OrderTransaction Where TransactionID = @p0", transID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub ReleaseCurrentAccessTable_ClearsTheHoldOfAnotherComputer()
        OpenTable(2)
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 2")
        ' With the permission granted no authorize form is shown, so the release goes ahead
        ' without prompting.
        db.GrantPermission("ClearAccessTable")

        manager.ReleaseCurrentAccessTable(2)

        Assert.Equal(0, AccessComputer(2))
        Dim history As DataTable = db.Query("Select * From FeatureOnComputerHistory")
        Assert.Equal(1, history.Rows.Count)
        Assert.Equal(2, CInt(history.Rows(0)("TableID")))
        Assert.Equal(FrontDatabase.StaffID, CInt(history.Rows(0)("StaffID")))
        ' The release is logged against the table and the staff member with FrontFunctionID 38.
        Assert.Equal(38, CInt(history.Rows(0)("FrontFunctionID")))
    End Sub

    <Fact>
    Public Sub ReleaseCurrentAccessTable_KeepsTheHoldWhenNobodyAuthorizes()
        OpenTable(2)
        db.Execute("Update TableNo Set CurrentAccessComputer = 2 Where TableID = 2")

        ' Without the permission the authorize form appears; pressing its Cancel button abandons
        ' the release.
        Answering(Sub() manager.ReleaseCurrentAccessTable(2), Press("frmPOSAuthorize", "btnCancel"))

        Assert.Equal(2, AccessComputer(2))
        Assert.Equal(0, db.Query("Select * From FeatureOnComputerHistory").Rows.Count)
    End Sub

    <Fact>
    Public Sub CloseTable_ClosesAPaidTableAndMovesItsBillToTheRealTables()
        Dim transID As Integer = OpenTable(2)
        ' What payment leaves: the bill paid (status 2) and the table paid but not cleared (status 3).
        db.Execute("Update OrderTransactionFront Set TransactionStatusID = 2 Where TransactionID = @p0", transID)
        db.Execute("Update TableNo Set Status = 3 Where TableID = 2")

        Assert.True(manager.CloseTable(2, resultText), resultText)

        Dim table As DataRow = db.Query("Select Status From TableNo Where TableID = 2").Rows(0)
        Assert.Equal(0, CInt(table("Status")))
        ' The front bill table is left empty, since the only bill moved out.
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
        Dim real As DataTable = db.Query("Select TableID, TransactionStatusID, CloseTime From OrderTransaction Where TransactionID = @p0", transID)
        Assert.Equal(1, real.Rows.Count)
        Assert.Equal(2, CInt(real.Rows(0)("TableID")))
        Assert.False(IsDBNull(real.Rows(0)("CloseTime")))
        ' The table's order link moves from TableNoForOrder to HistoryTableNoForOrder.
        Assert.Equal(0, db.Query("Select * From TableNoForOrder").Rows.Count)
        Assert.Equal(1, db.Query("Select * From HistoryTableNoForOrder Where TableNo = 2").Rows.Count)
    End Sub

    <Fact>
    Public Sub CloseTable_FreesTheVouchersPaidOnABillWithoutOrders()
        Dim transID As Integer = OpenTable(2)
        ' Two vouchers paid on the bill before anything was ordered, and one used on another bill.
        db.Execute("Insert Into PayByVoucherFront(TransactionID, ComputerID, VoucherTypeID, VoucherID, VoucherComputerID) Values(@p0, 1, 1, 7, 1), (@p0, 1, 1, 9, 1), (99, 1, 1, 8, 1)", transID)

        ' The bill was never paid, but it has no orders, so closing is still allowed.
        Assert.True(manager.CloseTable(2, resultText), resultText)

        ' Worked example: 7 and 9 are removed with the bill and only voucher 8 remains.
        Assert.Equal({8}, db.Query("Select VoucherID From PayByVoucherFront").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
        Assert.Equal(0, CInt(db.Query("Select Status From TableNo Where TableID = 2").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CloseTable_RefusesAnAvailableTable()
        db.AddTable(1)

        Assert.False(manager.CloseTable(1, resultText))

        Assert.Equal("โต๊ะว่างเรียบร้อยแล้ว", resultText)
    End Sub

    <Fact>
    Public Sub CloseTable_RefusesATableNotPaidYet()
        OpenTable(2)
        ' With HasOrder set, the unpaid bill blocks closing and its row is kept.
        db.Execute("Update OrderTransactionFront Set HasOrder = 1")

        Assert.False(manager.CloseTable(2, resultText))

        Assert.Equal("โต๊ะตัวนี้ยังไม่ได้จ่ายเงิน ไม่สามารถทำการปิดโต๊ะได้", resultText)
        Assert.Equal(1, db.Query("Select * From OrderTransactionFront").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetTableList_ListsTheTablesOfAZoneOrOfGivenIDs()
        db.AddTable(1)
        Dim transID As Integer = OpenTable(2)
        ' A deleted table must not appear in any list.
        db.AddTable(3, deleted:=1)
        Dim tables As New List(Of Data_TableDetail)

        ' Lists zone 1 and replaces the list's contents.
        Assert.True(manager.GetTableList(tables, 1, resultText), resultText)

        Assert.Equal({1, 2}, tables.Select(Function(t) t.iTableID))
        Assert.Equal(TableStatus.Available, tables(0).TableStatus)
        Assert.Equal(TableStatus.emptyorder_table, tables(1).TableStatus)
        Assert.Equal(transID, tables(1).iTransactionID)
        ' The open table carries the name of the computer holding it.
        Assert.Equal("POS 1", tables(1).szUserLockName)

        ' A second overload filters given table IDs by status: 2 is open and 3 is deleted, so only
        ' table 1 passes.
        Assert.True(manager.GetTableList(tables, {1, 2, 3}, {TableStatus.Available}, resultText), resultText)

        Assert.Equal({1}, tables.Select(Function(t) t.iTableID))
    End Sub

    <Fact>
    Public Sub GetTableList_ExpiresOnlyThisShopsOverdueReservations()
        db.Execute("Update ProductLevel Set HasReserveFeature = 1 Where ProductLevelID = @p0", FrontDatabase.ShopID)
        ' Reloading is needed for the reservation setting to take effect before listing.
        db.LoadFrontState()
        db.AddTable(1)
        ' A booking of this shop and one of another shop, both for midnight today and not confirmed.
        db.Execute("Insert Into ReserveDetail(ReserveID, ProductLevelID, ReserveDate, ReserveTime, ReserveStatusID, ReserveType, TableID) " &
                   "Values(1, @p0, CurDate(), CurDate(), 3, 1, 1), (1, @p1, CurDate(), CurDate(), 3, 1, 1)", FrontDatabase.ShopID, FrontDatabase.ShopID + 1)
        Dim tables As New List(Of Data_TableDetail)

        Assert.True(manager.GetTableList(tables, 1, resultText), resultText)

        ' Sorted by shop: this shop's booking moves to status 14, the other shop's stays at 3.
        Assert.Equal({14, 3}, db.Query("Select ReserveStatusID From ReserveDetail Order By ProductLevelID").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
    End Sub

    <Fact>
    Public Sub GetTableListForAssignTable_ListsOnlyAvailableTables()
        db.AddTable(1)
        OpenTable(2)
        Dim tables As New List(Of Data_TableDetail)

        Assert.True(manager.GetTableListForAssignTable(tables, 1, resultText), resultText)

        ' Table 2 has an open bill, so only table 1 can be assigned.
        Assert.Equal({1}, tables.Select(Function(t) t.iTableID))
    End Sub

    <Fact>
    Public Sub GetTableListForChangeTable_LeavesOutTheBillsOwnAndReservedTables()
        db.AddTable(1)
        OpenTable(2)
        db.AddTable(3)
        ' Status 2 puts table 3 in the reserved state that change-table must skip.
        db.Execute("Update TableNo Set Status = 2 Where TableID = 3")
        OpenTable(4)
        Dim tables As New List(Of Data_TableDetail)

        ' Table 2 is the bill's own table and is excluded; free table 1 and table 4 with another
        ' bill remain.
        Assert.True(manager.GetTableListForChangeTable(Detail(2), tables, 0, resultText), resultText)

        Assert.Equal({1, 4}, tables.Select(Function(t) t.iTableID))
    End Sub

    <Fact>
    Public Sub GetTableListForCombineTable_ListsFreeAndOpenTablesOfOtherBills()
        db.AddTable(1)
        OpenTable(2)
        db.AddTable(3)
        ' Status 3 (paid, not cleared) is not offered for combining.
        db.Execute("Update TableNo Set Status = 3 Where TableID = 3")
        OpenTable(4)
        Dim tables As New List(Of Data_TableDetail)

        Assert.True(manager.GetTableListForCombineTable(Detail(2), tables, 1, resultText), resultText)

        Assert.Equal({1, 4}, tables.Select(Function(t) t.iTableID))
        ' Table 4 is listed with its open-bill status, not as available.
        Assert.Equal(TableStatus.emptyorder_table, tables(1).TableStatus)
    End Sub

    <Fact>
    Public Sub GetTableCurrentData_ReadsOneTable()
        Dim transID As Integer = OpenTable(2)
        Dim table As New Data_TableDetail

        Assert.True(manager.GetTableCurrentData(table, 2, resultText), resultText)

        Assert.Equal(2, table.iTableID)
        ' The name T2 comes from AddTable, and two guests from OpenTable.
        Assert.Equal("T2", table.szTableName)
        Assert.Equal(transID, table.iTransactionID)
        Assert.Equal(2, table.iNoCustomer)
        Assert.Equal(FrontDatabase.ComputerID, table.iCurrentAccessComputer)
    End Sub

    <Fact>
    Public Sub GetTableCurrentData_DoesNotFindADeletedTable()
        db.AddTable(3, deleted:=1)
        Dim table As New Data_TableDetail

        ' A deleted table still returns True, but the detail is marked not found with table ID -1.
        Assert.True(manager.GetTableCurrentData(table, 3, resultText), resultText)

        Assert.Equal(-1, table.iTableID)
    End Sub

    <Fact>
    Public Sub RefreshTransactionDetail_ReadsTheBillByTransaction()
        Dim transID As Integer = OpenTable(2)
        Dim detail As New Data_TransactionDetail

        ' This overload takes a transaction and computer ID rather than a table ID.
        Assert.True(manager.RefreshTransactionDetail(transID, FrontDatabase.ComputerID, detail, resultText), resultText)

        Assert.Equal(transID, detail.TransactionID)
        Assert.Equal(2, detail.TableID)
        Assert.Equal(2, detail.NoCustomer)
        ' The bill name given in OpenTable comes back in TransacionName.
        Assert.Equal("Guest", detail.TransacionName)
    End Sub

    <Fact>
    Public Sub RefreshTransactionDetail_FailsForAnUnknownTransaction()
        Dim detail As New Data_TransactionDetail

        ' An unknown transaction returns False with a fixed message.
        Assert.False(manager.RefreshTransactionDetail(999, FrontDatabase.ComputerID, detail, resultText))

        Assert.Equal("Transaction Not Found.", resultText)
    End Sub

    ''' <summary>Adds table tableID and opens a bill for two guests on it; returns the transaction ID.</summary>
    Private Function OpenTable(ByVal tableID As Integer) As Integer
        db.AddTable(tableID)
        Dim transID, comID As Integer
        Dim status As TableStatus
        ' Opens for 2 guests named Guest; the computer ID and resulting table status are
        ' discarded, and only the transaction ID is returned.
        Assert.True(manager.OpenNewTransactionFromEmptyTable(tableID, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        Return transID
    End Function

    Private Function Detail(ByVal tableID As Integer) As Data_TransactionDetail
        Dim transDetail As New Data_TransactionDetail
        ' Table-ID overload, so callers pass the table, not the bill.
        Assert.True(manager.RefreshTransactionDetail(tableID, transDetail, resultText), resultText)
        Return transDetail
    End Function

    Private Function AccessComputer(ByVal tableID As Integer) As Integer
        ' Rows(0) assumes the table was added; it throws otherwise.
        Return CInt(db.Query("Select CurrentAccessComputer From TableNo Where TableID = @p0", tableID).Rows(0)(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Per-test database only; this class changes no shared flags.
        db.Dispose()
    End Sub
End Class
