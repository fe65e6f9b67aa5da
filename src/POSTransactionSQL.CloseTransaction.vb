' Shared MySQL helpers for the POS front tables that build SQL text by joining the transaction ID,
' computer ID or table ID into the statement. They run it through CDBUtil, using List to read rows
' into a DataTable and sqlExecute for writes. Most methods key on the TransactionID and ComputerID
' pair, and they cover move history, order-line durations, split and paid checks, deleting and
' closing transactions, the HasOrder flag, dummy and deleted table checks, and switching
' ProductSetType 15 off and back on. Only UpdateDurationInOrderDetail and the first
' CloseTableForOrder overload run inside a caller's MySqlTransaction. Every other statement runs
' on its own against objCnn.
Imports POSMySQL
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Partial Class POSTransactionSQL

    ''' <summary>
    ''' Writes one move-history record for every order line of the transaction, where source and
    ''' destination are the same transaction and line and only the table changes from fromTableID to
    ''' toTableID. It returns 0 whether or not any rows were found.
    ''' </summary>
    Public Shared Function InsertMoveOrderHistoryForCombineEmptyTable(ByVal dbutil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer, ByVal moveStaffID As Integer, ByVal moveDateTime As Date, ByVal frontFunctionID As Integer, ByVal moveReason As String, ByVal moveComID As Integer) As Integer
        Dim str As String = "Select OrderDetailID, ProductSetType, ProductID, Amount, OtherFoodName, Price, SubmitOrderDateTime From OrderDetailFront " & _
            "Where TransactionID = " & transID & _
            " AND ComputerID = " & transComID
        Dim dtb As DataTable = dbutil.List(str, objCnn)
        For i As Integer = 0 To dtb.Rows.Count - 1
            ' CStr on a DBNull throws, so a null OtherFoodName is blanked in the in-memory
            ' DataTable first. The change is never written back to OrderDetailFront.
            If IsDBNull(dtb.Rows(i).Item("OtherFoodName")) Then
                dtb.Rows(i).Item("OtherFoodName") = ""
            End If
            ' The same OrderDetailID and the same Amount are passed on both sides, so each line is
            ' recorded as moving its whole quantity to the new table unchanged.
            POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(dbutil, objCnn, FrontUtil.clsUtilData.dtHistoryOfMoveOrderDetailField, transID, transComID, CInt(dtb.Rows(i).Item("OrderDetailID")), fromTableID, _
            CInt(dtb.Rows(i).Item("ProductID")), CStr(dtb.Rows(i).Item("OtherFoodName")), CDec(dtb.Rows(i).Item("Amount")), CDec(dtb.Rows(i).Item("Price")), _
             transID, transComID, CInt(dtb.Rows(i).Item("OrderDetailID")), toTableID, 0, CDec(dtb.Rows(i).Item("Amount")), moveStaffID, moveComID, _
             CDate(dtb.Rows(i).Item("SubmitOrderDateTime")), moveDateTime, frontFunctionID, moveReason)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Sets the same DurationTime on the order line in OrderDetailFront and on its rows in
    ''' OrderStaffDetailFront. Both updates share objTrans, so they commit or roll back together
    ''' under the caller's transaction.
    ''' </summary>
    Public Shared Function UpdateDurationInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                 ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal newDurationTime As Integer) As Integer
        Dim str As String = " Update OrderDetailFront Set DurationTime = " & newDurationTime & _
                            " Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID & _
                            " AND  OrderDetailID = " & orderID
        dbUtil.sqlExecute(str, objCnn, objTrans)

        ' This uses the same key as the first update, so staff rows for the line stay in step with
        ' the line itself.
        str = " Update OrderStaffDetailFront Set DurationTime = " & newDurationTime & _
              " Where TransactionID = " & transID & _
              " AND ComputerID = " & transComID & _
              " AND  OrderDetailID = " & orderID
        dbUtil.sqlExecute(str, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Returns True when IsSplitTransaction is non-zero, or when it is zero but TransactionStatusID
    ''' is 15, and returns False when no row exists. For example, flag 0 with status 2 gives False,
    ''' flag 0 with status 15 gives True, and flag 1 gives True whatever the status.
    ''' </summary>
    Public Shared Function IsThisSplitTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim str As String = "Select IsSplitTransaction, TransactionStatusID From OrderTransactionFront " & _
                            "Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID

        Dim dtb As DataTable = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then
            Return False
        End If
        ' The column values are Objects compared to integers, which works through late binding.
        If dtb.Rows(0).Item("IsSplitTransaction") = 0 Then
            If dtb.Rows(0).Item("TransactionStatusID") = 15 Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' First removes the SplitOrderTransactionFront rows that point to this transaction as the
    ''' split side, then the transaction row itself. It returns whatever sqlExecute returns for the
    ''' second delete.
    ''' </summary>
    Public Shared Function DeleteOrderTransactionFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim str As String = "Delete From SplitOrderTransactionFront " & _
                            "Where SplitTransactionID = " & transID & _
                            " AND SplitComputerID = " & transComID
        dbUtil.sqlExecute(str, objCnn)

        str = "Delete From OrderTransactionFront " & _
              "Where TransactionID = " & transID & _
              " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' Finds price-calculation temp rows whose order line is gone from OrderDetailFront (the outer
    ''' join gives a null OrderDetailID) or whose amount no longer equals FoodAmount, and deletes
    ''' them in one statement. When nothing matches, intRes keeps its default of 0.
    ''' </summary>
    Public Shared Function DeleteOrderInPriceCalculateTempForOrderNotInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim intRes As Integer
        Dim dtb As DataTable
        Dim str As String = "Select  otp.OrderID From OrderDetailPriceCalculateTemp otp LEFT OUTER JOIN OrderDetailFront od " & _
                            "ON  otp.TransactionID = od.TransactionID AND otp.ComputerID = od.ComputerID AND otp.OrderID = od.OrderDetailID " & _
                            "Where otp.ComputerID = " & transComID & _
                            " AND otp.TransactionID = " & transID & _
                            " AND  ((od.OrderDetailID IS NULL) OR (od.Amount <> otp.FoodAmount))"
        dtb = dbUtil.List(str, objCnn)

        If dtb.Rows.Count <> 0 Then
            Dim strOrderID As String = ""
            ' For OrderIDs 5 and 8 this builds "5, 8, ", and the Mid call below trims it to "5, 8"
            ' for the IN list.
            For i As Integer = 0 To dtb.Rows.Count - 1
                strOrderID = strOrderID & dtb.Rows(i).Item("OrderID") & ", "
            Next
            ' Dropping the last two characters removes the trailing ", ". This is only reached
            ' when at least one row exists, so the string is never shorter than two characters.
            strOrderID = Mid(strOrderID, 1, Len(strOrderID) - 2)
            str = "Delete From OrderDetailPriceCalculateTemp Where TransactionID = " & transID & _
                        " AND ComputerID = " & transComID & _
                        " AND OrderID IN (" & strOrderID & ") "
            intRes = dbUtil.sqlExecute(str, objCnn)
        Else
            'No food is deleted, so no need to do anything
        End If
        Return intRes
    End Function

    ''' <summary>
    ''' Removes every OrderDetailPriceOtherDiscountTemp row for the transaction and returns the
    ''' sqlExecute result.
    ''' </summary>
    Public Shared Function DeleteOrderDetailPriceEachProductCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim str As String
        str = "Delete From OrderDetailPriceOtherDiscountTemp Where TransactionID = " & transID & _
               " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' True only when the transaction has a row in both OrderTransactionFront and OrderTransaction
    ''' and the two PaidTime values match. A missing row on either side gives False.
    ''' </summary>
    Public Shared Function IsTransactionAlreadyInRealTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim str As String
        Dim dtb As DataTable
        Dim frontTransPaidTime, backTransPaidTime As Date

        str = "Select PaidTime From OrderTransactionFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dtb = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then Return False
        If Not IsDBNull(dtb.Rows(0).Item("PaidTime")) Then
            frontTransPaidTime = CDate(dtb.Rows(0).Item("PaidTime"))
        Else
            ' A null PaidTime becomes Nothing, which is Date.MinValue. If both sides are null,
            ' they compare equal and the method returns True.
            frontTransPaidTime = Nothing
        End If

        str = "Select PaidTime From OrderTransaction Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dtb = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then Return False
        If Not IsDBNull(dtb.Rows(0).Item("PaidTime")) Then
            backTransPaidTime = CDate(dtb.Rows(0).Item("PaidTime"))
        Else
            backTransPaidTime = Nothing
        End If
        If frontTransPaidTime = backTransPaidTime Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts a TableNoForOrder row with HistoryTrack 99 inside the caller's transaction. Any
    ''' database exception reaches the caller.
    ''' </summary>
    Public Shared Function CloseTableForOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer) As Integer
        Dim str As String = "Insert INTO TableNoForOrder(TransactionID, ComputerID, TableNo, HistoryTrack) Values(" & _
                            transID & ", " & _
                            transComID & ", " & _
                            tableID & ",99)"
        Return dbUtil.sqlExecute(str, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Same insert without a transaction. An exception is swallowed and the function then falls
    ''' through, returning the Integer default of 0.
    ''' </summary>
    Public Shared Function CloseTableForOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection,
                                              ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer) As Integer
        Dim str As String = "Insert INTO TableNoForOrder(TransactionID, ComputerID, TableNo, HistoryTrack) Values(" &
                            transID & ", " &
                            transComID & ", " &
                            tableID & ",99)"
        Try
            Return dbUtil.sqlExecute(str, objCnn)
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' closeTime is placed into the SQL text exactly as given, so the caller must pass something
    ''' MySQL accepts as a value, such as a quoted date literal or a function call.
    ''' </summary>
    Public Shared Function SetCloseTimeForTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal closeTime As String, ByVal isFrontTable As Boolean) As Integer
        Dim str As String
        Dim tableName As String

        If isFrontTable = True Then
            ' The trailing space in the table name keeps it separate from "Set" when the strings
            ' are joined.
            tableName = "OrderTransactionFront "
        Else
            tableName = "OrderTransaction "
        End If

        str = "Update " & tableName & _
                "Set CloseTime = " & closeTime & "  Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        dbUtil.sqlExecute(str, objCnn)

    End Function

    ''' <summary>
    ''' Stamps CloseTime and the new status on the transaction row, then copies the same status onto
    ''' the transaction's SlotOrderDetailFront rows. It returns the result of the second update.
    ''' </summary>
    Public Shared Function CloseTransactionOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal transStatus As Integer, ByVal closeTime As String) As Integer
        Dim str As String = "Update OrderTransactionFront Set CloseTime = " & closeTime & ", TransactionStatusID = " & transStatus & _
                            " Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID
        dbUtil.sqlExecute(str, objCnn)

        str = "Update SlotOrderDetailFront  Set TransactionStatus = " & transStatus & _
              " Where TransactionID = " & transID & _
              " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' For each voucher payment row of the transaction, calls DeleteUseVoucherCoupon with that
    ''' row's VoucherTypeID, VoucherID and VoucherComputerID. The PayByVoucherFront rows themselves
    ''' are not deleted here.
    ''' </summary>
    Public Shared Function ClearVoucherAndCouponWhenCloseDeleteTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim count As Integer
        Dim str As String = "Select * From PayByVoucherFront Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID
        Dim dtb As DataTable = dbUtil.List(str, objCnn)
        For count = 0 To dtb.Rows.Count - 1
            POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteUseVoucherCoupon(dbUtil, objCnn, CInt(dtb.Rows(count).Item("VoucherTypeID")), CInt(dtb.Rows(count).Item("VoucherID")), CInt(dtb.Rows(count).Item("VoucherComputerID")))
        Next
    End Function

    ''' <summary>
    ''' Writes the caller's Boolean as 1 or 0 into HasOrder without looking at the actual order
    ''' lines.
    ''' </summary>
    Public Shared Function UpdateTransactionHasOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal hasOrder As Boolean) As Integer
        Dim str As String = "Update OrderTransactionFront "
        If hasOrder = True Then
            str = str & "Set HasOrder = 1 "
        Else
            str = str & "Set HasOrder = 0 "
        End If
        str = str & "Where TransactionID = " & transID & _
            " AND ComputerID = " & comID
        Return dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' Stores additionalType as given, with no check on its range.
    ''' </summary>
    Public Shared Function UpdateTransactionAdditionalType(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal additionalType As Integer) As Integer
        Dim str As String = "Update OrderTransactionFront Set TransactionAdditionalType = " & additionalType & _
                            " Where TransactionID = " & transID & _
                            " AND ComputerID = " & comID
        Return dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' True when the transaction has at least one OrderDetailFront row. It only reads and changes
    ''' nothing.
    ''' </summary>
    Public Shared Function IsTransactionHasOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim str As String = "Select * From OrderDetailFront " & _
                            "Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID
        Dim dtb As DataTable = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Counts the order lines and stores the outcome in HasOrder, so the flag matches the rows. The
    ''' Boolean is assigned to the function name before the update runs, so it is returned even
    ''' though sqlExecute's result is ignored.
    ''' </summary>
    Public Shared Function CheckAndSetHasOrdersTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim str As String = "Select * From OrderDetailFront " & _
                            "Where TransactionID = " & transID & _
                            " AND ComputerID = " & transComID
        Dim dtb As DataTable = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then
            CheckAndSetHasOrdersTransaction = False
            str = "Update OrderTransactionFront Set HasOrder = 0 " & _
                  "Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID
        Else
            CheckAndSetHasOrdersTransaction = True
            str = "Update OrderTransactionFront Set HasOrder = 1 " & _
                  "Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID

        End If
        dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' Looks up the current transaction on the table through GetCurrentTransactionIDComputerID,
    ''' then reads the stored HasOrder flag rather than counting order lines. When no transaction is
    ''' found or its IDs are null, both IDs become 0 and the lookup uses TransactionID 0 and
    ''' ComputerID 0.
    ''' </summary>
    Public Shared Function HasOrders(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal shopID As Integer) As Boolean
        Dim strSQL As String
        Dim dtbTransInf As DataTable
        Dim transID, comID As Integer
        dtbTransInf = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(dbUtil, objCnn, tableID, 1, shopID)
        If dtbTransInf.Rows.Count = 0 Then
            transID = 0
            comID = 0
        Else
            If Not IsDBNull(dtbTransInf.Rows(0).Item("TransactionID")) Then
                transID = CInt(dtbTransInf.Rows(0).Item("TransactionID"))
            Else
                transID = 0
            End If
            If Not IsDBNull(dtbTransInf.Rows(0).Item("ComputerID")) Then
                comID = CInt(dtbTransInf.Rows(0).Item("ComputerID"))
            Else
                comID = 0
            End If
        End If
        strSQL = "Select HasOrder From OrderTransactionFront Where TransactionID = " & transID & _
                  " AND ComputerID = " & comID
        dtbTransInf = dbUtil.List(strSQL, objCnn)
        If dtbTransInf.Rows.Count = 0 Then
            Return False
        End If
        ' Accepts either a numeric 1 or a Boolean True, so the check holds whichever type the
        ' column comes back as.
        If dtbTransInf.Rows(0).Item("HasOrder") = 1 Or dtbTransInf.Rows(0).Item("HasOrder") = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when IsDummy is 1. A missing table row or any exception gives False.
    ''' </summary>
    Public Shared Function IsDummyTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As Boolean
        Dim str As String = "Select IsDummy From TableNo Where TableID = " & tableID
        Dim dtb As DataTable
        Try
            dtb = dbUtil.List(str, objCnn)
            If dtb.Rows.Count = 0 Then Return False
            If dtb.Rows(0).Item("IsDummy") = 1 Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For a dummy table, the self-join reads Deleted from its parent through ParentTableID, and
    ''' otherwise from the table itself. A missing row, including a missing parent, counts as
    ''' deleted and returns True.
    ''' </summary>
    Public Shared Function IsTableDeletedStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal isTableDummy As Boolean) As Boolean
        Dim str As String
        Dim dtb As DataTable

        If isTableDummy = True Then
            str = "Select t2.Deleted From TableNo t1, TableNo t2 Where t1.TableID = " & tableID & _
            " AND t1.ParentTableID = t2.TableID "
        Else
            str = "Select Deleted From TableNo Where TableID = " & tableID
        End If

        dtb = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then Return True
        If dtb.Rows(0).Item("Deleted") = 1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The IsDummy = 1 filter leaves ordinary tables untouched even if their ID is passed. Any
    ''' error is swallowed.
    ''' </summary>
    Public Shared Function SetDeletedForDummyTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal deleted As Integer) As Integer
        Dim str As String = "Update TableNo Set Deleted = " & deleted & " Where IsDummy = 1 AND TableID = " & tableID
        Try
            dbUtil.sqlExecute(str, objCnn)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the ZoneProperty of the table's zone, or 0 when the table or its zone has no row.
    ''' </summary>
    Public Shared Function GetZonePropertyFromTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As Integer
        Dim str As String = "Select ZoneProperty From TableNo t, TableZone z Where t.TableID = " & tableID & _
                            " AND t.ZoneID = z.ZoneID "
        Dim dtb As DataTable = dbUtil.List(str, objCnn)
        If dtb.Rows.Count = 0 Then
            Return 0
        Else
            Return CInt(dtb.Rows(0).Item("ZoneProperty"))
        End If
    End Function

    ''' <summary>
    ''' Turns every order line of the transaction with ProductSetType 15 into 0.
    ''' ResetSetNormalProductSetTypeBackToCommentWithPrice below sets 15 again only for lines listed
    ''' in OrderCommentLinkFront.
    ''' </summary>
    Public Shared Function ResetSetProductSetTypeForCommentWithPrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim str As String
        str = "Update OrderDetailFront Set ProductSetType = 0 " & _
              "Where TransactionID = " & transID & _
              " AND ComputerID = " & transComID & _
              " AND  ProductSetType IN (" & 15 & ") "
        dbUtil.sqlExecute(str, objCnn)
    End Function

    ''' <summary>
    ''' Restores ProductSetType 15 on the order lines whose OrderDetailID appears in
    ''' OrderCommentLinkFront with ProductSetType 15 for the same transaction. Lines the reset above
    ''' changed that have no such link row stay at 0.
    ''' </summary>
    Public Shared Function ResetSetNormalProductSetTypeBackToCommentWithPrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim str As String

        str = "Update OrderDetailFront Set ProductSetType = " & 15 & " Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & _
                " AND  OrderDetailID IN " & _
                "(Select OrderDetailID From OrderCommentLinkFront " & _
                 " Where TransactionID = " & transID & _
                 " AND ComputerID = " & transComID & _
                 " AND ProductSetType = " & 15 & ") "
        dbUtil.sqlExecute(str, objCnn)

    End Function

End Class
