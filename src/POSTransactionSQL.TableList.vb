' Builds table lists for a point-of-sale floor view by collecting each table's current open
' transaction into a scratch MySQL table, joining it to TableNo and TableZone, and then dropping
' it. It also lists comment products with their main price for a sale date, checks whether a
' product has fixed comments, and moves order lines off sale mode 0. Each table-list function runs
' a fixed sequence on one connection: drop any leftover scratch table, create it, index it, fill
' it, run the listing query, read the ByRef list, and drop it again. Both reads must happen before
' the final drop, because both select from the scratch table. The newer functions name the scratch
' table with posComID plus the time of day, while the Old variants use posComID alone.
#Region "Imports"

Imports pRoMiSeIDAndCode.ID
Imports pRoMiSeIDAndCode.Code
Imports FrontCenterObjectLib.FrontCenterObject
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports System.Math
Imports FrontDisplayDevice.FrontDisplayDevice
Imports POSMySQL

#End Region

Partial Class POSTransactionSQL

#Region "List all data in table"

    ''' <summary>
    ''' Returns every non-deleted table in the shop or zone, left-joined to its current transaction
    ''' and its NoUnSubmitOrder count, and fills dtAllTableNoForOrder with only the tables that have
    ''' a qualifying transaction.
    ''' </summary>
    Public Shared Function GetTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal zoneID As Integer, ByVal groupOfTableID As String, ByVal posComID As Integer, ByRef dtAllTableNoForOrder As DataTable, ByVal orderingType As Integer) As DataTable
        Dim strSQL As String
        ' Scratch table suffix is posComID plus the time to the millisecond; for example, posComID
        ' 3 at 14:05:09.123 gives "3_140509123", so the table is A3_140509123.
        Dim strATable As String = posComID & "_" & Format(Now(), "HHmmssfff")
        ' Dropping first guarantees that the Create Table If Not Exists below starts from an empty
        ' table of the same name. This drop sits outside the Try, so a failure here skips the
        ' Finally.
        strSQL = "Drop Table If Exists A" & strATable & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        Try
            strSQL = "Create Table If Not Exists A" & strATable & " (TableID int Not Null, " & _
            " TransactionID int Not Null, ComputerID int Not Null, HasOrder tinyint Not Null, " & _
            " NoPrintBillDetail tinyint NOT NULL, NoCustomer int NOT NULL, NoCustomerWhenOpen int NOT NULL, OpenTime datetime NULL, " & _
            " MemberID int NOT NULL, BeginTime datetime NULL, EndTime datetime NULL, PrintWarningTime datetime NULL, " & _
            " PrintBeginTime int NOT NULL DEFAULT '0', CallForCheckBill tinyint NOT NULL DEFAULT '0', " & _
            " IsSplitTransaction tinyint NOT NULL DEFAULT '0'); "
            dbUtil.sqlExecute(strSQL, objCnn)
            ' A plain index, not a key, on (TableID, TransactionID, ComputerID) serves the joins
            ' by TableID and by the transaction pair below, and it accepts duplicate rows.
            strSQL = "Alter Table A" & strATable & " Add Index TranactionKey (TableID, TransactionID, ComputerID); "
            dbUtil.sqlExecute(strSQL, objCnn)

            ' The ipt derived table keeps the largest InputID for each TableNo, and joining tOrder
            ' on both TableNo and InputID keeps only the newest link row per table. For example,
            ' if table 5 has InputIDs 10 and 14, only the transaction on row 14 is taken. Pairs
            ' survive only when the transaction status is 1 with table status 1, or the
            ' transaction status is 2 with table status 3. MemberDiscountID is stored as MemberID.
            strSQL = "Insert Into A" & strATable & "(TableID, TransactionID, ComputerID, HasOrder, NoPrintBillDetail, NoCustomer, " & _
            " NoCustomerWhenOpen, OpenTime, MemberID, " & _
            " BeginTime, EndTime, PrintWarningTime, PrintBeginTime, CallForCheckBill, IsSplitTransaction) " & _
            "Select tOrder.TableNo, trans.TransactionID, trans.ComputerID, trans.HasOrder, trans.NoPrintBillDetail, " & _
            " trans.NoCustomer, trans.NoCustomerWhenOpen, trans.OpenTime, trans.MemberDiscountID, trans.BeginTime, trans.EndTime, trans.PrintWarningTime, " & _
            " trans.PrintBeginTime, trans.CallForCheckBill, trans.IsSplitTransaction " & _
            "From OrderTransactionFront trans, TableNoForOrder tOrder, TableNo tn, " & _
            " (Select Max(InputID) as InputID, TableNo From TableNoForOrder Group By TableNo) ipt " & _
            "Where trans.TransactionID = tOrder.TransactionID AND trans.ComputerID = tOrder.ComputerID AND  tn.TableID = tOrder.TableNo AND ipt.TableNo = tOrder.TableNo AND ipt.InputID = tOrder.InputID AND  " & _
            "trans.Deleted = 0 And ((trans.TransactionStatusID = 1 AND tn.Status = 1) OR (trans.TransactionStatusID = 2 AND tn.Status = 3)); "
            dbUtil.sqlExecute(strSQL, objCnn)

            Dim strOrdering As String
            ' Holds the text "2, 7", used below as the OrderStatusID list whose OrderDetailFront
            ' rows are counted as NoUnSubmitOrder.
            Dim strNoSaleModeFirst As String = CStr(2) & ", " & CStr(7)
            ' With orderingType 1, two computed 0/1 columns are added so that rows with a NULL
            ' BeginTime or OpenTime sort after rows that have one. Any other value adds only a
            ' blank, and the matching Order By at 80 never refers to those columns.
            Select Case orderingType
                Case 1 'Now
                    strOrdering = ", IF (A.BeginTime IS NULL,1,0) as BeginTimeOrdering, IF (A.OpenTime Is NULL,1,0) as OpenTimeOrdering "
                Case Else
                    strOrdering = " "
            End Select
            strSQL = "SELECT t.TableID, TableNumber, TableName, Capacity, t.Status, t.CurrentAccessComputer, t.IsDummy, " & _
                     " CurrentTransName, t.ZoneID ,t.IsDummy, A.* " & strOrdering & _
                     "FROM TableZone tz JOIN TableNo t ON t.ZoneID = tz.ZoneID " & _
                     " Left Outer Join A" & strATable & " A ON t.TableID = A.TableID Where t.Deleted = 0 AND "

            ' Every non-deleted table is kept, and tables without a qualifying transaction get
            ' NULL in all A columns. NoUnSubmitOrder is NULL rather than 0 when a transaction has
            ' no rows in status 2 or 7. The text ends in "AND ", so one branch below must complete
            ' the WHERE clause.
            strSQL = "SELECT t.TableID, TableNumber, TableName, Capacity, t.Status, t.CurrentAccessComputer, t.IsDummy, " & _
                    " CurrentTransName, t.ZoneID ,t.IsDummy, A.*, od.NoUnSubmitOrder " & strOrdering & _
                    "FROM TableZone tz JOIN TableNo t ON t.ZoneID = tz.ZoneID " & _
                    " Left Outer Join A" & strATable & " A ON t.TableID = A.TableID " & _
                    " LEFT OUTER JOIN (Select od.TransactionID, od.ComputerID, Count(*) as NoUnSubmitOrder " & _
                    " From A" & strATable & " A, OrderDetailFront od " & _
                    " Where A.TransactionID = od.TransactionID AND A.ComputerID = od.ComputerID AND od.OrderStatusID IN (" & strNoSaleModeFirst & ") " & _
                    " Group By od.TransactionID, od.ComputerID) od " & _
                    " ON A.TransactionID = od.TransactionID AND A.ComputerID = od.ComputerID Where t.Deleted = 0 AND "

            ' zoneID -1 takes all zones of the shop and also requires the zone to be non-deleted.
            ' A specific zone filters on zone and shop only.
            If zoneID = -1 Then
                strSQL = strSQL & " tz.ShopID = " & shopID & " AND tz.Deleted = 0 "
            Else
                strSQL = strSQL & " t.ZoneID = " & zoneID & " And tz.ShopID = " & shopID
            End If

            ' An empty groupOfTableID applies no table restriction; otherwise only the IDs that
            ' ToTableIDList rebuilds are kept.
            If groupOfTableID <> "" Then
                strSQL = strSQL & " AND t.TableID IN (" & ToTableIDList(groupOfTableID) & ") "
            End If

            ' Must follow the same orderingType choice as at 49, since BeginTimeOrdering exists
            ' only in case 1. For example, a table with BeginTime 10:00 comes before a table whose
            ' BeginTime is NULL, and ties fall back to number, name and ID.
            Select Case orderingType
                Case 1
                    strSQL = strSQL & " Order by BeginTimeOrdering, OpenTimeOrdering, A.BeginTime, A.OpenTime, t.TableNumber, t.TableName, t.TableID; "
                Case Else
                    strSQL = strSQL & " Order by t.TableNumber, t.TableName, t.TableID; "
            End Select

            ' Read while the scratch table still exists; the Finally drops it.
            GetTable = dbUtil.List(strSQL, objCnn)

            ' This inner join returns only the tables with a scratch row, ignoring the zone, shop
            ' and group filters, sorted by number, name and ID.
            Dim strSelectFromTempTable As String = "Select t.TableName, t.TableNumber, A.* " & _
            "From TableNo t, A" & strATable & " A Where t.TableID = A.TableID Order By t.TableNumber, t.TableName, t.TableID "
            dtAllTableNoForOrder = dbUtil.List(strSelectFromTempTable, objCnn)

        Finally
            ' The table must only be dropped after both reads above. If a step before this line
            ' throws, the drop below still runs.
            strSQL = "Drop Table If Exists A" & strATable & "; "
            dbUtil.sqlExecute(strSQL, objCnn)
        End Try
    End Function
    ''' <summary>
    ''' Lists candidate target tables for moving (IsChange) or combining the transaction
    ''' transID/transComID. It excludes that transaction's own table and any table whose latest
    ''' transaction is split, and it fills dtAllTableNoForOrder the same way GetTable does.
    ''' </summary>
    Public Shared Function GetTableForChangeOrCombine(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal zoneID As Integer, _
ByVal transID As Integer, ByVal transComID As Integer, ByVal IsChange As Boolean, ByVal isForSplit As Boolean, ByVal currentTransStatus As Integer, ByVal posComID As Integer, ByRef dtAllTableNoForOrder As DataTable, ByVal orderingType As Integer) As DataTable
        '------- For TableA
        Dim strSQL As String
        ' Same name scheme as in GetTable: posComID, an underscore, then HHmmssfff of the current
        ' time.
        Dim strATable As String = posComID & "_" & Format(Now(), "HHmmssfff")
        strSQL = "Drop Table If Exists A" & strATable & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        Try
            strSQL = "Create Table If Not Exists A" & strATable & " (TableID int Not Null, " & _
            " TransactionID int Not Null, ComputerID int Not Null, HasOrder tinyint Not Null, " & _
            " NoPrintBillDetail tinyint NOT NULL, NoCustomer int NOT NULL, NoCustomerWhenOpen int NOT NULL, OpenTime datetime NULL, " & _
            " IsSplitTransaction tinyint NOT NULL, MemberID int NOT NULL, BeginTime datetime NULL, EndTime datetime NULL, " & _
            " PrintWarningTime datetime NULL, PrintBeginTime int NOT NULL DEFAULT '0', CallForCheckBill tinyint NOT NULL DEFAULT '0'); "
            dbUtil.sqlExecute(strSQL, objCnn)
            ' A primary key, unlike the index in GetTable, so a second row with the same (TableID,
            ' TransactionID, ComputerID) makes the Insert below fail.
            strSQL = "Alter Table A" & strATable & " Add Primary Key (TableID, TransactionID, ComputerID); "
            dbUtil.sqlExecute(strSQL, objCnn)
            ' Narrower than GetTable: only transaction status 1 on table status 1 enters the
            ' scratch table, again taking only the newest InputID per table.
            strSQL = "Insert Into A" & strATable & "(TableID, TransactionID, ComputerID, HasOrder, NoPrintBillDetail, NoCustomer, " & _
            " NoCustomerWhenOpen, OpenTime, IsSplitTransaction, MemberID, BeginTime, EndTime, PrintWarningTime, PrintBeginTime, CallForCheckBill) " & _
            "Select tOrder.TableNo as TableID, trans.TransactionID, trans.ComputerID, trans.HasOrder, " & _
            " trans.NoPrintBillDetail, trans.NoCustomer, trans.NoCustomerWhenOpen, trans.OpenTime, trans.IsSplitTransaction, trans.MemberDiscountID, " & _
            " trans.BeginTime, trans.EndTime, trans.PrintWarningTime, trans.PrintBeginTime, trans.CallForCheckBill " & _
            "From OrderTransactionFront trans, TableNoForOrder tOrder, TableNo tn , " & _
            " (Select Max(InputID) as InputID, TableNo From TableNoForOrder Group By TableNo) ipt " & _
            "Where trans.TransactionID = tOrder.TransactionID AND trans.ComputerID = tOrder.ComputerID AND  " & _
            " tn.TableID = tOrder.TableNo AND ipt.TableNo = tOrder.TableNo AND ipt.InputID = tOrder.InputID AND  " & _
            " tn.Status = 1 And trans.Deleted = 0 And trans.TransactionStatusID = 1 "
            dbUtil.sqlExecute(strSQL, objCnn)

            Dim strOrdering As String
            Dim strNoSaleModeFirst As String = CStr(2) & ", " & CStr(7)
            Select Case orderingType
                Case 1 'Now
                    strOrdering = ", IF (B.BeginTime IS NULL,1,0) as BeginTimeOrdering, IF (B.OpenTime Is NULL,1,0) as OpenTimeOrdering "
                Case Else
                    strOrdering = " "
            End Select
            ' The ISSplitTransaction test sits in the WHERE clause, after the outer join. It keeps
            ' free tables, where B is NULL, and drops tables whose latest transaction has
            ' IsSplitTransaction set.
            strSQL = "SELECT t.TableID, TableNumber, TableName, Capacity, t.Status, CurrentTransName, t.ZoneID, t.IsDummy, t.CurrentAccessComputer, B.*, od.NoUnSubmitOrder " & strOrdering & _
                     "FROM TableZone tz JOIN TableNo t ON t.ZoneID = tz.ZoneID " & _
                     " Left Outer Join A" & strATable & " B ON t.TableID = B.TableID " & _
                     " LEFT OUTER JOIN (Select od.TransactionID, od.ComputerID, Count(*) as NoUnSubmitOrder " & _
                    " From A" & strATable & " A, OrderDetailFront od " & _
                    " Where A.TransactionID = od.TransactionID AND A.ComputerID = od.ComputerID AND od.OrderStatusID IN (" & strNoSaleModeFirst & ") " & _
                    " Group By od.TransactionID, od.ComputerID) od " & _
                    " ON B.TransactionID = od.TransactionID AND B.ComputerID = od.ComputerID Where t.Deleted = 0 AND (B.ISSplitTransaction = 0 Or B.ISSplitTransaction Is NULL) And "

            ' Neither branch checks tz.Deleted here.
            If zoneID = -1 Then
                strSQL = strSQL & " tz.ShopID = " & shopID
            Else
                strSQL = strSQL & " t.ZoneID = " & zoneID & " And tz.ShopID = " & shopID
            End If

            ' Table Status filter: for IsChange with currentTransStatus 2, status 0 only; for
            ' IsChange otherwise, status 0 when isForSplit and anything but 2 or 3 when not. When
            ' IsChange is False, status 0 or 1 is allowed. For example, IsChange True,
            ' currentTransStatus 1 and isForSplit False give "NOT IN (2,3)".
            If IsChange = True Then
                Select Case currentTransStatus
                    Case 2
                        strSQL = strSQL & " AND t.Status IN (0) "
                    Case Else
                        If isForSplit = False Then
                            strSQL = strSQL & " AND t.Status NOT IN (2,3) "
                        Else
                            strSQL = strSQL & " AND t.Status IN (0) "
                        End If
                End Select
            Else
                strSQL = strSQL & " AND t.Status IN (0,1) "
            End If

            ' The first branch drops the source transaction's own row, and the second keeps empty
            ' tables, because the <> tests yield NULL when B has no row. For example, with transID
            ' 42 on computer 3, a table holding transaction 42 from computer 5 is still listed.
            strSQL = strSQL & " AND ((B.TransactionID <> " & transID & " OR B.ComputerID <> " & transComID & ") OR " & _
                              "  (B.TransactionID IS NULL  AND B.ComputerID IS NULL)) "

            Select Case orderingType
                Case 1 'Now
                    strSQL = strSQL & " Order by BeginTimeOrdering, OpenTimeOrdering, B.BeginTime, B.OpenTime, t.TableNumber, t.TableName, t.TableID; "
                Case Else
                    strSQL = strSQL & " Order by t.TableNumber, t.TableName, t.TableID; "
            End Select

            ' Both reads must finish before the Finally drops the scratch table.
            GetTableForChangeOrCombine = dbUtil.List(strSQL, objCnn)

            Dim strSelectFromTempTable As String = "Select t.TableName, t.TableNumber, A.* " & _
            "From TableNo t, A" & strATable & " A Where t.TableID = A.TableID Order by t.TableNumber, t.TableName, t.TableID "
            ' Holds only status-1 transactions on status-1 tables, since that is all the scratch
            ' table was filled with.
            dtAllTableNoForOrder = dbUtil.List(strSelectFromTempTable, objCnn)
        Finally
            strSQL = "Drop Table If Exists A" & strATable & ";"
            dbUtil.sqlExecute(strSQL, objCnn)
        End Try
    End Function
    ''' <summary>
    ''' Produces the same columns as GetTable except NoUnSubmitOrder. Its scratch tables A and C are
    ''' named by posComID alone, so every call from the same computer reuses the same names. Cleanup
    ''' runs at the end, after both reads.
    ''' </summary>
    Public Shared Function GetTableOld(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal zoneID As Integer, ByVal groupOfTableID As String, ByVal posComID As Integer, ByRef dtAllTableNoForOrder As DataTable, ByVal orderingType As Integer) As DataTable
        Dim strSQL As String
        strSQL = "Drop Table If Exists C" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        ' C holds one (InputID, TableNo) pair per table.
        strSQL = "Create Table If Not Exists C" & posComID & " (InputID int, TableNo int); "
        dbUtil.sqlExecute(strSQL, objCnn)

        strSQL = "Drop Table If Exists A" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Create Table If Not Exists A" & posComID & " (TableID int Not Null, " & _
        " TransactionID int Not Null, ComputerID int Not Null, HasOrder tinyint Not Null, " & _
        " NoPrintBillDetail tinyint NOT NULL, NoCustomer int NOT NULL, NoCustomerWhenOpen int NOT NULL, OpenTime datetime NULL, " & _
        " MemberID int NOT NULL, BeginTime datetime NULL, EndTime datetime NULL, PrintWarningTime datetime NULL, " & _
        " PrintBeginTime int NOT NULL DEFAULT '0', CallForCheckBill tinyint NOT NULL DEFAULT '0', " & _
        " IsSplitTransaction tinyint NOT NULL DEFAULT '0'); "
        dbUtil.sqlExecute(strSQL, objCnn)
        ' Same plain index as in GetTable, so duplicate rows are accepted.
        strSQL = "Alter Table A" & posComID & " Add Index TranactionKey (TableID, TransactionID, ComputerID); "
        dbUtil.sqlExecute(strSQL, objCnn)

        ' Fills C with the largest InputID per TableNo.
        strSQL = "Insert Into C" & posComID & " Select Max(InputID), TableNo From TableNoForOrder Group by TableNo; "
        dbUtil.sqlExecute(strSQL, objCnn)

        ' Same source filter as GetTable: the newest link row per table, with transaction status 1
        ' on table status 1 or transaction status 2 on table status 3.
        strSQL = "Insert Into A" & posComID & "(TableID, TransactionID, ComputerID, HasOrder, NoPrintBillDetail, NoCustomer, " & _
        " NoCustomerWhenOpen, OpenTime, MemberID, " & _
        " BeginTime, EndTime, PrintWarningTime, PrintBeginTime, CallForCheckBill, IsSplitTransaction) " & _
        "Select tOrder.TableNo, trans.TransactionID, trans.ComputerID, trans.HasOrder, trans.NoPrintBillDetail, " & _
        " trans.NoCustomer, trans.NoCustomerWhenOpen, trans.OpenTime, trans.MemberDiscountID, trans.BeginTime, trans.EndTime, trans.PrintWarningTime, " & _
        " trans.PrintBeginTime, trans.CallForCheckBill, trans.IsSplitTransaction " & _
        "From OrderTransactionFront trans, TableNoForOrder tOrder, TableNo tn, " & _
        " (Select Max(InputID) as InputID, TableNo From TableNoForOrder Group By TableNo)ipt " & _
        "Where trans.TransactionID = tOrder.TransactionID AND trans.ComputerID = tOrder.ComputerID AND  tn.TableID = tOrder.TableNo AND ipt.TableNo = tOrder.TableNo AND ipt.InputID = tOrder.InputID AND  " & _
        "trans.Deleted = 0 And ((trans.TransactionStatusID = 1 AND tn.Status = 1) OR (trans.TransactionStatusID = 2 AND tn.Status = 3)); "
        dbUtil.sqlExecute(strSQL, objCnn)

        Dim strOrdering As String
        Select Case orderingType
            Case 1 'Now
                strOrdering = ", IF (A.BeginTime IS NULL,1,0) as BeginTimeOrdering, IF (A.OpenTime Is NULL,1,0) as OpenTimeOrdering "
            Case Else
                strOrdering = " "
        End Select
        ' Ends in "AND "; the zone branch below completes the WHERE clause, and no NoUnSubmitOrder
        ' join is made here.
        strSQL = "SELECT t.TableID, TableNumber, TableName, Capacity, t.Status, t.CurrentAccessComputer, t.IsDummy, " & _
                 " CurrentTransName, t.ZoneID ,t.IsDummy, A.* " & strOrdering & _
                 "FROM TableZone tz JOIN TableNo t ON t.ZoneID = tz.ZoneID " & _
                 " Left Outer Join A" & posComID & " A ON t.TableID = A.TableID Where t.Deleted = 0 AND "

        If zoneID = -1 Then
            strSQL = strSQL & " tz.ShopID = " & shopID & " AND tz.Deleted = 0 "
        Else
            strSQL = strSQL & " t.ZoneID = " & zoneID & " And tz.ShopID = " & shopID
        End If

        ' Table IDs go through ToTableIDList, exactly as in GetTable.
        If groupOfTableID <> "" Then
            strSQL = strSQL & " AND t.TableID IN (" & ToTableIDList(groupOfTableID) & ") "
        End If

        Select Case orderingType
            Case 1
                strSQL = strSQL & " Order by BeginTimeOrdering, OpenTimeOrdering, A.BeginTime, A.OpenTime, t.TableNumber, t.TableName, t.TableID; "
            Case Else
                strSQL = strSQL & " Order by t.TableNumber, t.TableName, t.TableID; "
        End Select

        GetTableOld = dbUtil.List(strSQL, objCnn)

        Dim strSelectFromTempTable As String = "Select t.TableName, t.TableNumber, A.* " & _
        "From TableNo t, A" & posComID & " A Where t.TableID = A.TableID Order By t.TableNumber, t.TableName, t.TableID "
        ' Read before the two drops below, which need both selects to be finished.
        dtAllTableNoForOrder = dbUtil.List(strSelectFromTempTable, objCnn)

        ' A and C are dropped only here, at the end of the call.
        strSQL = "Drop Table If Exists A" & posComID & "; "
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Drop Table If Exists C" & posComID & "; "
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Behaves like GetTableForChangeOrCombine without currentTransStatus or NoUnSubmitOrder. It
    ''' uses scratch tables A and C named by posComID, with C serving as the newest-InputID lookup.
    ''' </summary>
    Public Shared Function GetTableForChangeOrCombineOld(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal zoneID As Integer, _
ByVal transID As Integer, ByVal transComID As Integer, ByVal IsChange As Boolean, ByVal isForSplit As Boolean, ByVal posComID As Integer, ByRef dtAllTableNoForOrder As DataTable, ByVal orderingType As Integer) As DataTable

        Dim strSQL As String
        strSQL = "Drop Table If Exists C" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Create Table If Not Exists C" & posComID & " (InputID int, TableNo int); "
        dbUtil.sqlExecute(strSQL, objCnn)

        '------- For TableA
        strSQL = "Drop Table If Exists A" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Create Table If Not Exists A" & posComID & " (TableID int Not Null, " & _
        " TransactionID int Not Null, ComputerID int Not Null, HasOrder tinyint Not Null, " & _
        " NoPrintBillDetail tinyint NOT NULL, NoCustomer int NOT NULL, NoCustomerWhenOpen int NOT NULL, OpenTime datetime NULL, " & _
        " IsSplitTransaction tinyint NOT NULL, MemberID int NOT NULL, BeginTime datetime NULL, EndTime datetime NULL, " & _
        " PrintWarningTime datetime NULL, PrintBeginTime int NOT NULL DEFAULT '0', CallForCheckBill tinyint NOT NULL DEFAULT '0'); "
        dbUtil.sqlExecute(strSQL, objCnn)
        ' The primary key rejects duplicate (TableID, TransactionID, ComputerID) rows, so a
        ' duplicate makes the Insert fail.
        strSQL = "Alter Table A" & posComID & " Add Primary Key (TableID, TransactionID, ComputerID); "
        dbUtil.sqlExecute(strSQL, objCnn)

        ' C must be filled before the Insert at 284, which joins it as ipt; in the other order no
        ' row would match and A would stay empty.
        strSQL = "Insert Into C" & posComID & " Select Max(InputID), TableNo From TableNoForOrder tOrder Group by TableNo; "
        dbUtil.sqlExecute(strSQL, objCnn)

        strSQL = "Insert Into A" & posComID & "(TableID, TransactionID, ComputerID, HasOrder, NoPrintBillDetail, NoCustomer, " & _
        " NoCustomerWhenOpen, OpenTime, IsSplitTransaction, MemberID, BeginTime, EndTime, PrintWarningTime, PrintBeginTime, CallForCheckBill) " & _
        "Select tOrder.TableNo as TableID, trans.TransactionID, trans.ComputerID, trans.HasOrder, " & _
        " trans.NoPrintBillDetail, trans.NoCustomer, trans.NoCustomerWhenOpen, trans.OpenTime, trans.IsSplitTransaction, trans.MemberDiscountID, " & _
        " trans.BeginTime, trans.EndTime, trans.PrintWarningTime, trans.PrintBeginTime, trans.CallForCheckBill " & _
        "From OrderTransactionFront trans, TableNoForOrder tOrder, TableNo tn ,C" & posComID & " ipt " & _
        "Where trans.TransactionID = tOrder.TransactionID AND trans.ComputerID = tOrder.ComputerID AND  " & _
        " tn.TableID = tOrder.TableNo AND ipt.TableNo = tOrder.TableNo AND ipt.InputID = tOrder.InputID AND  " & _
        " tn.Status = 1 And trans.Deleted = 0 And trans.TransactionStatusID = 1 "
        dbUtil.sqlExecute(strSQL, objCnn)

        Dim strOrdering As String
        Select Case orderingType
            Case 1 'Now
                strOrdering = ", IF (B.BeginTime IS NULL,1,0) as BeginTimeOrdering, IF (B.OpenTime Is NULL,1,0) as OpenTimeOrdering "
            Case Else
                strOrdering = " "
        End Select
        ' ISSplitTransaction is tested after the outer join, so tables with no transaction (B
        ' NULL) are kept and split ones are dropped.
        strSQL = "SELECT t.TableID, TableNumber, TableName, Capacity, t.Status, CurrentTransName, t.ZoneID, t.IsDummy, t.CurrentAccessComputer, B.* " & strOrdering & _
        "FROM TableZone tz JOIN TableNo t ON t.ZoneID = tz.ZoneID " & _
        " Left Outer Join A" & posComID & " B ON t.TableID = B.TableID " & _
        "Where t.Deleted = 0 AND (B.ISSplitTransaction = 0 Or B.ISSplitTransaction Is NULL) And "

        If zoneID = -1 Then
            strSQL = strSQL & " tz.ShopID = " & shopID
        Else
            strSQL = strSQL & " t.ZoneID = " & zoneID & " And tz.ShopID = " & shopID
        End If

        ' Without currentTransStatus, IsChange gives status 0 for a split and anything but 2 or 3
        ' otherwise, while combining allows status 0 or 1.
        If IsChange = True Then
            If isForSplit = False Then
                strSQL = strSQL & " AND t.Status NOT IN (2,3) "
            Else
                strSQL = strSQL & " AND t.Status IN (0) "
            End If
        Else
            strSQL = strSQL & " AND t.Status IN (0,1) "
        End If

        ' NULL-safe exclusion of the source transaction's own table, matching the one at 166.
        strSQL = strSQL & " AND ((B.TransactionID <> " & transID & " OR B.ComputerID <> " & transComID & ") OR " & _
                          "  (B.TransactionID IS NULL  AND B.ComputerID IS NULL)) "

        Select Case orderingType
            Case 1 'Now
                strSQL = strSQL & " Order by BeginTimeOrdering, OpenTimeOrdering, B.BeginTime, B.OpenTime, t.TableNumber, t.TableName, t.TableID; "
            Case Else
                strSQL = strSQL & " Order by t.TableNumber, t.TableName, t.TableID; "
        End Select
        GetTableForChangeOrCombineOld = dbUtil.List(strSQL, objCnn)

        Dim strSelectFromTempTable As String = "Select t.TableName, t.TableNumber, A.* " & _
        "From TableNo t, A" & posComID & " A Where t.TableID = A.TableID Order by t.TableNumber, t.TableName, t.TableID "
        ' Holds only the rows left in A, that is, status-1 transactions on status-1 tables.
        dtAllTableNoForOrder = dbUtil.List(strSelectFromTempTable, objCnn)

        strSQL = "Drop Table If Exists A" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Drop Table If Exists C" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)

    End Function

    ''' <summary>
    ''' Splits on commas, trims each piece, skips empty pieces and parses each as an Integer in the
    ''' invariant culture before rejoining with ", ". For example, " 4, 007,,+5 " becomes "4, 7, 5".
    ''' A non-numeric piece throws FormatException, a piece out of range throws OverflowException,
    ''' and input with no digits returns an empty string.
    ''' </summary>
    Private Shared Function ToTableIDList(ByVal groupOfTableID As String) As String
        Dim ids As New System.Collections.Generic.List(Of String)
        For Each part As String In groupOfTableID.Split(","c)
            Dim trimmed As String = part.Trim()
            If trimmed <> "" Then
                ids.Add(Integer.Parse(trimmed, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        Return String.Join(", ", ids)
    End Function
#End Region

#Region "Update NoSalemode (Before Send to check bill) to default saleMode"

    ''' <summary>
    ''' Sets SaleMode to toSaleMode on this transaction's OrderDetailFront rows that have SaleMode
    ''' 0, leaving all other sale modes unchanged. A second call finds no rows at 0 unless
    ''' toSaleMode is itself 0.
    ''' </summary>
    Public Shared Function UpdateZeroSaleModeInOrderToDefaultSaleMode(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
    ByVal toSaleMode As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update OrderDetailFront Set SaleMode = " & toSaleMode & " Where ComputerID = " & transComID & " AND TransactionID = " & transID & _
        " AND SaleMode = 0 "
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

#End Region

#Region "Comment (Scope 2)"
    ''' <summary>
    ''' Lists products for comment selection, left-joined to the main price for sale mode 1 whose
    ''' FromDate to ToDate range covers saleDate. saleDate is pasted into the SQL unchanged, so it
    ''' must already be a value MySQL can compare, quoted if it is a literal.
    ''' </summary>
    Public Shared Function ListComment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal commentDeptID As Integer, ByVal saleDate As String, _
    ByVal isFixComment As Boolean, ByVal commentForProductCode As String, ByVal isTransactionComment As Boolean) As DataTable
        Dim strSQL As String
        Dim wherePart1 As String
        Dim wherePart2 As String
        ' Transaction comments are the products with ProductSet 16, and item comments are all
        ' other ProductSet values.
        If isTransactionComment Then
            wherePart1 = " AND p.ProductSet = " & 16 & " "
        Else
            wherePart1 = " AND p.ProductSet <> " & 16 & " "
        End If

        ' An empty product code forces the non-fixed branch, even when isFixComment was passed
        ' True.
        If commentForProductCode = "" Then
            isFixComment = False
        End If

        ' commentDeptID 0 ignores department and fixed comments. It requires ProductSet 0 and a
        ' non-zero CommRate, and unlike the other branches it does not check ProductActivate.
        If commentDeptID = 0 Then
            ' The price conditions sit in the ON clause, so a product with no matching price row
            ' is still listed with a NULL ProductPrice and PriceRemark.
            strSQL = "Select p.*, pp.ProductPrice, pp.PriceRemark From Products p LEFT OUTER JOIN ProductPrice pp " & _
            " ON p.ProductID = pp.ProductID AND pp.MainPrice = 1 AND pp.FromDate <= " & saleDate & " AND  pp.ToDate >= " & saleDate & _
            " AND pp.SaleMode = 1" & _
            " Where p.Deleted = 0 AND  (p.ProductExpireDateTime > " & saleDate & " OR p.ProductExpireDateTime IS NULL) AND p.ProductSet = 0 AND  p.CommRate <> 0 " & wherePart1 & "Order by ProductOrdering, ProductCode, ProductName "
        Else
            Dim strDeptID As String
            ' commentDeptID -1 adds no department filter, and any other value restricts to that
            ' ProductDeptID.
            If commentDeptID = -1 Then
                strDeptID = " "
            Else
                strDeptID = " AND ProductDeptID = " & commentDeptID & " "
            End If

            ' Non-fixed comments list every active, non-deleted, unexpired product in the
            ' department filter.
            If isFixComment = False Then
                strSQL = "Select p.*, pp.ProductPrice, pp.PriceRemark From Products p LEFT OUTER JOIN ProductPrice pp " & _
                         " ON p.ProductID = pp.ProductID AND pp.MainPrice = 1 AND pp.FromDate <= " & saleDate & " AND  pp.ToDate >= " & saleDate & _
                         " AND pp.SaleMode = 1" & _
                         " Where ProductActivate = 1 AND Deleted = 0 AND  (p.ProductExpireDateTime > " & saleDate & " OR p.ProductExpireDateTime IS NULL) " & _
                         strDeptID & wherePart1 & "Order by ProductOrdering, ProductCode, ProductName "
            Else
                ' The fixed-comment branch inner-joins ProductFixCommentData, so only products
                ' whose code is listed as a CommentCode for commentForProductCode are returned.
                ' The code passes through ReplaceSuitableStringForSQL before being quoted into the
                ' SQL.
                wherePart2 = pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(commentForProductCode)
                strSQL = "Select p.*, pp.ProductPrice, pp.PriceRemark From Products p JOIN ProductFixCommentData pf ON " & _
                " p.ProductCode = pf.CommentCode AND pf.ProductCode = '" & wherePart2 & "' " & _
                " LEFT OUTER JOIN ProductPrice pp ON p.ProductID = pp.ProductID AND pp.MainPrice = 1 AND pp.FromDate <= " & saleDate & " AND  pp.ToDate >= " & saleDate & _
                " AND pp.SaleMode = 1" & _
                " Where ProductActivate = 1 AND Deleted = 0 AND  (p.ProductExpireDateTime > " & saleDate & " OR p.ProductExpireDateTime IS NULL) " & _
                strDeptID & wherePart1 & "Order by ProductOrdering, ProductCode, ProductName "
            End If

        End If
        ListComment = dbUtil.List(strSQL, objCnn)
    End Function

    'Check to see this command in product fix comment 
    Public Shared Function IsThisProductFixComment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal commentForProductCode As String) As Boolean
        Dim strSQL As String
        Dim tmpReturnData As DataTable
        strSQL = "Select * From ProductFixCommentData Where ProductCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(commentForProductCode) & "' "
        tmpReturnData = dbUtil.List(strSQL, objCnn)
        ' Returns True as soon as one or more ProductFixCommentData rows carry this ProductCode,
        ' and False when none do.
        If tmpReturnData.Rows.Count = 0 Then
            IsThisProductFixComment = False
        Else
            IsThisProductFixComment = True
        End If
    End Function
#End Region

End Class
