' Data-access helpers for table service at a point of sale. They track each table's status code
' and the computer currently using it, link order transactions to one or more tables through
' TableNoForOrder with numbered history tracks, and archive those links into
' HistoryTableNoForOrder. They also find the latest transaction seated at a table, re-key or clear
' temporary card rows, check a table after a move or combine, and take MySQL table locks. Every
' method builds its SQL by concatenating the arguments into the text and runs it through
' dbUtil.List or dbUtil.sqlExecute on the caller's connection. The lock methods must run before
' the statements they guard on that same connection.
Imports POSTypeClass
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Partial Friend Class POSTransactionSQL
#Region "Manage Table No"
    ''' <summary>
    ''' Returns the ComputerName row of the computer holding the table; the join and the "&lt;&gt;
    ''' 0" filter give an empty result when nobody holds it or when the table or computer row is
    ''' missing.
    ''' </summary>
    Public Shared Function GetCurrentAccessComputerDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer) As DataTable
        Dim strSQL As String = "Select c.* From TableNo t, ComputerName c Where t.TableID = " & tableID & " AND t.CurrentAccessComputer = c.ComputerID AND t.CurrentAccessComputer <> 0 "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function GetCurrentAccessComputer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer) As Integer
        Dim dt As DataTable
        Dim strSQL As String
        strSQL = "Select CurrentAccessComputer From TableNo Where TableID = " & tableID
        dt = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return dt.Rows(0)("CurrentAccessComputer")
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when no computer has this ID.
    ''' </summary>
    Public Shared Function GetComputerName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal ComID As Integer) As String
        Dim dt As DataTable
        Dim strSQL As String
        strSQL = "Select ComputerName From ComputerName Where ComputerID = " & ComID
        dt = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then
            Return ""
        Else
            Return dt.Rows(0)("ComputerName")
        End If
    End Function


    ''' <summary>
    ''' Adds one table link for a transaction; historyTrack groups the tables a transaction occupies
    ''' at one point, and GetMaxHistoryTrack below gives the next free number.
    ''' </summary>
    Public Shared Function AddNewTableNoForOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, ByVal historyTrack As Integer) As Integer
        Dim strSQL As String
        strSQL = "Insert INTO TableNoForOrder(TransactionID, ComputerID, TableNo, HistoryTrack) Values(" & transID & ", " & transComID & ", " & tableID & ", " & historyTrack & ")"
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Gives the next history track number for a transaction: the highest stored track plus one, or
    ''' 0 when it has no links yet; for example, tracks 0 and 1 stored yields 2.
    ''' </summary>
    Public Shared Function GetMaxHistoryTrack(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim dt As DataTable
        Dim strSQL As String
        strSQL = "Select Max(HistoryTrack) As MaxHistoryTrack From TableNoForOrder Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dt = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then
            Return 0
        ElseIf Not IsDBNull(dt.Rows(0)("MaxHistoryTrack")) Then
            Return dt.Rows(0)("MaxHistoryTrack") + 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Maps the enum to stored codes: OPEN 0, OCCUPIED 1, RESERVED 2, CAPACITY_FULL 3; note
    ''' RESERVED and CAPACITY_FULL are listed out of numeric order, so keep the codes, not the case
    ''' order, in step with other overloads.
    ''' </summary>
    Public Shared Function UpdateTableStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer, ByVal Status As TableStatus) As Integer
        Dim strSQL As String
        strSQL = "Update TableNo "
        Select Case Status
            Case TableStatus.OPEN
                strSQL &= "Set Status = 0 "
            Case TableStatus.OCCUPIED
                strSQL &= "Set Status = 1 "
            Case TableStatus.CAPACITY_FULL
                strSQL &= "Set Status = 3 "
            Case TableStatus.RESERVED
                strSQL &= "Set Status = 2 "
        End Select
        strSQL &= " Where TableID = " & tableID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Same mapping as the overload above, but runs inside objTrans so the status change commits or
    ''' rolls back together with the caller's other statements.
    ''' </summary>
    Public Shared Function UpdateTableStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal tableID As Integer, ByVal Status As TableStatus) As Integer
        Dim strSQL As String
        strSQL = "Update TableNo "
        Select Case Status
            Case TableStatus.OPEN
                strSQL &= "Set Status = 0 "
            Case TableStatus.OCCUPIED
                strSQL &= "Set Status = 1 "
            Case TableStatus.CAPACITY_FULL
                strSQL &= "Set Status = 3 "
            Case TableStatus.RESERVED
                strSQL &= "Set Status = 2 "
        End Select
        strSQL &= " Where TableID = " & tableID
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Sets status, the customer name shown on the table and the computer now holding the table in
    ''' a single UPDATE.
    ''' </summary>
    Public Shared Function UpdateTableStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer, ByVal Status As TableStatus, ByVal custName As String, ByVal accessComID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update TableNo "
        Select Case Status
            Case TableStatus.OPEN
                strSQL &= "Set Status = 0 "
            Case TableStatus.OCCUPIED
                strSQL &= "Set Status = 1 "
            Case TableStatus.CAPACITY_FULL
                strSQL &= "Set Status = 3 "
            Case TableStatus.RESERVED
                strSQL &= "Set Status = 2 "
        End Select
        strSQL &= ", CurrentTransName = " & ConvertEmptyString(custName)
        strSQL &= ", CurrentAccessComputer = " & accessComID & " Where TableID = " & tableID

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Looks up the most recent transaction seated at a table on one sale date, trying three
    ''' sources in turn and stopping at the first hit; saleDate is inserted unquoted, so the caller
    ''' must pass text that is already a valid SQL date expression.
    ''' </summary>
    Public Shared Sub GetLastTransactionFromTableID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal saleDate As String, ByVal tableID As Integer, ByRef transID As Integer, ByRef transComID As Integer, ByRef fromFrontTable As Boolean)
        Dim dt As DataTable
        Dim strSQL As String

        ' First source: open front transactions linked through TableNoForOrder, newest link first
        ' by InputID; only this branch sets fromFrontTable to True.
        strSQL = "Select t.* From TableNoForOrder t, OrderTransactionFront ot Where ot.ComputerID = t.ComputerID AND ot.TransactionID = t.TransactionID AND t.TableNo = " & tableID & " AND  ot.SaleDate = " & saleDate & " Order By InputID DESC "
        dt = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count <> 0 Then
            transID = dt.Rows(0)("TransactionID")
            transComID = dt.Rows(0)("ComputerID")
            fromFrontTable = True
        Else
            ' Second source: closed transactions whose archived link has HistoryTrack 99, latest
            ' paid then latest closed first.
            strSQL = "Select ot.TransactionID, ot.ComputerID From OrderTransaction ot, HistoryTableNoForOrder h Where ot.SaleDate = " & saleDate & " AND ot.TransactionID = h.TransactionID AND ot.ComputerID = h.ComputerID AND  h.TableNo = " & tableID & " AND h.HistoryTrack = 99 Order By ot.PaidTime DESC, ot.CloseTime DESC "
            dt = dbUtil.List(strSQL, objCnn)
            If dt.Rows.Count <> 0 Then
                transID = dt.Rows(0)("TransactionID")
                transComID = dt.Rows(0)("ComputerID")
                fromFrontTable = False
            Else
                ' Third source: the TableID stored on the closed transaction itself, for
                ' transactions with no archived link.
                strSQL = "Select ot.TransactionID, ot.ComputerID From OrderTransaction ot Where ot.SaleDate = " & saleDate & " AND ot.TableID = " & tableID & " Order By ot.PaidTime DESC, ot.CloseTime DESC "
                dt = dbUtil.List(strSQL, objCnn)
                If dt.Rows.Count <> 0 Then
                    transID = dt.Rows(0)("TransactionID")
                    transComID = dt.Rows(0)("ComputerID")
                    fromFrontTable = False
                Else
                    ' When nothing matches, both IDs become 0 and fromFrontTable keeps whatever
                    ' value the caller passed in.
                    transID = 0
                    transComID = 0
                End If
            End If
        End If
    End Sub

    Public Shared Function UpdateTableStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer, ByVal Status As TableStatus, ByVal custName As String) As Integer
        Dim strSQL As String
        strSQL = "Update TableNo "
        Select Case Status
            Case TableStatus.OPEN
                strSQL &= "Set Status = 0 "
            Case TableStatus.OCCUPIED
                strSQL &= "Set Status = 1 "
            Case TableStatus.CAPACITY_FULL
                strSQL &= "Set Status = 3 "
            Case TableStatus.RESERVED
                strSQL &= "Set Status = 2 "
        End Select
        strSQL &= ", CurrentTransName = " & ConvertEmptyString(custName)
        strSQL &= " Where TableID = " & tableID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Repoints an open front transaction to another table.
    ''' </summary>
    Public Shared Function UpdateTableIDInOrderTransactionFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal tableID As Integer) As Integer
        Dim strSQL As String
        strSQL = " Update OrderTransactionFront Set TableID = " & tableID & " Where TransactionID = " & transID & " AND ComputerID = " & comID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    'Condition OrderStatusID from MoveOrder option
    Public Shared Function GetListOfOrderDetailID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal orderStatusID As String) As String
        ' Builds a comma-separated list of OrderDetailID values for a transaction; orderStatusID
        ' and groupOfOrderID are SQL list fragments such as "1, 2" placed inside IN (...), and an
        ' empty groupOfOrderID means no filter on IDs.
        Dim dt As DataTable
        Dim strSQL As String
        Dim strListOfOrderDetailID As String
        Dim i As Integer
        strSQL = "Select OrderDetailID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderStatusID IN (" & orderStatusID & ") "
        If groupOfOrderID <> "" Then
            strSQL &= " AND OrderDetailID IN (" & groupOfOrderID & ") "
        End If
        dt = dbUtil.List(strSQL, objCnn)
        strListOfOrderDetailID = ""
        For i = 0 To dt.Rows.Count - 1
            strListOfOrderDetailID &= dt.Rows(i)("OrderDetailID") & ", "
        Next
        If strListOfOrderDetailID = "" Then
            Return ""
        Else
            ' Strips the trailing ", " from the list; for rows 5 and 7 the text "5, 7, " becomes
            ' "5, 7".
            Return Mid(strListOfOrderDetailID, 1, Len(strListOfOrderDetailID) - 2)
        End If
    End Function

    ''' <summary>
    ''' Archives a transaction's table links into history, then deletes them from the live table.
    ''' </summary>
    Public Shared Function RemoveThisTransactionFromTableForOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        Dim i As Integer = 1
        Dim success As Boolean = False
        ' Tracing i: attempt 1 fails, history rows for the transaction are deleted and the insert
        ' is retried; attempt 2 fails likewise; attempt 3 fails with i = 3 and the exception is
        ' rethrown, so the insert is tried at most three times.
        While success = False
            strSQL = "Insert Into HistoryTableNoForOrder(TransactionID, ComputerID, TableNo, HistoryTrack) Select TransactionID, ComputerID, TableNo, HistoryTrack From TableNoForOrder Where TransactionID = " & transID & " AND ComputerID = " & transComID
            Try
                dbUtil.sqlExecute(strSQL, objCnn)
                success = True
            Catch ex As Exception
                If i > 2 Then
                    Throw ex
                End If
                ' Clears any history rows already stored for this transaction so the next copy
                ' attempt starts without them.
                strSQL = "Delete From HistoryTableNoForOrder Where TransactionID = " & transID & " AND ComputerID = " & transComID
                dbUtil.sqlExecute(strSQL, objCnn)
            End Try
            i += 1
        End While

        ' Runs only after the copy succeeded, so live links are not removed without being
        ' archived.
        strSQL = "Delete From TableNoForOrder Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Sets the per-transaction access marker in OrderTransactionFront, separate from the per-table
    ''' marker in TableNo.
    ''' </summary>
    Public Shared Function UpdateTransactionCurrentAccessComputer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal comID As Integer) As Integer
        Dim strSQL As String
        strSQL = " Update OrderTransactionFront  Set CurrentAccessComputer = " & comID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Marks which computer holds a table; with updateAllTableInGroup it marks every table sharing
    ''' the newest link's transaction and history track, so combined tables move together.
    ''' </summary>
    Public Shared Function UpdateCurrentAccessComputer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer, ByVal comID As Integer, ByVal updateAllTableInGroup As Boolean) As Integer
        Dim strSQL As String
        Dim strTableIDList As String
        Dim dt As DataTable
        Dim i As Integer

        If updateAllTableInGroup = True Then
            strSQL = "Select Max(InputID) as MaxInputID From TableNoForOrder Where TableNo = " & tableID
            dt = dbUtil.List(strSQL, objCnn)
            ' No link rows for this table gives a NULL max, so only the single table is updated.
            If IsDBNull(dt.Rows(0)("MaxInputID")) Then
                strSQL = " Update TableNo  Set CurrentAccessComputer = " & comID & " Where TableID = " & tableID
                Return dbUtil.sqlExecute(strSQL, objCnn)
            Else
                ' Reads the transaction and track of the newest link, then every table linked with
                ' that same pair.
                strSQL = "Select TransactionID, ComputerID, HistoryTrack From TableNoForOrder Where InputID = " & dt.Rows(0)("MaxInputID")
                dt = dbUtil.List(strSQL, objCnn)
                strSQL = "Select TableNo From TableNoForOrder Where TransactionID = " & dt.Rows(0)("TransactionID") & " AND ComputerID = " & dt.Rows(0)("ComputerID") & "  AND HistoryTrack = " & dt.Rows(0)("HistoryTrack")
                dt = dbUtil.List(strSQL, objCnn)
                strTableIDList = ""
                For i = 0 To dt.Rows.Count - 1
                    strTableIDList &= dt.Rows(i)("TableNo") & ", "
                Next
                ' For tables 3 and 5 this yields "(3, 5)"; the list is not empty because the
                ' newest link row itself matches the query.
                strTableIDList = "(" & Mid(strTableIDList, 1, Len(strTableIDList) - 2) & ")"
                strSQL = " Update TableNo  Set CurrentAccessComputer = " & comID & " Where TableID IN " & strTableIDList
                Return dbUtil.sqlExecute(strSQL, objCnn)
            End If
        Else
            strSQL = " Update TableNo  Set CurrentAccessComputer = " & comID & " Where TableID = " & tableID
            Return dbUtil.sqlExecute(strSQL, objCnn)
        End If
    End Function

