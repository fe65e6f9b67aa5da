' Builds and runs SQL for the front-end order tables of the point of sale: reading and updating
' OrderTransactionFront rows, table status in TableNo, reservation links and status, and the
' end-of-day checks on unfinished transactions. Every method is Shared and keeps no state; the
' caller passes the CDBUtil helper and an open MySqlConnection, and each method concatenates its
' SQL text and hands it to dbUtil.List for reads or dbUtil.sqlExecute for writes. Each update of
' an OrderTransactionFront row matches on the pair TransactionID plus ComputerID, so both values
' are needed to address one transaction. Date and time arguments typed String are spliced in
' without quotes, so callers must pass values already formatted as SQL literals.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSTypeClass.POSType

Partial Class POSTransactionSQL
#Region "Order Transaction Front"
    ''' <summary>
    ''' Lists the departments that hold at least one product set up as a fixed comment for
    ''' commentForProductCode. The join to ProductFixCommentData keeps only products whose code
    ''' appears as CommentCode for that product code, and Distinct folds a department with several
    ''' such comment products into one row.
    ''' </summary>
    Public Shared Function GetAvailableCommentDeptForFixComment(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                ByVal saleDate As String, ByVal commentForProductCode As String) As DataTable
        Dim strSQL As String
        strSQL = "Select Distinct pd.ProductDeptID, pd.ProductDeptCode, pd.ProductDeptName, pd.ProductGroupID " & _
                 "From ProductDept pd JOIN Products p ON pd.ProductDeptID = p.ProductDeptID " & _
                 " JOIN ProductFixCommentData pf ON p.ProductCode = pf.CommentCode AND pf.ProductCode = '" & ReplaceSuitableStringForSQL(commentForProductCode) & "' " & _
                 "Where p.ProductActivate = 1 AND p.Deleted = 0 AND pd.Deleted = 0 AND " & _
                 " (p.ProductExpireDateTime > " & saleDate & " OR p.ProductExpireDateTime IS NULL) " & _
                 "Order by ProductDeptCode, ProductDeptName "

        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Marks the table with Status 1 and records the computer now working on it, overwriting
    ''' whatever computer was stored before; returns what sqlExecute returns.
    ''' </summary>
    Public Shared Function UpdateTableStatusWhenCreateNewTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                     ByVal tableID As Integer, ByVal accessComID As Integer) As Integer
        Dim strSQL As String
        Dim result As Integer

        strSQL = "Update TableNo Set Status = 1, CurrentAccessComputer = " & accessComID & " Where TableID = " & tableID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    Public Shared Function GetAllPrinterIDFromUnSubmitOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                            ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim result As DataTable
        Dim strSQL As String
        Dim orderStatusStr As String

        ' Produces the text "2, 7", which is reused in both halves of the UNION below so the two
        ' halves filter on the same statuses.
        orderStatusStr = 2 & ", " & 7
        ' The first half reads PrinterID stored directly on detail rows whose ProductID is 0. The
        ' second half takes the printer set on the Products row for the other detail rows. UNION,
        ' unlike UNION ALL, drops duplicates across both halves, so each printer ID comes back
        ' once.
        strSQL = "Select Distinct PrinterID From OrderDetailFront Where ProductID = 0 AND OrderStatusID IN (" & orderStatusStr & _
                 ") AND TransactionID = " & transID & " AND ComputerID = " & transComID & _
                 " UNION Select Distinct p.PrinterID From OrderDetailFront od, Products p " & _
                 "Where od.ProductID = p.ProductID AND od.OrderStatusID IN (" & orderStatusStr & _
                 ") AND od.TransactionID = " & transID & " AND od.ComputerID = " & transComID
        result = dbUtil.List(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Writes the member name into TransactionName and stores both member IDs in one statement, so
    ''' the three fields change together.
    ''' </summary>
    Public Shared Function UpdateMemberDataInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                         ByVal transID As Integer, ByVal transComID As Integer, _
                                                         ByVal memberID As Integer, ByVal memberPriceID As Integer, _
                                                         ByVal memberName As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set TransactionName = '" & ReplaceSuitableStringForSQL(memberName) & _
                 "' , MemberDiscountID = " & memberID & ", MemberPriceGroupID = " & memberPriceID & _
                 " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Stores the buffet begin and end times; both strings go in unquoted and must be SQL literals,
    ''' or expressions such as NULL.
    ''' </summary>
    Public Shared Function UpdateBeffetStartEndTimeInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                      ByVal transID As Integer, ByVal transComID As Integer, _
                                                                      ByVal beginTime As String, ByVal endTime As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set BeginTime = " & beginTime & ", EndTime = " & endTime & _
                 " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Same update as the method above, but also stores the warning print time and the integer
    ''' PrintBeginTime in the same statement.
    ''' </summary>
    Public Shared Function UpdateBeffetStartEndAndPrintTimeInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                      ByVal transID As Integer, ByVal transComID As Integer, _
                                                                      ByVal beginTime As String, ByVal endTime As String, _
                                                                      ByVal printWarningTime As String, ByVal printBeginTime As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set BeginTime = " & beginTime & ", EndTime = " & endTime & _
                 ", PrintWarningTime = " & printWarningTime & ", PrintBeginTime = " & printBeginTime & _
                 " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Returns True when any detail row of the transaction with status 1 or 5 has a ProductID equal
    ''' to a ProductBuffetSetting.ProductBuffetID. For example, one such row with status 1 gives
    ''' True, but if its only matching row has status 2, the result is False.
    ''' </summary>
    Public Shared Function IsBuffetTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                               ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim dt As DataTable
        Dim strSQL As String

        strSQL = "Select p.* From OrderDetailFront od, ProductBuffetSetting p " & _
                 "Where p.ProductBuffetID = od.ProductID AND od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " AND " & _
                 " od.OrderStatusID IN (1,5) "
        dt = dbUtil.List(strSQL, objCnn)

        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Renames the customer on both the table and the transaction, and also stores head count,
    ''' member IDs, commission staff and CalculateProductFromMainPrice.
    ''' </summary>
    Public Shared Function UpdateNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                         ByVal transID As Integer, ByVal transComID As Integer, _
                                                         ByVal tableID As Integer, ByVal customerName As String, _
                                                         ByVal noCustomer As Integer, ByVal memberID As Integer, _
                                                         ByVal memberPriceID As Integer, ByVal commStaffID As Integer, _
                                                         ByVal calDiscountFrom As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        ' A tableID of 0 or less means there is no table, so only the transaction row changes. The
        ' table update's own result is not checked or returned.
        If tableID > 0 Then
            strSQL = "Update TableNo Set CurrentTransName = '" & ReplaceSuitableStringForSQL(customerName) & "' Where TableID = " & tableID
            dbUtil.sqlExecute(strSQL, objCnn)
        End If

        strSQL = "Update OrderTransactionFront Set TransactionName = '" & ReplaceSuitableStringForSQL(customerName) & _
                 "' ,   NoCustomer = " & noCustomer & ", MemberDiscountID = " & memberID & _
                 ", MemberPriceGroupID = " & memberPriceID & _
                 ",   CalculateProductFromMainPrice = " & calDiscountFrom & _
                 ", CommStaffID = " & commStaffID & _
                 " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    Public Shared Function UpdateNumberOfCustomerInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                    ByVal transID As Integer, ByVal transComID As Integer, _
                                                                    ByVal noCustomer As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set NoCustomer = " & noCustomer & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Recomputes ReceiptTotalAmount from the detail lines, leaving out lines voided by staff or by
    ''' customer.
    ''' </summary>
    Public Shared Function UpdateTransactionReceiptAmount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                          ByVal transID As Integer, ByVal transComID As Integer)
        Dim result As Decimal
        Dim dtb As DataTable
        Dim strSQL As String

        strSQL = "Select Sum(Amount) as TotalAmount From OrderDetailFront Where ComputerID = " & transComID & " AND TransactionID = " & transID & " AND " & _
                 " OrderStatusID NOT IN (" & OrderStatusByPrinter.VoidItemByStaff & ", " & OrderStatusByPrinter.VoidItemByCustomer & ")"
        dtb = dbUtil.List(strSQL, objCnn)

        ' SUM over zero matching rows still returns one row holding NULL, so the NULL branch is
        ' what handles a transaction with no counted lines. Both paths set -1 as a marker that
        ' nothing is written.
        If dtb.Rows.Count = 0 Then
            result = -1
        Else
            If IsDBNull(dtb.Rows(0).Item("TotalAmount")) = True Then
                result = -1
            Else
                result = dtb.Rows(0).Item("TotalAmount")
            End If
        End If

        ' Example: lines of 100 and 50, plus a voided line of 30, sum to 150, and 150 is written.
        ' With no counted lines, the stored total is left untouched and 0 is returned.
        If result <> -1 Then
            strSQL = "Update OrderTransactionFront Set ReceiptTotalAmount = " & result & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
            Return dbUtil.sqlExecute(strSQL, objCnn)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same table-then-transaction rename as UpdateNameAndNumberOfCustomer, but only the name
    ''' changes.
    ''' </summary>
    Public Shared Function UpdateNameOfCustomer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal transID As Integer, ByVal transComID As Integer, _
                                                ByVal tableID As Integer, _
                                                ByVal customerName As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        If tableID > 0 Then
            strSQL = "Update TableNo Set CurrentTransName = '" & ReplaceSuitableStringForSQL(customerName) & "' Where TableID = " & tableID
            dbUtil.sqlExecute(strSQL, objCnn)
        End If

        strSQL = "Update OrderTransactionFront Set TransactionName = '" & ReplaceSuitableStringForSQL(customerName) & "' Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Changes only MemberDiscountID. Unlike UpdateMemberDataInTransaction, it leaves the name and
    ''' price group as they are.
    ''' </summary>
    Public Shared Function UpdateMemberIDInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, _
                                                        ByVal memberID As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set MemberDiscountID = " & memberID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' ReserveTime is spliced unquoted, so the caller supplies a ready SQL literal.
    ''' </summary>
    Public Shared Function UpdateReserveTransactionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                          ByVal transID As Integer, ByVal transComID As Integer, _
                                                          ByVal reserveTime As String, ByVal reserveStaffID As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set ReserveTime = " & reserveTime & ", ReserveStaffID = " & reserveStaffID & _
                 " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' A reservation row is keyed by ReserveID together with ProductLevelID, so both must match for
    ''' the status to change.
    ''' </summary>
    Public Shared Function UpdateReserveStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                            ByVal reserveID As Integer, ByVal productLevelID As Integer, _
                                            ByVal reserveStatus As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update ReserveDetail Set ReserveStatusID = " & reserveStatus & " Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' The shopID argument is compared with the ProductLevelID column of ComputerAccess; Distinct
    ''' returns each stock inventory ID once, even when several computers share it.
    ''' </summary>
    Public Shared Function GetAllStockInvForStockDocument(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                          ByVal shopID As Integer) As DataTable
        Dim result As DataTable = Nothing
        Dim strSQL As String

        strSQL = "Select Distinct StockToInvID  From ComputerAccess Where ProductLevelID = " & shopID
        result = dbUtil.List(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Links a reservation to a transaction. Deleting first means each ReserveID and ProductLevelID
    ''' pair ends with only the new link row, even if it was linked before; the result returned is
    ''' the insert's.
    ''' </summary>
    Public Shared Function InsertNewReserveLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer, _
                                                ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Delete From ReserveLink Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Insert INTO ReserveLink(ReserveID, ProductLevelID, TransactionID, ComputerID) VALUES(" & reserveID & ", " & _
                 productLevelID & ", " & transID & ", " & transComID & ")"
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' isHold picks between the HoldOrder and Open status. PaidTime is set to updateDate in both
    ''' cases, so releasing a hold also rewrites it.
    ''' </summary>
    Public Shared Function SetStatusHoldCurrentOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                     ByVal transID As Integer, ByVal transComID As Integer, _
                                                     ByVal isHold As Boolean, ByVal updateDate As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront "
        If isHold = True Then
            strSQL = strSQL & "Set TransactionStatusID = " & TransactionStatus.HoldOrder
        Else
            strSQL = strSQL & "Set TransactionStatusID = " & TransactionStatus.Open
        End If
        strSQL = strSQL & ", PaidTime = " & updateDate & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Stores the queue name after passing it through ReplaceSuitableStringForSQL and wrapping it
    ''' in quotes.
    ''' </summary>
    Public Shared Function UpdateQueueNameInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                             ByVal transID As Integer, ByVal transComID As Integer, _
                                                             ByVal queueName As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set QueueName = '" & ReplaceSuitableStringForSQL(queueName) & "' Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function
    '*** end 20110625 ***

    '*** 20110705 ***
    Public Shared Function GetLastestFastFoodTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                         ByVal comID As Integer, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Dim result As DataTable
        Dim strSQL As String

        ' Finds open transactions with no table (TableID 0) for this computer, shop and sale date.
        ' Sorting by OpenTime descending puts the most recently opened one in row 0, and an empty
        ' table means there is none.
        strSQL = "Select * From OrderTransactionFront " & _
                "Where ShopID = " & shopID & " AND TransactionStatusID = " & TransactionStatus.Open & " AND " & _
                " ComputerID = " & comID & " AND SaleDate = " & saleDate & " AND TableID = 0 Order By OpenTime DESC "

        result = dbUtil.List(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Records which computer closed the transaction; ComputerID still identifies the computer that
    ''' owns the row.
    ''' </summary>
    Public Shared Function SetCloseComputerInOrderTransactionFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                   ByVal transID As Integer, ByVal transComID As Integer, _
                                                                   ByVal closeComID As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set CloseComputerID = " & closeComID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function
    '*** end 20110705 ***

    '<<<2012-11-10>>>
    Public Shared Function GetComputerDetailStillOpenSessionInThisShop(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                       ByVal notSessionID As Integer, ByVal notComputerID As Integer, _
                                                                       ByVal shopID As Integer, ByVal currentSaleDate As String) As DataTable
        Dim result As DataTable
        Dim strSQL As String

        ' Lists sessions on the sale date in this shop that have no close time, joined to their
        ' computer names, and leaves out computers whose POSFunction is 2. NOT(... AND ...)
        ' excludes only the exact notSessionID and notComputerID pair, so another open session on
        ' the same computer is still listed.
        strSQL = "Select s.SessionID, s.ComputerID, c.ComputerName From Session s, ComputerName c Where s.SessionDate = " & currentSaleDate & " AND " & _
                 "s.ProductLevelID = " & shopID & " AND " & _
                 " NOT (s.SessionID = " & notSessionID & " AND s.ComputerID = " & notComputerID & ") AND " & _
                 "s.CloseSessionDateTime IS NULL AND " & _
                 " s.ComputerID = c.ComputerID AND c.POSFunction NOT IN (2) "
        result = dbUtil.List(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Returns True when no undeleted table in an undeleted zone of the shop has a non-zero Status.
    ''' A table set to 1 by UpdateTableStatusWhenCreateNewTransaction therefore makes this False.
    ''' </summary>
    Public Shared Function IsAllTableEmpty(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As Boolean
        Dim dt As DataTable
        Dim strSQL As String

        strSQL = "Select t.TableID From TableNo t, TableZone tz Where tz.ShopID = " & shopID & " AND tz.Deleted = 0 AND t.ZoneID = tz.ZoneID AND t.Deleted = 0 AND t.Status <> 0 "
        dt = dbUtil.List(strSQL, objCnn)

        If dt.Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    '<<<2012-12-19>>>
    Public Shared Function UpdateIsFromOtherTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, _
                                                        ByVal isFromOtherTrans As Integer) As Integer
        Dim result As Integer
        Dim strSQL As String

        ' Stores the IsFromOtherTransaction flag exactly as the integer passed in.
        strSQL = "Update OrderTransactionFront Set IsFromOtherTransaction = " & isFromOtherTrans & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    '<<<2012-12-24>>>
    Public Shared Function SetStatusForOpenTranactionWithCloseTableForCloseEndDay(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                  ByVal shopID As Integer, ByVal currentSaleDate As String, _
                                                                                  ByVal updateDate As DateTime) As Integer
        Dim result As Integer
        Dim dtb As DataTable
        Dim i As Integer
        Dim strSQL As String
        Dim formatUpdateDate As String

        ' Selects open, normal-mode transactions on the sale date that have orders and whose table
        ' already shows Status 0. If none are found, nothing is updated.
        strSQL = "Select ot.TransactionID, ot.ComputerID, ot.TableID From OrderTransactionFront ot, TableNo t Where SaleDate = " & currentSaleDate & " AND " & _
                 "ShopID = " & shopID & " AND TransactionStatusID = " & TransactionStatus.Open & " AND HasOrder = 1 AND " & _
                 "SaleMode = " & SaleMode.Normal & " AND t.TableID = ot.TableID AND t.Status = 0 "
        dtb = dbUtil.List(strSQL, objCnn)

        If dtb.Rows.Count > 0 Then
            formatUpdateDate = FormatDateTimeForMySQL(updateDate)
            ' Each found transaction is updated on its own by its TransactionID and ComputerID
            ' pair. Each one gets status 99, the same formatted UpdateDate, and a note recording
            ' why its status was set.
            For i = 0 To dtb.Rows.Count - 1
                strSQL = "Update OrderTransactionFront Set TransactionStatusID = 99, UpdateDate = " & formatUpdateDate & ", " & _
                         "TransactionNote = 'Set Status Transaction When Check End Day (Table Status = 0)' " & _
                         "Where TransactionID = " & dtb.Rows(i).Item("TransactionID") & " AND ComputerID = " & dtb.Rows(i).Item("ComputerID")
                dbUtil.sqlExecute(strSQL, objCnn)
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Gives one transaction status 99 with a note naming the disabled hold-order feature. This is
    ''' the per-transaction counterpart of the table-based method above.
    ''' </summary>
    Public Shared Function SetStatusForHoldTransactionWithDisableHoldOrderFeatureForCloseEndDay(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                                ByVal transID As Integer, ByVal transComID As Integer, _
                                                                                                ByVal updateDate As DateTime) As Integer
        Dim result As Integer
        Dim strSQL As String
        Dim formatUpdateDate As String

        formatUpdateDate = FormatDateTimeForMySQL(updateDate)
        strSQL = "Update OrderTransactionFront Set TransactionStatusID = 99, UpdateDate = " & formatUpdateDate & ", " & _
                 "TransactionNote = 'Set Status Transaction When Check End Day (Disable HoldOrder Feature)' " & _
                 "Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Returns the transactions that block closing the day: open ones with orders, and held ones
    ''' whether or not they have orders. Rows marked SkipCheckingEndDay are left out.
    ''' </summary>
    Public Shared Function ListUnFinishTransactionInThisShop(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                              ByVal shopID As Integer, ByVal currentSaleDate As String) As DataTable
        Dim result As DataTable
        Dim strSQL As String

        strSQL = "Select * From OrderTransactionFront " & _
                 "Where SaleDate = " & currentSaleDate & " AND ShopID = " & shopID & " AND " & _
                 "(" & _
                 "(TransactionStatusID = " & TransactionStatus.Open & " AND HasOrder = 1) OR " & _
                 "(TransactionStatusID = " & TransactionStatus.HoldOrder & ")" & _
                 ") AND " & _
                 " TransactionAdditionalType <> " & TransactionAdditionalType.SkipCheckingEndDay
        result = dbUtil.List(strSQL, objCnn)

        Return result
    End Function

    ''' <summary>
    ''' Returns True as soon as any row on the sale date has a receipt number and is Billed,
    ''' WaitingForSettlePayment or LinkBillAccount. Rows with ReceiptID 0 never count.
    ''' </summary>
    Public Shared Function HasFinishTransactionInFrontTableForThisShop(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                       ByVal shopID As Integer, ByVal currentSaleDate As String) As Boolean
        Dim dtb As DataTable
        Dim strSQL As String

        strSQL = "Select TransactionID, ComputerID From OrderTransactionFront " & _
                "Where SaleDate = " & currentSaleDate & " AND ShopID = " & shopID & " AND ReceiptID <> 0 " & _
                "AND TransactionStatusID In (" & TransactionStatus.Billed & ", " & _
                                      TransactionStatus.WaitingForSettlePayment & ", " & _
                                      TransactionStatus.LinkBillAccount & ") "
        dtb = dbUtil.List(strSQL, objCnn)

        If dtb.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves the note and marks the transaction SkipCheckingEndDay, which removes it from the list
    ''' returned by ListUnFinishTransactionInThisShop.
    ''' </summary>
    Public Shared Function UpdateSkipCheckingEndDayInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                      ByVal transID As Integer, ByVal transComID As Integer, _
                                                                      ByVal transNote As String) As Integer
        Dim result As Integer
        Dim strSQL As String

        strSQL = "Update OrderTransactionFront Set TransactionNote = '" & ReplaceSuitableStringForSQL(transNote) & "', " & _
                 "TransactionAdditionalType = " & TransactionAdditionalType.SkipCheckingEndDay & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        result = dbUtil.sqlExecute(strSQL, objCnn)

        Return result
    End Function
#End Region
End Class
