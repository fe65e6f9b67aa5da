#Region "Import"

Imports POSMySQL.POSControl
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeUtil.pRoMiSeUtil

#End Region

''' <summary>
''' class execute with all SQL Command For Transaction
''' </summary>
Partial Class POSTransactionSQL

#Region "Close yesterday not close session on front"

    ''' <summary>
    ''' Closes every still-open end-day row of the shop whose SessionDate is strictly before
    ''' curDate, stamping it with the given staff, computer and time. Rows dated curDate or later
    ''' stay open, so a session opened today is never closed here. The result is whatever sqlExecute
    ''' returns for the update.
    ''' </summary>
    Public Shared Function CloseYesterdaySessionEndDayForShop(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal curDate As Date, ByVal endDayComID As Integer, ByVal closeStaffID As Integer, ByVal closeTime As Date) As Integer

        Dim sql As String
        sql = "Update SessionEndDayDetail Set EndDayStaffID = " & closeStaffID & ", IsEndDay = 1, " & _
        " EndDayDateTime = " & FormatDateTimeForMySQL(closeTime) & _
        ", EndDayComputerID = " & endDayComID & " Where ProductLevelID = " & shopID & _
        " AND IsEndDay = 0 AND SessionDate < " & FormatDateForMySQL(curDate)
        CloseYesterdaySessionEndDayForShop = dbUtil.sqlExecute(sql, objCnn)
    End Function

#End Region

#Region "Search product over all active session on front"

    ''' <summary>
    ''' Two selects are joined by UNION. The first returns catalogue lines named from Products. The
    ''' second returns free-text lines with ProductID 0, whose OtherFoodName is aliased to
    ''' ProductName so the final Order by sorts both halves together. saleDate goes into the SQL
    ''' unquoted, so the caller must pass a ready SQL date literal.
    ''' </summary>
    Public Shared Function SearchProductInOrderDetailFront(ByVal dbUtil As CDBUtil, _
        ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal groupOfSearchProductID As String, _
        ByVal OtherProductName As String, ByVal shopID As Integer, ByVal saleDate As String) As Data.DataTable

        ' An empty list would leave IN () in the SQL, which is a syntax error. The -1 keeps the
        ' first half valid.
        If groupOfSearchProductID = "" Then groupOfSearchProductID = "-1"
        Dim sql As String
        ' The inner join on Products with ProductID <> 0 keeps this half to catalogue lines only.
        ' The second half takes only ProductID 0, so the two halves never return the same line. An
        ' empty OtherProductName gives Like '%', which matches every free-text line with a
        ' non-null name on that date.
        sql = "Select ot.TransactionID, ot.ComputerID, od.OrderDetailID, ot.SaleMode, ot.TransactionName," & _
        " ot.QueueName, od.ProductID, " & _
        " od.Amount, od.Price, od.SubmitOrderDateTime, od.OrderStatusID, od.NoPrintBill, " & _
    " od.OrderStaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName, od.OrderComputerID, " & _
    " c.ComputerName, p.ProductName, ot.TableID, t.TableName From OrderTransactionFront ot" & _
    " INNER JOIN OrderDetailFront od " & _
    " ON ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID" & _
    " INNER JOIN Products p " & _
    " ON od.ProductID = p.ProductID AND od.ProductID <> 0" & _
    " LEFT OUTER JOIN Staffs s " & _
    " ON od.OrderStaffID = s.StaffID" & _
    " LEFT OUTER JOIN ComputerName c " & _
    " ON od.OrderComputerID = c.ComputerID" & _
    " LEFT OUTER JOIN TableNo t " & _
    " ON ot.TableID = t.TableID" & _
    " Where od.ProductID IN (" & groupOfSearchProductID & ")" & _
    " AND ot.SaleDate = " & saleDate & " " & _
    " UNION Select ot.TransactionID, ot.ComputerID, od.OrderDetailID, ot.SaleMode, ot.TransactionName," & _
        " ot.QueueName, od.ProductID, " & _
        " od.Amount, od.Price, od.SubmitOrderDateTime, od.OrderStatusID, od.NoPrintBill, " & _
    " od.OrderStaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName, od.OrderComputerID, " & _
    " c.ComputerName, od.OtherFoodName as ProductName, ot.TableID, t.TableName From OrderTransactionFront ot" & _
    " INNER JOIN OrderDetailFront od " & _
    " ON ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID" & _
    " LEFT OUTER JOIN Staffs s " & _
    " ON od.OrderStaffID = s.StaffID" & _
    " LEFT OUTER JOIN ComputerName c " & _
    " ON od.OrderComputerID = c.ComputerID" & _
    " LEFT OUTER JOIN TableNo t " & _
    " ON ot.TableID = t.TableID" & _
    " Where od.ProductID = 0 AND od.OtherFoodName Like '" & ReplaceSuitableStringForSQL(OtherProductName) & "%'" & _
    " AND ot.SaleDate = " & saleDate & _
    " Order by ProductName, TableName, SubmitOrderDateTime "
        Return dbUtil.List(sql, objCnn)
    End Function

#End Region

#Region "9. Order Book POS"

    ''' <summary>
    ''' Returns the order lines recorded under one order book number and order number for a sale
    ''' date, ordered by detail id. The inner join to OrderBookRecordFront keeps only lines that
    ''' have a book record for the same transaction, computer and detail. Products is an outer join,
    ''' so ProductID 0 lines are kept with a null ProductName and their OtherFoodName returned in
    ''' its own column.
    ''' </summary>
    Public Shared Function SearchOrderBookRecordFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal bookNumber As String, ByVal orderNo As Integer, ByVal saleDate As String) As DataTable
        Dim sqlStrComm As String
        sqlStrComm = "Select ob.*, od.ProductID, od.Amount, od.Price, od.SubmitOrderDateTime, " & _
        " od.OrderStaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName, od.OrderComputerID, " & _
        " c.ComputerName, p.ProductName, od.OtherFoodName, od.OrderStatusID, od.NoPrintBill, " & _
        " ot.TransactionName, ot.QueueName, ot.TableID, t.TableName, ot.SaleMode" & _
        " From OrderDetailFront od" & _
        " INNER JOIN OrderTransactionFront ot " & _
        " ON  ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID" & _
        " INNER JOIN OrderBookRecordFront ob " & _
        " ON  ob.TransactionID = od.TransactionID AND ob.ComputerID = od.ComputerID AND " & _
        " ob.OrderDetailID = od.OrderDetailID" & _
        " LEFT OUTER JOIN Products p " & _
        " ON od.ProductID = p.ProductID" & _
        " LEFT OUTER JOIN Staffs s " & _
        " ON od.OrderStaffID = s.StaffID" & _
        " LEFT OUTER JOIN ComputerName c " & _
        " ON od.OrderComputerID = c.ComputerID" & _
        " LEFT OUTER JOIN TableNo t " & _
        " ON ot.TableID = t.TableID" & _
        " Where ob.OrderNumber = " & orderNo & _
        " AND ob.OrderBookNo = '" & ReplaceSuitableStringForSQL(bookNumber) & "' AND " & _
        " ot.SaleDate = " & saleDate & " Order by ob.OrderDetailID "
        Return dbUtil.List(sqlStrComm, objCnn)
    End Function

