' Shared query and update helpers for POS transactions, each building SQL text by concatenation
' and running it through the passed CDBUtil on the caller's MySqlConnection. Readers return a
' DataTable or pull one value from the first row, mapping no row or a database NULL to Nothing, 0
' or an empty table; writers return whatever sqlExecute returns. The methods share no state and
' need no call order; several writers first check that their table exists and quietly do nothing
' when it does not.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient

Partial Class POSTransactionSQL

#Region "Misc information"

    ''' <summary>
    ''' Lấy Max Change Date Time của thay đổi lịch sử Quantity của Order 
    ''' </summary>
    Public Shared Function GetMaxHistoryOfChangeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Date

        ' Max over zero matching rows still yields one row holding NULL, so the NULL check below
        ' is the usual "no history" path; returning Nothing from a Date function gives the default
        ' Date value, not a null.
        Dim strSQL As String = "Select Max(ChangeDateTime) as MaxChangeDateTime"
        strSQL &= " From HistoryOfChangeDetailSubmitOrder"
        strSQL &= " Where TransactionID = " & transID & " AND ComputerID = " & transComID

        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then Return Nothing

        If IsDBNull(dt.Rows(0)("MaxChangeDateTime")) Then Return Nothing

        Return dt.Rows(0)("MaxChangeDateTime")
    End Function

    Public Shared Function GetNumberOfNotSyncPickTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As Integer

        Dim strSQL As String
        ' shopID is matched against ProductLevelID, and saleDate is spliced in unquoted, so the
        ' caller must pass it already formatted as a SQL literal.
        strSQL = "Select Count(*) as NumRow From PickTransactionDetail Where ProductLevelID = " & shopID & " AND SaleDate = " & saleDate & " AND AlreadySyncData = 0 "
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then Return 0

        If IsDBNull(dt.Rows(0)("NumRow")) Then Return 0

        ' Count(*) always returns a row, and the count comes back as an Object that is converted
        ' implicitly to Integer on return.
        Return dt.Rows(0)("NumRow")

    End Function

    Public Shared Function GetLastTransactionOfSaleDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable

        ' Only transactions with a receipt number (ReceiptID <> 0) count; sorting by PaidTime
        ' descending with Limit 0, 1 leaves at most the latest paid one, or an empty table when
        ' none exists.
        Dim strSql As String = "Select * From OrderTransaction Where ShopID = " & shopID &
                               " AND SaleDate = " & saleDate & " AND ReceiptID <> 0 Order By PaidTime DESC Limit 0, 1 "

        Return dbUtil.List(strSql, objCnn)

    End Function

    Public Shared Function UpdateTransactionForDummyBackSale(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer,
                                                          ByVal paidTime As String, ByVal receiptYear As Integer, ByVal receiptMonth As Integer,
                                                          ByVal sessionID As Integer, ByVal closeComputerID As Integer) As Integer

        Dim strSQL As String
        ' paidTime is concatenated without quotes, so it must already be a SQL datetime literal or
        ' expression.
        strSQL = "Update OrderTransaction Set PaidTime = " & paidTime
        strSQL &= ", ReceiptYear = " & receiptYear & ", ReceiptMonth = " & receiptMonth
        ' Besides moving the transaction into the given receipt period and session, this clears
        ' TransactionName and ReferenceNo and sets CallForCheckBill to -1 for the one row keyed by
        ' TransactionID and ComputerID.
        strSQL &= ", SessionID = " & sessionID & ", ClosecomputerID = " & closeComputerID & ", TransactionName = '', ReferenceNo = '', CallForCheckBill = -1 Where TransactionID = " & transID
        strSQL &= " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Sub GetTransactionOpenTimeAndTotalPrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByRef openTime As Date, ByRef totalPrice As Decimal)
        Dim strSql As String = "Select Min(ot.OpenTime) as OpenTime, Sum(od.Amount * od.Price) as TotalPrice"
        strSql &= " From OrderTransactionFront ot LEFT OUTER JOIN OrderDetailFront od ON  ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID AND od.OrderStatusID IN (1,2,5)"
        strSql &= " Where ot.TransactionID = " & transID & " AND ot.ComputerID = " & transComID

        Dim dt As DataTable = dbUtil.List(strSql, objCnn)
        ' The ByRef outputs are reset first, so callers get defined values even when the query
        ' returns no row.
        openTime = Nothing
        totalPrice = 0
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)("TotalPrice")) Then totalPrice = dt.Rows(0)("TotalPrice")
            If Not IsDBNull(dt.Rows(0)("OpenTime")) Then openTime = dt.Rows(0)("OpenTime")
        End If

    End Sub


#Region "Table BarCode"
    Public Shared Function GetTableBarCodeMapping(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableBarCode As String, ByVal shopID As Integer) As DataTable
        ' A barcode maps only when the mapping, its table and the table's zone are all undeleted
        ' and the zone belongs to shopID; the barcode text goes through
        ' ReplaceSuitableStringForSQL before being quoted.
        Dim strSql As String = "Select t.*, tb.TableBarCode, tb.TableBarCodeID, tb.MaximumNoOfOrderInProcess From TableBarCodeForOrderMapping tb, TableNo t, TableZone tz"
        strSql &= " Where tb.TableID = t.TableID AND t.ZoneID = tz.ZoneID AND tz.ShopID = " & shopID & " AND t.Deleted = 0 AND tz.Deleted = 0 AND tb.Deleted = 0 AND " &
            " tb.TableBarCode = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(tableBarCode) & "' "
        ' Any exception yields an empty table, so a caller cannot tell a failed query from a
        ' barcode with no mapping.
        Try
            Return dbUtil.List(strSql, objCnn)
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function

    Public Shared Function GetTableBarCodeShopProperty(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As DataTable
        ' The shop is matched on ProductLevelID; as with the mapping lookup, an exception comes
        ' back as an empty table.
        Dim strSql As String = "Select * From TableBarCodeForOrderProperty Where ProductLevelID = " & shopID

        Try
            Return dbUtil.List(strSql, objCnn)
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function
#End Region

    Public Shared Function InsertLog_SynTrans(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal syncType As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal syncStatus As Integer, ByVal logNote As String) As String
        Dim strSql As String
        ' When Log_SyncTranFront is absent nothing is written and an empty string is returned
        ' instead of a LogID.
        If POSDBSQLFront.POSUtilSQL.IsTableExist(dbUtil, objCnn, "Log_SyncTranFront") = False Then
            Return ""
        End If
        Dim newGUID As String = POSDBSQLFront.POSUtilSQL.CreateNewGUID()
        Dim dateTimeValue As String
        Dim tranKey As String = pRoMiSeUtil.pRoMiSeUtil.CreateTransKeyForSyncLog(transID, transComID)

        ' InsertDate comes from the database server's clock rather than the local machine, and the
        ' formatted value is spliced in as is.
        dateTimeValue = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(dbUtil, objCnn))
        strSql = "Insert INTO Log_SyncTranFront(LogID, LogSyncType, TransactionID, ComputerID, TranKey, SyncStatus, LogNote, InsertDate) VALUES('" &
             pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(newGUID) & "', " & syncType & ", " & transID & ", " & transComID & ", '" & tranKey & "', " & syncStatus & ", '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(logNote) & "', " & dateTimeValue & ")"
        ' The sqlExecute result is not checked; the new GUID is returned whatever the insert
        ' reports.
        dbUtil.sqlExecute(strSql, objCnn)
        Return newGUID
    End Function
#End Region

#Region "E-Receipt Journal"

    Public Shared Function ListTransactionNotPrintReceiptHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Dim strSql As String
        ' The DocumentType join uses the closing computer, language 1 and shop 0; being an outer
        ' join, a missing document type gives a NULL header but keeps the transaction.
        strSql = "Select ot.TransactionID, ot.ComputerID, dt.DocumentTypeHeader, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID, " &
            " ot.SaleDate, ot.PaidTime, ot.SaleMode, ot.PaidStaffID, ot.CloseComputerID From OrderTransaction ot LEFT OUTER JOIN DocumentType dt ON ot.DocType = dt.DocumentTypeID AND " &
            " ot.CloseComputerID = dt.ComputerID AND dt.LangID = 1 AND dt.ShopID = 0 " &
            " LEFT OUTER JOIN HistoryOfPrintBillDetail hp ON ot.TransactionID = hp.TransactionID AND ot.ComputerID = hp.ComputerID AND " &
            " hp.FrontFunctionID = " & FrontFunctionEnum.PrintReceipt &
            " Where ot.TransactionStatusID = " & TransactionStatusEnum.Paid & " AND ot.ShopID = " & shopID & " AND " &
            " ot.SaleDate = " & saleDate & " AND ot.ReceiptID <> 0 AND hp.FrontFunctionID IS NULL" &
            " Order By PaidTime, CloseComputerID, ReceiptID, ComputerID, TransactionID "

        Return dbUtil.List(strSql, objCnn)

    End Function

    ' hiển thị những transaction đã khóa hoá đơn tính tiền thành công, nhưng lại không tìm thấy thông tin trong bảng thống kê EPrintReceiptTransactionDetail
    ' Lập kết quả check trên EJournal
    Public Shared Function ListTransactionWithMissingEJournal(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Dim strSql As String
        ' Same shape as the print-history list, but the anti-join is against
        ' EPrintReceiptTransactionDetail and it accepts three statuses (Paid, EndOfDayClosed,
        ' PaidFromTBS) rather than Paid alone.
        strSql = "Select ot.TransactionID, ot.ComputerID, dt.DocumentTypeHeader, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID, " &
                 " ot.SaleDate, ot.PaidTime, ot.SaleMode, ot.PaidStaffID, ot.CloseComputerID From OrderTransaction ot LEFT OUTER JOIN DocumentType dt ON ot.DocType = dt.DocumentTypeID AND " &
                 " ot.CloseComputerID = dt.ComputerID AND dt.LangID = 1 AND dt.ShopID = 0 " &
                 " LEFT OUTER JOIN EPrintReceiptTransactionDetail e ON ot.TransactionID = e.TransactionID AND ot.ComputerID = e.ComputerID" &
                 " Where ot.TransactionStatusID IN (" & TransactionStatusEnum.Paid & ", " & TransactionStatusEnum.EndOfDayClosed & ", " &
                 TransactionStatusEnum.PaidFromTBS & ") AND ot.ShopID = " & shopID & " AND " &
            " ot.SaleDate = " & saleDate & " AND ot.ReceiptID <> 0 AND e.ReceiptNumber IS NULL" &
            " Order By PaidTime, CloseComputerID, ReceiptID, ComputerID, TransactionID "

        Return dbUtil.List(strSql, objCnn)

    End Function
#End Region

#Region "Linkto Tablet"
    Public Shared Function GetCashierComputerIDFromTablet(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tabletComID As Integer) As Integer
        Dim strSql As String
        Dim dt As DataTable
        Dim cashierComID As Integer

        ' The tablet's own ID is the fallback in three cases: no ComputerName row, no
        ' CashierComputerIDForiOrder column, or a value of 0. Example: tablet 12 set to 3 returns
        ' 3; set to 0 returns 12.
        strSql = "Select * From ComputerName Where ComputerID = " & tabletComID
        dt = dbUtil.List(strSql, objCnn)
        If dt.Rows.Count = 0 Then Return tabletComID
        If dt.Columns.Contains("CashierComputerIDForiOrder") Then
            If dt.Rows(0)("CashierComputerIDForiOrder") = 0 Then
                cashierComID = tabletComID
            Else
                cashierComID = dt.Rows(0)("CashierComputerIDForiOrder")
            End If
        Else
            cashierComID = tabletComID
        End If

        Return cashierComID
    End Function

    Public Shared Function InsertPayDetailFromTabletLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tabletComID As Integer, ByVal cashierComID As Integer) As Integer
        Dim strSql As String
        ' A missing PayDetailFromTabletLink table makes this a no-op that returns 0.
        If POSDBSQLFront.POSUtilSQL.IsTableExist(dbUtil, objCnn, "PayDetailFromTabletLink") = False Then
            Return 0
        End If

        ' Deleting first keeps at most one link row per transaction, so calling this again
        ' replaces the earlier tablet and cashier pair.
        strSql = "Delete From PayDetailFromTabletLink Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSql, objCnn)

        strSql = "INSERT INTO PayDetailFromTabletLink(TransactionID, ComputerID, TabletComputerID, CashierComputerID) VALUES(" &
                    transID & ", " & transComID & ", " & tabletComID & ", " & cashierComID & ") "
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function
#End Region

#Region "Queue Transaction Config Setting"
    Public Shared Function GetQueueTransactionConfigSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleMode As Integer, ByVal saleDate As String, ByRef dtSaleModeInConfig As DataTable) As DataTable
        Dim strSql As String
        ' The first pass finds configs tied to this sale mode that are undeleted and whose
        ' StartDate to EndDate range covers saleDate, newest ConfigID first.
        strSql = "Select c.* From QueueTransactionConfigSetting c, QueueTransactionConfigSaleMode s Where c.ProductLevelID = s.ProductLevelID AND c.ConfigID = s.ConfigID AND s.SaleMode = " & saleMode & " AND " &
                    " c.ProductLevelID = " & shopID & " AND c.StartDate <= " & saleDate & " AND c.EndDate >= " & saleDate & " AND c.Deleted = 0 Order By ConfigID DESC "
        Dim dtConfig As DataTable
        ' Only this first query is guarded; an exception here returns empty tables for both the
        ' result and dtSaleModeInConfig.
        Try
            dtConfig = dbUtil.List(strSql, objCnn)
        Catch ex As Exception
            dtSaleModeInConfig = New DataTable
            Return New DataTable
        End Try
        If dtConfig.Rows.Count = 0 Then
            ' The fallback uses an outer join with s.ConfigID IS NULL to pick configs that list no
            ' sale modes at all. Example: config 4 lists modes 1 and 2 and config 7 lists none;
            ' sale mode 1 gets config 4, sale mode 3 gets config 7.
            strSql = "Select c.* From QueueTransactionConfigSetting c LEFT OUTER JOIN QueueTransactionConfigSaleMode s ON  c.ProductLevelID = s.ProductLevelID AND c.ConfigID = s.ConfigID Where c.ProductLevelID = " & shopID & " AND c.StartDate <= " & saleDate & " AND c.EndDate >= " & saleDate &
                    " AND c.Deleted = 0 AND  s.ConfigID IS NULL Order By c.ConfigID DESC "
            dtConfig = dbUtil.List(strSql, objCnn)
        End If

        ' dtSaleModeInConfig is always assigned, and it lists the sale modes of the first row
        ' only, the highest ConfigID; for a fallback config it comes back empty.
        If dtConfig.Rows.Count = 0 Then
            dtSaleModeInConfig = New DataTable

        Else
            strSql = "Select SaleMode From QueueTransactionConfigSaleMode Where ProductLevelID = " & shopID & " AND ConfigID = " & dtConfig.Rows(0)("ConfigID") & " Order By SaleMode "
            dtSaleModeInConfig = dbUtil.List(strSql, objCnn)
        End If

        Return dtConfig
    End Function
#End Region

#Region "Transaction RestauTab"

    Public Shared Function GetTransactionFromWebAPIDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim strSql As String
        Dim strTableName As String

        ' isFrontTable only picks which transaction and API table pair is read; the join and
        ' column list stay the same for both.
        If isFrontTable Then
            strTableName = "OrderTransactionFront ot, OrderTransactionOrderAPIFront oapi "
        Else
            ' The trailing space in each table string is needed before "Where" is appended.
            strTableName = "OrderTransaction ot, OrderTransactionOrderAPI oapi "
        End If
        strSql = "Select oapi.*, ot.ReferenceNo, ot.TableID, ot.TransactionName, ot.QueueName From " & strTableName &
                    "Where ot.TransactionID = " & transID & " AND ot.ComputerID = " & transComID &
                    " AND  ot.TransactionID = oapi.TransactionID AND ot.ComputerID = oapi.ComputerID "

        Return dbUtil.List(strSql, objCnn)
    End Function

    Public Shared Function UpdateAcknowledgeTimeInWebAPIDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal acknowledgeTime As String, ByVal acknowledgeStaffID As Integer) As Integer
        Dim strSql As String
        ' acknowledgeTime also becomes UpdateDate and is concatenated unquoted, so it must be a
        ' SQL datetime literal or expression.
        strSql = "Update OrderTransactionOrderAPIFront Set AcknowledgeTime = " & acknowledgeTime & ", AcknowledgeStaffID = " & acknowledgeStaffID &
                    ", OrderAPIStatus = " & OrderAPIStatusEnum.Acknowledge & ",  UpdateDate = " & acknowledgeTime & ", UpdateBy = " & acknowledgeStaffID &
                    " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderAPIStatus = " & OrderAPIStatusEnum.NewOrder & " "
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function

    Public Shared Function UpdateFinishTimeInWebAPIDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal finishTime As String, ByVal finishStaffID As Integer) As Integer
        Dim strSql As String
        ' Unlike the acknowledge update, there is no status condition, so the order is set to
        ' Completed from whatever status it holds, with finishTime reused as UpdateDate.
        strSql = "Update OrderTransactionOrderAPIFront Set FinishTime = " & finishTime & ", FinishStaffID = " & finishStaffID &
                    ", OrderAPIStatus = " & OrderAPIStatusEnum.Completed & ",  UpdateDate = " & finishTime & ", UpdateBy = " & finishStaffID &
                    " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function
#End Region

#Region "Search Transaction From Web API From Reference No"
    Public Shared Function SearchTransactionFromWebAPIDetailFromReferenceNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal referenceNo As String, ByVal saleDate As String, ByVal shopID As Integer) As DataTable
        Dim strSql As String
        ' Cancelled and completed API orders are excluded, so a reference number can be matched
        ' again once its earlier order has closed.
        Dim strListOrderAPINotAcceptStatus As String = OrderAPIStatusEnum.OrderTransactionCancel & ", " & OrderAPIStatusEnum.Completed
        ' The search reads the front tables only, for web API transactions on the given sale date
        ' and shop, with the reference number escaped before quoting; newest InsertDate first puts
        ' the latest live match in row 0.
        strSql = "Select ot.TransactionID, ot.ComputerID, oa.InsertDate From OrderTransactionFront ot, OrderTransactionOrderAPIFront oa Where ot.SaleDate = " & saleDate &
                    " AND ot.ShopID = " & shopID & " AND ot.TransactionID = oa.TransactionID AND ot.ComputerID = oa.ComputerID AND " &
                    " oa.OrderAPIStatus NOT IN (" & strListOrderAPINotAcceptStatus & ") AND ot.ReferenceNo = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(referenceNo) _
                        & "' AND  ot.TransactionAdditionalType = " & TransactionAdditionalTypeEnum.WebAPI & " Order By oa.InsertDate DESC "

        Return dbUtil.List(strSql, objCnn)

    End Function
#End Region

End Class
