''' <summary>Table service through the public class, as the front-end program calls it.</summary>
Public Class TableServiceTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh database for each test, released in Dispose.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()

    <Fact>
    Public Sub OpenNewTransactionFromEmptyTable_OpensTheTableAndWritesTheTransaction()
        db.AddTable(5)
        Dim manager = db.NewManager()
        Dim transID, comID As Integer
        Dim status As TableStatus
        Dim resultText As String = ""

        ' Opens for 2 guests named "Guest". The ByRef arguments return the new transaction, this
        ' computer's ID and the table's status.
        Assert.True(manager.OpenNewTransactionFromEmptyTable(5, 2, "Guest", 0, transID, comID, status, resultText), resultText)

        ' With no orders yet, the table reports emptyorder_table.
        Assert.Equal(TableStatus.emptyorder_table, status)
        Assert.Equal(FrontDatabase.ComputerID, comID)
        Dim trans As DataTable = db.Query("Select * From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", transID, comID)
        Assert.Equal(1, trans.Rows.Count)
        Assert.Equal(5, CInt(trans.Rows(0)("TableID")))
        Assert.Equal(2, CInt(trans.Rows(0)("NoCustomer")))
        Assert.Equal("Guest", trans.Rows(0)("TransactionName"))
        Assert.Equal(FrontDatabase.StaffID, CInt(trans.Rows(0)("OpenStaffID")))
        ' Opening marks the table in use (status 1) and held by this computer.
        Dim table As DataRow = db.Query("Select Status, CurrentAccessComputer From TableNo Where TableID = 5").Rows(0)
        Assert.Equal(1, CInt(table("Status")))
        Assert.Equal(FrontDatabase.ComputerID, CInt(table("CurrentAccessComputer")))
        ' Opening also links table 5 to the new transaction in TableNoForOrder.
        Assert.Equal(1, db.Query("Select * From TableNoForOrder Where TableNo = 5 AND TransactionID = @p0", transID).Rows.Count)

        Dim detail As New Data_TransactionDetail
        ' Reading the table back by its ID finds the same open bill, still without orders.
        Assert.True(manager.RefreshTransactionDetail(5, detail, resultText), resultText)
        Assert.Equal(transID, detail.TransactionID)
        Assert.Equal(5, detail.TableID)
        Assert.Equal(CInt(TransactionStatus.Open), detail.TransactionStatus)
        Assert.Empty(detail.OrderList)
    End Sub

    <Fact>
    Public Sub OpenNewTransactionFromEmptyTable_RefusesADeletedTable()
        ' Table 6 exists but is flagged as deleted.
        db.AddTable(6, deleted:=1)
        Dim transID, comID As Integer
        Dim status As TableStatus
        Dim resultText As String = ""

        ' Refused as if the table did not exist: transID stays 0 and no transaction row is
        ' written.
        Assert.False(db.NewManager().OpenNewTransactionFromEmptyTable(6, 2, "Guest", 0, transID, comID, status, resultText))

        Assert.Equal("This table is not found.", resultText)
        Assert.Equal(0, transID)
        Assert.Equal(0, db.Query("Select * From OrderTransactionFront").Rows.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