#End Region

#Region "5. Reserve table queue"

    ''' <summary>
    ''' Finds a bill from its receipt reference and returns it through transID and transComID. The
    ''' first pass searches DepositTransaction when docType is 61, otherwise OrderTransaction. The
    ''' second pass searches OrderTransactionFront. All six receipt fields must match. If several
    ''' rows match, only the first is used. When neither pass finds a row, both outputs are -1 and
    ''' the result is False.
    ''' </summary>
    Public Shared Function GetTransactionIDComputerIDFromBarCodeReference(ByVal dbutil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal docType As Integer, ByVal closeComID As Integer, ByVal receiptYear As Integer, ByVal receiptMonth As Integer, ByVal receiptID As Integer, ByVal saleMode As Integer, ByRef transID As Integer, ByRef transComID As Integer) As Boolean
        Dim mytable As New DataTable
        Dim sql, tableName As String
        For i As Integer = 0 To 1
            If i = 0 Then
                If docType = 61 Then
                    ' The spaces around each table name matter, because the name is joined
                    ' straight between "From" and "Where".
                    tableName = " DepositTransaction "
                Else
                    tableName = " OrderTransaction "
                End If
            Else
                tableName = " OrderTransactionFront "
            End If
            sql = "Select TransactionID, ComputerID, SaleMode From " & tableName & "Where ReceiptYear = " & receiptYear & _
            " AND ReceiptMonth = " & receiptMonth & " AND ReceiptID = " & receiptID & " AND " & _
            " CloseComputerID = " & closeComID & " AND DocType = " & docType & _
            " AND SaleMode = " & saleMode
            mytable = dbutil.List(sql, objCnn)
            ' Leaving the loop keeps the rows found in the first pass. Without it, the second pass
            ' would overwrite mytable, possibly with an empty result.
            If mytable.Rows.Count <> 0 Then Exit For
        Next i
        If mytable.Rows.Count = 0 Then
            transID = -1
            transComID = -1
            GetTransactionIDComputerIDFromBarCodeReference = False
        Else
            transID = CInt(mytable.Rows(0)("TransactionID"))
            transComID = CInt(mytable.Rows(0)("ComputerID"))
            GetTransactionIDComputerIDFromBarCodeReference = True
        End If
    End Function

    ''' <summary>
    ''' Deletes print job rows dated strictly before beforeDate from five tables, then from the two
    ''' KDS tables by KDSDate. beforeDate is inserted unquoted and must be a SQL date literal. The
    ''' five deletes run one by one with no transaction, so a failure part way leaves the earlier
    ''' tables already cleared.
    ''' </summary>
    Public Shared Function ClearDataInPrintJobOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal beforeDate As String) As Integer
        Dim sql As String
        sql = "Delete From PrintJobOrderDetail Where SaleDate < " & beforeDate
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Delete From PrintJobOrderDetailFront Where SaleDate < " & beforeDate
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Delete From PrintJobOrderLineDetail Where SaleDate < " & beforeDate
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Delete From PrintJobOrderLineDetailFront Where SaleDate < " & beforeDate
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Delete From PrintJobOrderPrintNo Where SaleDate < " & beforeDate
        dbUtil.sqlExecute(sql, objCnn)

        'clear data in KDS
        Try
            ' Any exception from these two KDS deletes is discarded, so the method still ends
            ' normally. An exception in the five deletes above is not caught and reaches the
            ' caller.
            sql = "Delete From KDS_PrintJobOrderDetail Where KDSDate < " & beforeDate
            dbUtil.sqlExecute(sql, objCnn)

            sql = "Delete From KDS_PrintJobOrderDetailFront Where KDSDate < " & beforeDate
            dbUtil.sqlExecute(sql, objCnn)
        Catch ex As Exception

        End Try
    End Function

#End Region

#Region "E-Voucher Product"

    ''' <summary>
    ''' Returns True when any line of the bill has a product with a row in ProductEVoucherSetting.
    ''' An empty groupOfOrderID checks the whole bill. Otherwise the check is limited to that comma
    ''' list of OrderDetailID values.
    ''' </summary>
    Public Shared Function IsTransactionHasEVoucherProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As Boolean
        Dim sql As String
        sql = "Select OrderDetailID From OrderDetailFront od, ProductEVoucherSetting pv" & _
                 " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
                 " AND od.ProductID = pv.ProductID "
        If groupOfOrderID <> "" Then
            sql = sql & " AND od.OrderDetailID IN (" & groupOfOrderID & ") "
        End If
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        If mytable.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' A line counts as a return order when its SubRoomID is above 0. One such line is enough.
    ''' </summary>
    Public Shared Function IsTransactionHasReturnOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim sql As String
        'check transaction has return order not.
        sql = "Select OrderDetailID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
        " AND SubRoomID > 0"
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        If mytable.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when at least one document exists for this inventory on docDate with
    ''' DocumentTypeID 24, 30 or 7 and DocumentStatus 2.
    ''' </summary>
    Public Shared Function HasStockCountDocument(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal invID As Integer, ByVal docDate As String) As Boolean
        Dim sql As String
        Dim mytable As DataTable

        'check count document not
        sql = "Select DocumentID, ShopID From Document Where DocumentDate = " & docDate & " AND" & _
           " ProductLevelID = " & invID & " AND  DocumentTypeID IN (24,30,7) AND DocumentStatus = 2 "
        mytable = dbUtil.List(sql, objCnn)
        If mytable.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "Melvilor Feature"

    ''' <summary>
    ''' Reads the per-QDDID totals of both bills before deleting their OptionID 0 rows, then writes
    ''' the totals back under the target bill only. The read must come first, or the totals would be
    ''' lost. For example, QDDID 3 with value 2 on the source and 4 on the target leaves one row
    ''' with value 6 on the target. The steps run without a database transaction.
    ''' </summary>
    Public Shared Function Melvilor_CombineQuestionDefineDetailForConbineTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
        'when combine table, question define table will also be combined.
        'the value is accumulate.
        Dim sql As String
        sql = "Select QDDID, Sum(QDVValue) as QDVValue From QuestionDefineDetail Where ((TransactionID = " & _
        fromTransID & " AND ComputerID = " & fromTransComID & ") OR " & _
        " (TransactionID = " & toTransID & " AND ComputerID = " & toTransComID & _
        ")) AND OptionID = 0 Group By QDDID "
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        sql = "Delete From QuestionDefineDetail Where ((TransactionID = " & fromTransID & " AND ComputerID = " & _
        fromTransComID & ") OR " & _
        " (TransactionID = " & toTransID & " AND ComputerID = " & toTransComID & _
        ")) AND OptionID = 0 "
        dbUtil.sqlExecute(sql, objCnn)

        For i As Integer = 0 To mytable.Rows.Count - 1
            ' Only totals above zero are written back, so a QDDID whose total is zero or less is
            ' gone after the delete.
            If mytable.Rows(i)("QDVValue") > 0 Then
                sql = "Insert INTO QuestionDefineDetail(TransactionID, ComputerID, QDDID, QDVValue)" & _
                 " VALUES (" & toTransID & ", " & toTransComID & ", " & mytable.Rows(i)("QDDID") & ", " & mytable.Rows(i)("QDVValue") & ")"
                dbUtil.sqlExecute(sql, objCnn)
            End If
        Next

    End Function

    ''' <summary>
    ''' Deleting first makes a repeat call leave a single row instead of piling up. The delete
    ''' removes every row of the bill, whatever its QDDID or OptionID. The insert copies NoCustomer
    ''' into QDDID 3. If the bill is not in OrderTransactionFront, nothing is inserted and the bill
    ''' ends with no rows.
    ''' </summary>
    Public Shared Function Melvilor_InsertQuestionDefineDetailForNewTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        'when new transaction, insert number of customer in question define detail.
        'number customer already got by OrderTransactionFront table, so only update into QuestionDefineDetail.
        Dim sql As String
        sql = "Delete From QuestionDefineDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID & " "
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Insert INTO QuestionDefineDetail(TransactionID, ComputerID, QDDID, QDVValue)" & _
        " Select TransactionID, ComputerID, 3, NoCustomer From OrderTransactionFront Where" & _
        " TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Removes every row of the bill, whatever its QDDID or OptionID.
    ''' </summary>
    Public Shared Function Melvilor_DeleteQuestionDefineDetailForDeleteTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        'Delete qdd.
        Dim sql As String
        sql = "Delete From QuestionDefineDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID & " "
        dbUtil.sqlExecute(sql, objCnn)
    End Function

