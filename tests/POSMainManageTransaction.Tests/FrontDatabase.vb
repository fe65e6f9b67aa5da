<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' database: a connection to the MariaDB of POS_CONNECTION_STRING (default 127.0.0.1:3307), emptied
''' before each test, with one shop, computer, staff and zone, and the front-end state loaded from those rows.
''' </summary>
Public Class FrontDatabase
    Implements IDisposable

    Public Const ShopID As Integer = 1
    Public Const ComputerID As Integer = 1
    Public Const StaffID As Integer = 1
    Public ReadOnly Conn As MySqlConnection
    Public ReadOnly DbUtil As POSMySQL.POSControl.CDBUtil

    Public Sub New()
        Dim connectionString As String = Environment.GetEnvironmentVariable("POS_CONNECTION_STRING")
        If String.IsNullOrEmpty(connectionString) Then
            connectionString = "Server=127.0.0.1;Port=3307;Database=posfront;Uid=root;Pwd=;SslMode=None;AllowUserVariables=True;CharSet=utf8mb4"
        End If
        Conn = New MySqlConnection(connectionString)
        Conn.Open()
        DbUtil = New POSMySQL.POSControl.CDBUtil(connectionString)
        For Each row As DataRow In Query("Select table_name From information_schema.tables Where table_schema = Database()").Rows
            Execute("Delete From `" & row(0).ToString() & "`")
        Next
        Execute("Insert Into ProductLevel(ProductLevelID, ProductLevelName) Values(@p0, 'Shop')", ShopID)
        Execute("Insert Into SaleModeProperty(ShopID, SaleMode, SaleModeName) Values(@p0, 1, 'Eat in')", ShopID)
        Execute("Insert Into MainProperty(AutoCloseTransactionAfterPaid) Values(0)")
        Execute("Insert Into ComputerName(ComputerID, ComputerName) Values(@p0, 'POS 1'), (@p1, 'POS 2')", ComputerID, ComputerID + 1)
        Execute("Insert Into Staffs(StaffID, StaffCode, StaffFirstName, StaffLastName) Values(@p0, 'S1', 'Somchai', 'Jaidee')", StaffID)
        Execute("Insert Into TableZone(ZoneID, ShopID, ZoneName, ZoneProperty) Values(1, @p0, 'Hall', 0)", ShopID)
        LoadFrontState()
    End Sub

    ''' <summary>What the front-end program sets at start and log in, from the rows above (as the example host does), with no session open.</summary>
    Public Sub LoadFrontState()
        clsUtilData.POSCurrentSessionID = 0
        FrontState.LoadFrontState(DbUtil, Conn, ShopID, ComputerID, StaffID)
    End Sub

    Public Function NewManager() As Global.POSMainManageTransaction.POSMainManageTransaction
        Return New Global.POSMainManageTransaction.POSMainManageTransaction(DbUtil, Conn)
    End Function

    ''' <summary>Gives the test staff's role (1) the named permission (as permission item permissionItemID).</summary>
    Public Sub GrantPermission(ByVal permissionName As String, Optional ByVal permissionItemID As Integer = 1)
        Execute("Insert Into PermissionItem(PermissionItemID, PermissionName) Values(@p0, @p1)", permissionItemID, permissionName)
        Execute("Insert Into StaffPermission(StaffRoleID, PermissionItemID) Values(1, @p0)", permissionItemID)
        Execute("Update Staffs Set StaffRoleID = 1 Where StaffID = @p0", StaffID)
    End Sub

    ''' <summary>Opens a bill for 2 guests on the new table tableID through the public class, read back.</summary>
    Public Function OpenBill(ByVal manager As Global.POSMainManageTransaction.POSMainManageTransaction, ByVal tableID As Integer) As Data_TransactionDetail
        AddTable(tableID)
        Dim transID, comID As Integer
        Dim status As TableStatus
        Dim resultText As String = ""
        Assert.True(manager.OpenNewTransactionFromEmptyTable(tableID, 2, "Guest", 0, transID, comID, status, resultText), resultText)
        Return Refresh(manager, tableID)
    End Function

    ''' <summary>The bill on the table, as RefreshTransactionDetail reads it.</summary>
    Public Function Refresh(ByVal manager As Global.POSMainManageTransaction.POSMainManageTransaction, ByVal tableID As Integer) As Data_TransactionDetail
        Dim detail As New Data_TransactionDetail
        Dim resultText As String = ""
        Assert.True(manager.RefreshTransactionDetail(tableID, detail, resultText), resultText)
        Return detail
    End Function

    ''' <summary>An open session 1 of this computer today, as the front end holds it (so a payment asks no opening cash).</summary>
    Public Sub OpenSession(Optional ByVal amount As Decimal = 0D)
        Dim today As Date = clsUtilData.POSCurrentDate.Date
        Execute("Insert Into Session(SessionID, ComputerID, ProductLevelID, SessionDate, OpenSessionDateTime, OpenStaffID, OpenSessionAmount) Values(1, @p0, @p1, @p2, Now(), @p3, @p4)",
                ComputerID, ShopID, today, StaffID, amount)
        Execute("Insert Into SessionEndDayDetail(SessionDate, ProductLevelID, IsEndDay) Values(@p0, @p1, 0)", today, ShopID)
        clsUtilData.POSCurrentSessionID = 1
        clsUtilData.POSCurrentSessionDate = today
    End Sub

    ''' <summary>Cash as pay type 1 and the receipt document (type 8, header RC): what a cash payment needs.</summary>
    Public Sub AddCashAndReceipt()
        Execute("Insert Into PayType(PayTypeID, PayTypeName, IsStockOnly) Values(1, 'Cash', 0)")
        Execute("Insert Into DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) Values(8, 1, 0, 0, 'RC')")
    End Sub

    ''' <summary>An active product at price in saleMode, from yesterday to tomorrow.</summary>
    Public Sub AddProduct(ByVal productID As Integer, ByVal code As String, ByVal name As String, ByVal price As Decimal,
                          Optional ByVal productSet As Integer = 0, Optional ByVal saleMode As Integer = 1)
        Execute("Insert Into Products(ProductID, ProductCode, ProductName, ProductSet, ProductActivate, VATType, PrinterID) Values(@p0, @p1, @p2, @p3, 1, 1, '1')",
                productID, code, name, productSet)
        Execute("Insert Into ProductPrice(ProductID, SaleMode, MainPrice, ProductPrice, FromDate, ToDate) " &
                "Values(@p0, @p1, 1, @p2, CurDate() - Interval 1 Day, CurDate() + Interval 1 Day)", productID, saleMode, price)
    End Sub

    ''' <summary>The bill's row in the front tables.</summary>
    Public Function Bill(ByVal transID As Integer) As DataRow
        Return Query("Select * From OrderTransactionFront Where TransactionID = @p0", transID).Rows(0)
    End Function

    ''' <summary>The bill's order lines in the front tables as "OrderDetailID:Amount".</summary>
    Public Function Lines(ByVal transID As Integer) As String()
        Return Query("Select OrderDetailID, Amount From OrderDetailFront Where TransactionID = @p0 Order By OrderDetailID", transID).Rows.Cast(Of DataRow)().
            Select(Function(r) r(0).ToString() & ":" & CDec(r(1)).ToString("0.##")).ToArray()
    End Function

    ''' <summary>The tables the bill sits on now (its links of the latest history track).</summary>
    Public Function Links(ByVal transID As Integer) As Integer()
        Return Query("Select TableNo From TableNoForOrder Where TransactionID = @p0 AND HistoryTrack = " &
                     "(Select Max(HistoryTrack) From TableNoForOrder Where TransactionID = @p0) Order By InputID", transID).
            Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray()
    End Function

    Public Function TableStatusOf(ByVal tableID As Integer) As Integer
        Return CInt(Query("Select Status From TableNo Where TableID = @p0", tableID).Rows(0)(0))
    End Function

    Public Sub AddTable(ByVal tableID As Integer, Optional ByVal deleted As Integer = 0)
        Execute("Insert Into TableNo(TableID, TableName, ZoneID, Capacity, Deleted) Values(@p0, @p1, 1, 4, @p2)", tableID, "T" & tableID, deleted)
    End Sub

    Public Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using cmd As MySqlCommand = Command(sql, values), da As New MySqlDataAdapter(cmd)
            Dim dt As New DataTable()
            da.Fill(dt)
            Return dt
        End Using
    End Function

    Public Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using cmd As MySqlCommand = Command(sql, values)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Command(ByVal sql As String, ByVal values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, Conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        clsUtilData.POSExportToOtherSystem = Nothing
        clsUtilData.POSPTTProperty = Nothing
        Conn.Dispose()
    End Sub
End Class

''' <summary>Points the stand-ins' log (POS_STANDIN_LOG) at a new temporary file for one test class instance, and back after.</summary>
Public Class StandInLogFile
    Implements IDisposable

    Private ReadOnly logPath As String = Path.Combine(Path.GetTempPath(), "pos-standin-" & Guid.NewGuid().ToString("N") & ".log")
    Private ReadOnly previousLogPath As String = Environment.GetEnvironmentVariable("POS_STANDIN_LOG")

    Public Sub New()
        Environment.SetEnvironmentVariable("POS_STANDIN_LOG", logPath)
    End Sub

    ''' <summary>The lines the stand-ins have written so far.</summary>
    Public Function Lines() As String()
        Return If(File.Exists(logPath), File.ReadAllLines(logPath), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("POS_STANDIN_LOG", previousLogPath)
        If File.Exists(logPath) Then File.Delete(logPath)
    End Sub
End Class