#End Region

#Region "Delete Credit Card Detail"
    ''' <summary>
    ''' Removes all temporary credit card rows for one transaction.
    ''' </summary>
    Public Shared Function DeleteCreditCardDetailInCreditCardDetailTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Delete From OrderTransactionCreditCardDetailTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function
#End Region

#Region "UnSelect"
    ''' <summary>
    ''' Moves temporary credit card rows from the old transaction key to the new one.
    ''' </summary>
    Public Shared Function UpdateTransactionIDInCreditCardDetailTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal oldTransID As Integer, ByVal oldTransComID As Integer, ByVal newTransID As Integer, ByVal newTransComID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update OrderTransactionCreditCardDetailTemp Set TransactionID = " & newTransID & ", ComputerID = " & newTransComID & " Where TransactionID = " & oldTransID & " AND ComputerID = " & oldTransComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function
#End Region

#Region "Move Table"
    ''' <summary>
    ''' Validates a table after a move or combine; returns an empty string when all checks pass,
    ''' otherwise a message for the first failing check; strSQL is reused to hold that message.
    ''' </summary>
    Public Shared Function CheckCurrentTableStatusAfterMoveTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableID As Integer, ByVal curTransID As Integer, ByVal curTransComID As Integer, ByVal currentComID As Integer, ByVal shopID As Integer) As String
        Dim curAccessComID, tableStatusID As Integer
        ' Asks for the table's current transaction with arguments 1 and shopID; no row is treated
        ' below as transaction 0 on computer 0.
        Dim dt As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(dbUtil, objCnn, tableID, 1, shopID)
        Dim strSQL As String
        Dim transComID, transID As Integer
        If dt.Rows.Count = 0 Then
            transID = 0
            transComID = 0
        Else
            transID = dt.Rows(0)("TransactionID")
            transComID = dt.Rows(0)("ComputerID")
        End If
        strSQL = "Select * From TableNo Where TableID = " & tableID
        dt = dbUtil.List(strSQL, objCnn)
        ' A missing table row sets status and access computer to -1, so the status check below
        ' fails.
        If dt.Rows.Count = 0 Then
            tableStatusID = -1
            curAccessComID = -1
        Else
            tableStatusID = dt.Rows(0)("Status")
            curAccessComID = dt.Rows(0)("CurrentAccessComputer")
        End If
        ' Checks run in order: expected transaction and computer pair, then status 1 (occupied),
        ' then the holding computer equals currentComID.
        If transID <> curTransID Or transComID <> curTransComID Then
            strSQL = "Error when Move/Combine Table : TransactionID And ComputerID At TableID " & tableID & " After Move/Combine Table is not (TransID = " & curTransID & ") (ComID = " & curTransComID & ") but it is  TransactionID = " & transID & " AND ComputerID = " & transComID
        ElseIf tableStatusID <> 1 Then
            strSQL = "Error when Move/Combine Table : TransactionID/ComputerID is the same as MoveTransactionID " & vbLf & "Current Table Status is not occupied but TableStatusID = " & tableStatusID & " ((TransID = " & curTransID & ") (ComID = " & curTransComID & "))"
        ElseIf curAccessComID <> currentComID Then
            strSQL = "Error when Move/Combine Table : TransactionID/ComputerID is the same as MoveTransactionID AND  TableStatus is occupied." & vbLf & "Current Computer Access is not ComputerID = " & currentComID & " but Current Computer Access = " & curAccessComID & " ((TransID = " & curTransID & ") (ComID = " & curTransComID & "))"
        Else
            strSQL = ""
        End If
        Return strSQL
    End Function