#End Region

#Region "move transaction"
    ''' <summary>
    ''' Both updates run inside objTrans, so the caller decides whether both are committed or rolled
    ''' back together. cancelDateTime is inserted unquoted and must be a SQL datetime literal. The
    ''' result is that of the header update.
    ''' </summary>
    Public Shared Function CancelAllOrderInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal transStatusID As Integer, ByVal staffID As Integer, ByVal cancelDateTime As String, ByVal cancelReason As String) As Integer
        Dim sql As String

        ' Every line of the bill gets OrderStatusID 4, whatever its current status.
        sql = " Update OrderDetailFront Set OrderStatusID = " & 4 & ", VoidStaffID = " & staffID & _
        " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        ' AlreadyExportToHQ is reset to 0, so the cancelled header is flagged again as not
        ' exported.
        sql = "Update OrderTransactionFront Set TransactionStatusID = " & transStatusID & " , VoidStaffID = " & staffID & _
        ", UpdateDate = " & cancelDateTime & ", VoidTime = " & cancelDateTime & ", " & _
        "  VoidReason = '" & ReplaceSuitableStringForSQL(cancelReason) & "', AlreadyExportToHQ = 0" & _
        " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function
#End Region

#Region "Log In/Log Out time"
    ''' <summary>
    ''' Before inserting, this removes any open login row for the same computer, program type and
    ''' sale date, whichever staff it belongs to. A new login therefore replaces an unfinished one
    ''' on that computer. saleDate and logInTime are inserted unquoted as SQL literals.
    ''' </summary>
    Public Shared Function InsertStaffLogInDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal comID As Integer, ByVal saleDate As String, ByVal logInTime As String, ByVal programType As Integer) As Integer
        Dim sql As String
        sql = "Delete From StaffLogInOutTime Where ComputerID = " & comID & " AND ProgramTypeID = " & programType & " AND " & _
        " SaleDate = " & saleDate & " AND LogOutTime IS NULL "
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Insert INTO StaffLogInOutTime(StaffID, ComputerID, SaleDate, LogInTime, ProgramTypeID) VALUES(" & staffID & ", " & _
        comID & ", " & saleDate & ", " & logInTime & "," & programType & ") "
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    Public Shared Function UpdateStaffLogOutDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal comID As Integer, ByVal saleDate As String, ByVal logoutTime As String, ByVal programType As Integer) As Integer
        Dim sql As String
        ' Only open rows of this staff on this computer, program and date get the logout time.
        ' Rows already closed keep their time, and if none is open nothing changes.
        sql = " Update StaffLogInOutTime Set LogOutTime = " & logoutTime & " Where ComputerID = " & comID & _
        " AND ProgramTypeID = " & programType & " AND SaleDate = " & saleDate & " AND " & _
        " StaffID = " & staffID & " AND LogOutTime Is NULL "
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    Public Shared Function ListStaffLogInButNotOutDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffID As Integer, ByVal saleDate As String, ByVal programType As Integer) As DataTable
        Dim sql As String
        ' The query below filters on SaleDate, so the column is added first on a database that
        ' lacks it.
        If Not IsFieldNameExist(dbUtil, objCnn, "StaffLogInOutTime", "SaleDate") Then
            sql = "ALTER TABLE StaffLogInOutTime ADD SaleDate date NULL After LogOutTime;"
            dbUtil.sqlExecute(sql, objCnn)
        End If

        ' The inner join with ComputerName drops login rows whose computer has no ComputerName
        ' row. The newest login comes first.
        sql = "Select s.*, c.ComputerName From StaffLogInOutTime s, ComputerName c" & _
        " Where s.ComputerID = c.ComputerID AND s.ProgramTypeID = " & programType & _
        " AND  s.StaffID = " & staffID & " AND s.LogOutTime Is NULL" & _
        " AND SaleDate = " & saleDate & _
        " Order by LogInTime DESC "
        Return dbUtil.List(sql, objCnn)
    End Function

    Public Shared Function DeleteStaffLogInOutTimeAfter1Month(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal currentDate As Date) As Integer
        ' AddMonths(-1) moves back one calendar month and clamps the day. For example, the 31st of
        ' a month whose previous month has 30 days gives the 30th. Rows with a null SaleDate never
        ' match the comparison and are kept.
        Dim sql As String = "Delete From StaffLogInOutTime Where SaleDate < " & FormatDateForMySQL(currentDate.AddMonths(-1))
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

#End Region

#Region "Currency"

    Public Shared Function ResetCurrentReceiptNoForSyreBexIndo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
      ByVal transComID As Integer, ByVal fSystemType As Integer) As Integer
        Dim sql As String
        ' The DocumentType conditions sit in the ON clause, so they only pick which header row
        ' joins. A bill with no matching type is still returned, with a null DocumentTypeHeader. A
        ' bill whose ReceiptID is 0 returns no row.
        sql = "Select dt.DocumentTypeHeader, ot.DocType, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID From " & _
        "OrderTransactionFront ot LEFT OUTER JOIN DocumentType dt ON " & _
        " ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 "
        ' fSystemType 0 takes the header defined for ComputerID 0 and ShopID 0. Any other value
        ' takes the header defined for the computer that closed the bill.
        If fSystemType = 0 Then
            sql = sql & " AND dt.ComputerID = 0 AND dt.ShopID = 0 "
        Else
            sql = sql & " AND dt.ShopID = 0 AND dt.ComputerID = ot.CloseComputerID "
        End If
        sql = sql & " Where ot.TransactionID = " & transID & " AND ot.ComputerID = " & transComID & " AND ot.ReceiptID <> 0 "
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        Dim transNote As String
        If mytable.Rows.Count <> 0 Then
            ' CStr on DBNull throws InvalidCastException, so a missing header becomes an empty
            ' string before GetReceiptHeader is called.
            If IsDBNull(mytable.Rows(0)("DocumentTypeHeader")) Then mytable.Rows(0)("DocumentTypeHeader") = ""
            transNote = "From Receipt = " & GetReceiptHeader(CStr(mytable.Rows(0)("DocumentTypeHeader")), CInt(mytable.Rows(0)("ReceiptYear")), CInt(mytable.Rows(0)("ReceiptMonth")), CStr(mytable.Rows(0)("ReceiptID")))
        Else
            transNote = ""
        End If

        ' Clears the receipt number and closing computer, and replaces TransactionNote rather than
        ' adding to it. When no receipt was found, the note is overwritten with an empty string.
        sql = "Update OrderTransactionFront Set ReceiptYear = 0, ReceiptMonth = 0, ReceiptID = 0, CloseComputerID = 0, TransactionNote = '" & ReplaceSuitableStringForSQL(transNote) & "' Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