#End Region

#Region "Reopen Table"
    ''' <summary>
    ''' Takes WRITE locks for opening a reserved table; in MySQL a LOCK TABLES statement releases
    ''' locks the session already held, and until UNLOCK TABLES the session can use only the listed
    ''' tables. Returns 0 since no value is returned.
    ''' </summary>
    Public Shared Function LockTableForOpenReserveTable(ByVal dbutil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As Integer
        Dim strSQL As String
        strSQL = "Lock Table TableNo WRITE, OrderTransactionFront WRITE, " & _
                    " OrderTransaction WRITE, MaxTransactionNo WRITE, TableNoForOrder WRITE, DepositTransaction WRITE, " & _
                    " ReserveDetail WRITE, ReserveLink WRITE; "
        dbutil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Same locks as the reserve variant minus ReserveDetail and ReserveLink, for opening an empty
    ''' table.
    ''' </summary>
    Public Shared Function LockTableForOpenEmptyTable(ByVal dbutil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As Integer
        Dim strSQL As String
        strSQL = "Lock Table TableNo WRITE, OrderTransactionFront WRITE, " & _
                    " OrderTransaction WRITE, MaxTransactionNo WRITE, TableNoForOrder WRITE, DepositTransaction WRITE; "
        dbutil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Locks the tables used to move orders between transactions; the move link tables are per
    ''' computer, so posComID 4 locks MoveTransactionOrderLink4 and its siblings.
    ''' </summary>
    Public Shared Function LockTableForMoveTransactionTo(ByVal dbutil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal posComID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Lock Table OrderTransactionFront WRITE, OrderDetailFront WRITE, " & _
                    " OrderProductSetLinkDetailFront WRITE, OrderCommentLinkFront WRITE, HistoryOfMoveOrderDetail WRITE, " & _
                    " MoveTransactionOrderLink" & posComID & " WRITE, " & _
                    " MoveTransactionOrderCommentLink" & posComID & " WRITE, " & _
                    " MoveReturnProductLink" & posComID & " WRITE, PayByVoucherFront WRITE, " & _
                    " OrderUnSelectComponent WRITE, OrderDiscountDetailFront WRITE, " & _
                    " OrderBookRecordFront WRITE, OrderStaffDetailFront WRITE, OrderPrintNoRecordFront WRITE, " & _
                    " OrderReturnProductLinkTemp WRITE "
        ' Feature tables are locked only when the matching feature is on; any later statement
        ' touching them with the feature off would fail under the lock.
        If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            strSQL &= ", EVoucher_UseInfoFront WRITE, EVoucher_PurchaseVoucherDetailFront WRITE "
        End If
        If clsUtilData.POSHasPrepaidCardFeature = True Or clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature Then
            strSQL &= ", OrderPrepaidTopupInfoFront WRITE "
        End If
        dbutil.sqlExecute(strSQL, objCnn)
    End Function
#End Region
End Class