#End Region

#Region "When End Day, move all record in front which is not closed to next day"
    ''' <summary>
    ''' Both updates use objTrans, so bills and sessions move together or not at all. AddDays(1)
    ''' rolls over month and year ends. The bill update moves every bill of the shop on that sale
    ''' date, whatever its status. Only staff sessions with no EndTime are moved.
    ''' </summary>
    Public Shared Function MoveAllTransactionDataInFrontToNextDayForEndDay(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal shopID As Integer, ByVal currentSaleDate As Date) As Integer
        Dim sql As String
        Dim fromDate As String = FormatDateForMySQL(currentSaleDate)
        Dim toDate As String = FormatDateForMySQL(currentSaleDate.AddDays(1))

        sql = "Update OrderTransactionFront Set SaleDate = " & toDate & " Where SaleDate = " & fromDate & " AND ShopID = " & shopID
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        sql = "Update StaffWorkingSession Set SessionDate = " & toDate & " Where SessionDate = " & fromDate & " AND ProductLevelID = " & shopID & " AND EndTime IS NULL "
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function
#End Region

#Region "Manage long term product"
    Public Shared Function HasMoveTableTransactionStatusWithReceiptNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As Boolean
        Dim sql As String
        ' Returns True when at least one bill of the shop on that date has a receipt number and
        ' TransactionStatusID 7.
        sql = "Select TransactionID, ComputerID From OrderTransaction Where SaleDate = " & saleDate & " AND ShopID = " & shopID & " AND ReceiptID <> 0 AND TransactionStatusID = 7 "
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        If mytable.Rows.Count = 0 Then Return False Else Return True
    End Function
#End Region

#Region "Get max date time of print bill detail"

    Public Shared Function GetLastPrintBillDetailDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Date
        'billprint time is stored in VoidTime column of OrderTransactionFront table
        Dim sql As String
        sql = "Select VoidTime From OrderTransactionFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        ' A missing bill and a null VoidTime both give New Date, which is Date.MinValue, so
        ' callers must treat that value as no time.
        If mytable.Rows.Count = 0 Then
            Return New Date
        Else
            If IsDBNull(mytable.Rows(0)("VoidTime")) Then
                Return New Date
            Else
                Return CDate(mytable.Rows(0)("VoidTime"))
            End If
        End If
    End Function

    Public Shared Function GetMaxSubmitOrderDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Date
        Dim sql As String
        ' An aggregate without GROUP BY always returns one row in MySQL. A bill with no lines
        ' therefore comes back as a single NULL, handled by the IsDBNull branch, and the result is
        ' Date.MinValue.
        sql = "Select Max(SubmitOrderDateTime) as MaxSubmitDateTime From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim mytable As DataTable = dbUtil.List(sql, objCnn)
        If mytable.Rows.Count = 0 Then
            Return New Date
        Else
            If IsDBNull(mytable.Rows(0)("MaxSubmitDateTime")) Then
                Return New Date
            Else
                Return CDate(mytable.Rows(0)("MaxSubmitDateTime"))
            End If
        End If
    End Function

#End Region

End Class
