' Moves every order line of one front transaction onto another transaction, giving each line the
' next OrderDetailID after the target's current highest one and moving the per-line side tables
' with it. Three scratch tables, named with posComID as a suffix, first copy the old keys of the
' source's set/promotion links, comment links and return-product links, with -1 placeholders for
' the new keys. The loop over order lines fills those placeholders as each line is renumbered.
' Only after the loop are the real link tables rewritten from the scratch tables. The source
' transaction is then closed, unlocked and transferred, and the new IDs are returned as text.
#Region "Import"

Imports System.Collections.Generic

Imports MySql.Data.MySqlClient

Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontCenterObjectLib.FrontCenterObjectLib
Imports FrontUtil
Imports POSDBSQLFront.POSManageTransaction
Imports FrontUtil.clsUtilData
Imports POSDBSQLFront.POSUtilSQL
Imports TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument
Imports POSDBSQLFront.POSManageFrontTransactionSQL
Imports POSMySQL.POSControl
Imports POSTypeClass.POSTypeClassLib

#End Region

Partial Class POSTransactionSQL

#Region "Move Order From One Transaction To Another (At Front)"

    ''' <summary>
    ''' Returns the new OrderDetailIDs joined by ", " (for example lines moved to 5, 6 and 7 give
    ''' "5, 6, 7"), or "-1" when the source had no lines. fromOrderID and toOrderID are rebuilt from
    ''' empty and filled in step, so index i holds the old and the new ID of the i-th moved line.
    ''' </summary>
    Public Shared Function MoveTransactionTo(ByVal dbutil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transIDMoveFrom As Integer, ByVal transComIDMoveFrom As Integer, _
                                      ByRef fromOrderID() As Integer, ByVal fromTableID As Integer, _
                                      ByVal transIDMoveTo As Integer, ByVal transComIDMoveTo As Integer, _
                                      ByRef toOrderID() As Integer, ByVal toTableID As Integer, _
                                      ByVal moveStaffID As Integer, ByVal moveDateTime As Date, _
                                      ByVal frontFunctionID As Integer, ByVal moveReason As String, _
                                      ByVal posComID As Integer) As String

        'Find All order from that table
        Dim cmd As String
        Dim dt As System.Data.DataTable, dtProduct As System.Data.DataTable, dtCheck As System.Data.DataTable
        Dim rowIndex As Integer
        Dim newOrderDetailID As Integer
        Dim moveDateTimeStr As String
        Dim orderReturnProductRow() As System.Data.DataRow
        Dim otherFoodName As String
        Dim newOrderIDList As String
        Dim alreadyProcessTotalAmount As Decimal


        ' Formatted once and reused for the source's CloseTime and for the transfer call at the
        ' end, so both carry the same moment.
        moveDateTimeStr = FormatDateTimeForMySQL(moveDateTime)

        'Extra Query
        cmd = "Drop Table If Exists MoveTransactionOrderLink" & posComID
        ' Dropping before creating clears rows left by an earlier run on this computer. The later
        ' updates match on old keys and would also catch such stale rows. The posComID suffix
        ' keeps moves run from different computers in separate tables.
        dbutil.sqlExecute(cmd, objCnn)
        ' Holds the old four-part key of each set/promotion link row next to its new key. New*
        ' columns start at -1 and are filled while lines are renumbered.
        cmd = "Create Table If Not Exists MoveTransactionOrderLink" & posComID & " " _
                & "(TransactionID int NOT NULL, ComputerID int NOT NULL, OrderDetailID int NOT NULL, " _
                & " OrderLinkID int NOT NULL, NewTransactionID int NOT NULL, NewComputerID int NOT NULL, " _
                & " NewOrderDetailID int NOT NULL, NewOrderLinkID int NOT NULL); "
        dbutil.sqlExecute(cmd, objCnn)

        cmd = "Drop Table If Exists MoveTransactionOrderCommentLink" & posComID
        dbutil.sqlExecute(cmd, objCnn)
        ' OrderDetailID is the comment line itself and CommentForOrderID is the line it is
        ' attached to. Each side is renumbered in the iteration for its own line.
        cmd = "Create Table If Not Exists MoveTransactionOrderCommentLink" & posComID & " " _
                & "(TransactionID int NOT NULL, ComputerID int NOT NULL, OrderDetailID int NOT NULL, " _
                & " CommentForOrderID int NOT NULL, NewTransactionID int NOT NULL, NewComputerID int NOT NULL, " _
                & " NewOrderDetailID int NOT NULL, NewCommentForOrderID int NOT NULL); "
        dbutil.sqlExecute(cmd, objCnn)

        cmd = "Drop Table If Exists MoveReturnProductLink" & posComID
        dbutil.sqlExecute(cmd, objCnn)
        ' Pairs a line with the line it was returned from. Both IDs change during the move, so
        ' both old and new values are kept.
        cmd = "Create Table If Not Exists MoveReturnProductLink" & posComID & " " _
                & "(TransactionID int NOT NULL, ComputerID int NOT NULL, OrderDetailID int NOT NULL, " _
                & " ReturnFromOrderDetailID int NOT NULL, NewTransactionID int NOT NULL, NewComputerID int NOT NULL, " _
                & " NewOrderDetailID int NOT NULL, NewReturnFromOrderDetailID int NOT NULL); "
        dbutil.sqlExecute(cmd, objCnn)

        'Lock Table
        LockTableForMoveTransactionTo(dbutil, objCnn, posComID)

        'Update Table
        cmd = "Select NoCustomer, NoCustomerWhenOpen, HasOrder From OrderTransactionFront " _
             & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' The source transaction row must exist, because Rows(0) is read directly below.
        dtCheck = dbutil.List(cmd, objCnn)

        ' Adds the source's customer counts to the target's. For example, a source with 2
        ' customers moved onto a target with 3 leaves the target with 5.
        cmd = "Update OrderTransactionFront Set NoCustomer = NoCustomer + " & dtCheck.Rows(0).Item("NoCustomer") _
            & ", NoCustomerWhenOpen = NoCustomerWhenOpen + " & dtCheck.Rows(0).Item("NoCustomerWhenOpen") & " "

        ' HasOrder on the target is only ever raised here. If the source had no order, the target
        ' keeps its own flag.
        If dtCheck.Rows(0).Item("HasOrder") = 1 Then
            cmd = cmd & ", HasOrder = 1 "
        End If
        cmd = cmd & "Where TransactionID = " & transIDMoveTo & " AND ComputerID = " & transComIDMoveTo
        dbutil.sqlExecute(cmd, objCnn)

        'Add OrderLink For Promotion (MT with P)
        cmd = "Insert INTO MoveTransactionOrderLink" & posComID & " " _
             & "Select TransactionID, ComputerID, OrderDetailID, OrderLinkID, " _
             & transIDMoveTo & ", " & transComIDMoveTo & ", -1, -1 " _
             & "From OrderProductSetLinkDetailFront " _
             & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' Every set/promotion link of the source is copied with NewOrderDetailID and
        ' NewOrderLinkID at -1. They are filled in when the matching lines are renumbered in the
        ' loop.
        dbutil.sqlExecute(cmd, objCnn)

        'Add Comment For Order
        cmd = "Insert INTO MoveTransactionOrderCommentLink" & posComID & " " _
             & "Select TransactionID, ComputerID, OrderDetailID, CommentForOrderID, " _
             & transIDMoveTo & ", " & transComIDMoveTo & ", -1, -1 " _
             & "From OrderCommentLinkFront " _
             & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom _
             & " AND  CommentForOrderID <> 0 "
        ' Comments attached to a line get NewCommentForOrderID -1, which is filled when that
        ' parent line is renumbered.
        dbutil.sqlExecute(cmd, objCnn)

        cmd = "Insert INTO MoveTransactionOrderCommentLink" & posComID & " " _
             & "Select TransactionID, ComputerID, OrderDetailID, CommentForOrderID, " _
             & transIDMoveTo & ", " & transComIDMoveTo & ", -1, 0 " _
             & "From OrderCommentLinkFront " _
             & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom _
             & " AND  CommentForOrderID = 0 "
        ' Free comments (CommentForOrderID 0) have no parent line to renumber. Their new
        ' CommentForOrderID is preset to 0, so the final rewrite keeps it at 0.
        dbutil.sqlExecute(cmd, objCnn)

        'Add OrderLink For Product
        cmd = "Insert INTO MoveReturnProductLink" & posComID & " " _
             & "Select TransactionID, ComputerID, OrderDetailID, ReturnFromOrderDetailID, " _
             & transIDMoveTo & ", " & transComIDMoveTo & ", -1, -1 " _
             & "From OrderReturnProductLinkTemp " _
             & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' Return links start with both new IDs at -1. Which column is filled depends on the sign
        ' of each line's Amount in the loop.
        dbutil.sqlExecute(cmd, objCnn)

        'Update Order
        ' Get all order from table MoveFrom
        cmd = "Select OrderDetailID, ProductSetType, ProductID, Amount, OtherFoodName, Price, " _
            & "SUbmitOrderDateTime From OrderDetailFront " _
            & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' Each source line gets the next free number in the target in the order rows come back
        ' here, so this order decides their order in the target.
        dt = dbutil.List(cmd, objCnn)

        ' The target's existing product summary is loaded only when program property 127 is
        ' nonzero. It is used to write the target's prior totals into move history. With an empty
        ' table, the matching block and the second loop both do nothing.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 127, 0) <> 0 Then
            dtProduct = GetOrderProductForCopyOrderTo(dbutil, objCnn, transIDMoveTo, transComIDMoveTo)
        Else
            dtProduct = New DataTable
        End If

        ' Both ByRef arrays are reset to zero length, so they hold only the pairs from this call.
        ReDim fromOrderID(-1)
        ReDim toOrderID(-1)

        newOrderIDList = ""
        ' Each iteration moves one source line into the target and then updates every table and
        ' scratch row that refers to it by its old ID.
        For rowIndex = 0 To dt.Rows.Count - 1
            'Update Order
            cmd = "Select Max(OrderDetailID) + 1 as NewID From OrderDetailFront " _
                 & "Where TransactionID = " & transIDMoveTo & " AND ComputerID = " & transComIDMoveTo
            dtCheck = dbutil.List(cmd, objCnn)
            ' An empty target makes Max return NULL, so numbering starts at 1.
            If dtCheck.Rows.Count = 0 Then
                newOrderDetailID = 1
            ElseIf IsDBNull(dtCheck.Rows(0).Item("NewID")) Then
                newOrderDetailID = 1
            Else
                newOrderDetailID = CInt(dtCheck.Rows(0).Item("NewID"))
            End If

            ' The line's key is changed in place rather than copied. LastTransactionID and
            ' LastComputerID keep where the line came from.
            cmd = "Update OrderDetailFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo & " ,LastTransactionID = " & transIDMoveFrom _
                 & " ,LastComputerID = " & transComIDMoveFrom _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "  AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)

            ' Each array grows by one slot per line, and the old and new IDs go into the same
            ' index.
            ReDim Preserve fromOrderID(fromOrderID.Length)
            fromOrderID(fromOrderID.Length - 1) = CInt(dt.Rows(rowIndex).Item("OrderDetailID"))

            ReDim Preserve toOrderID(toOrderID.Length)
            toOrderID(toOrderID.Length - 1) = newOrderDetailID

            ' Every dependent table keyed by OrderDetailID, TransactionID and ComputerID gets the
            ' same new key. Otherwise its rows would stay under the source transaction with an ID
            ' that no longer exists there.
            cmd = "Update OrderUnSelectComponent Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)


            cmd = "Update OrderDiscountDetailFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)


            cmd = "Update OrderBookRecordFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)


            cmd = "Update OrderPrintNoRecordFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)

            'Table Side Table
            cmd = "Update OrderStaffDetailFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                 & " ,ComputerID = " & transComIDMoveTo _
                 & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                 & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)

            ' E-voucher purchase rows are moved only when that feature is on.
            If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
                'EVoucher Table
                cmd = "Update EVoucher_PurchaseVoucherDetailFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                     & " ,ComputerID = " & transComIDMoveTo _
                     & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                     & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
                dbutil.sqlExecute(cmd, objCnn)
            End If

            ' Prepaid top-up info is moved when either the prepaid or the cash-card flag is set.
            ' The ValueDesign log is moved only with the cash-card flag.
            If clsUtilData.POSHasPrepaidCardFeature = True Or clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
                cmd = "Update OrderPrepaidTopupInfoFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                     & " ,ComputerID = " & transComIDMoveTo _
                     & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                     & " AND TransactionID = " & transIDMoveFrom & "      AND ComputerID = " & transComIDMoveFrom
                dbutil.sqlExecute(cmd, objCnn)
                If clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
                    cmd = "Update ValueDesign_LogInfo Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                         & " ,ComputerID = " & transComIDMoveTo _
                         & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                         & " AND " _
                         & " TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
                    dbutil.sqlExecute(cmd, objCnn)
                End If
            End If

            If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                'Update OrderAPI
                cmd = "Update OrderDetailOrderAPIFront Set OrderDetailID = " & newOrderDetailID & ", TransactionID = " & transIDMoveTo _
                     & " ,ComputerID = " & transComIDMoveTo _
                     & " Where OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") _
                     & " AND " _
                     & " TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
                dbutil.sqlExecute(cmd, objCnn)
            End If


            'Update MoveTransactionOrderCommentLink
            Select Case dt.Rows(rowIndex).Item("ProductSetType")
                ' For a comment line, its own OrderDetailID in the comment scratch table is
                ' renumbered. For any other line, comments that point at it through
                ' CommentForOrderID take the new number. A comment and its parent can come in
                ' either order, and both columns are filled once both have been processed.
                Case 16, 14, 15
                    'COmment
                    cmd = " Update MoveTransactionOrderCommentLink" & posComID _
                         & " Set NewOrderDetailID = " & newOrderDetailID _
                         & " Where TransactionID = " & transIDMoveFrom _
                         & " AND ComputerID = " & transComIDMoveFrom _
                         & " AND OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                    dbutil.sqlExecute(cmd, objCnn)
                Case Else
                    'Update Comment For Order
                    cmd = " Update MoveTransactionOrderCommentLink" & posComID _
                         & " Set NewCommentForOrderID = " & newOrderDetailID _
                         & " Where TransactionID = " & transIDMoveFrom _
                         & " AND ComputerID = " & transComIDMoveFrom _
                         & " AND CommentForOrderID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                    dbutil.sqlExecute(cmd, objCnn)
            End Select

            'Update MoveTransactionOrderLink
            Select Case dt.Rows(rowIndex).Item("ProductSetType")
                ' For these parent types, link rows whose OrderLinkID is this line get the new
                ' link ID.
                Case 6, 7, 1, -2 'Pack Deal, Promotion, Set, Buy n get m
                    '1, -2 No need to select link
                    cmd = " Update MoveTransactionOrderLink" & posComID _
                         & " Set NewOrderLinkID = " & newOrderDetailID _
                         & " Where TransactionID = " & transIDMoveFrom _
                         & " AND ComputerID = " & transComIDMoveFrom _
                         & " AND OrderLinkID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                    dbutil.sqlExecute(cmd, objCnn)
                ' For these types the link row's own OrderDetailID is renumbered. Lines of any
                ' other ProductSetType leave the link scratch table untouched.
                Case -3, -1, -6 '-3 จัดกับข้าว, -1 ค่าบริการ, -6 ค่าบริการเพิ่ม
                    'Update Product Order
                    cmd = " Update MoveTransactionOrderLink" & posComID _
                         & " Set NewOrderDetailID = " & newOrderDetailID _
                         & " Where TransactionID = " & transIDMoveFrom _
                         & " AND ComputerID = " & transComIDMoveFrom _
                         & " AND OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                    dbutil.sqlExecute(cmd, objCnn)
            End Select

            'Update MoveReturnProductLink
            If dt.Rows(rowIndex).Item("Amount") < 0 Then
                ' A line with a negative Amount is treated as the returning side, so its own
                ' OrderDetailID in the return scratch table is renumbered.
                cmd = " Update MoveReturnProductLink" & posComID _
                     & " Set NewOrderDetailID = " & newOrderDetailID _
                     & " Where TransactionID = " & transIDMoveFrom _
                     & " AND ComputerID = " & transComIDMoveFrom _
                     & " AND OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                dbutil.sqlExecute(cmd, objCnn)
            Else
                ' A line with zero or positive Amount is treated as a possible origin, so every
                ' return row whose ReturnFromOrderDetailID points at it takes the new number.
                cmd = " Update MoveReturnProductLink" & posComID _
                     & " Set NewReturnFromOrderDetailID = " & newOrderDetailID _
                     & " Where TransactionID = " & transIDMoveFrom _
                     & " AND ComputerID = " & transComIDMoveFrom _
                     & " AND ReturnFromOrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID")
                dbutil.sqlExecute(cmd, objCnn)
            End If

            'Insert History
            If IsDBNull(dt.Rows(rowIndex).Item("OtherFoodName")) = False Then
                ' A NULL name is passed to history as an empty string.
                otherFoodName = dt.Rows(rowIndex).Item("OtherFoodName")
            Else
                otherFoodName = ""
            End If

            If IsDBNull(dt.Rows(rowIndex).Item("SubmitOrderDateTime")) Then
                ' Only the in-memory row is changed, to Date.MinValue, so the CDate call below
                ' does not fail on DBNull. The database row keeps its NULL.
                dt.Rows(rowIndex).Item("SubmitOrderDateTime") = Date.MinValue
            End If

            ' Stays 0 unless a target summary row matches this line's product.
            alreadyProcessTotalAmount = 0
            If dtProduct.Rows.Count <> 0 Then
                ' ProductID 0 lines are matched by OtherFoodName and ProductSetType. Other lines
                ' are matched by ProductID and ProductSetType. The name passes through
                ' ReplaceSuitableStringForSQL before it goes into the Select filter.
                If dt.Rows(rowIndex).Item("ProductID") = 0 Then
                    orderReturnProductRow = dtProduct.Select("OtherFoodName = '" & _
                                                             ReplaceSuitableStringForSQL(dt.Rows(rowIndex).Item("OtherFoodName")) _
                                                             & "' AND ProductSetType = " & dt.Rows(rowIndex).Item("ProductSetType"))
                Else
                    orderReturnProductRow = dtProduct.Select("ProductID = " & dt.Rows(rowIndex).Item("ProductID") _
                                                             & " AND ProductSetType = " & dt.Rows(rowIndex).Item("ProductSetType"))
                End If

                ' Only the first matching summary row is used. Its TotalAmount goes into history,
                ' and it is marked AlreadyProcess = 1 so the second loop skips it. Several moved
                ' lines with the same product each record that same total.
                If orderReturnProductRow.Length > 0 Then
                    alreadyProcessTotalAmount = CDec(orderReturnProductRow(0).Item("TotalAmount"))
                    orderReturnProductRow(0).Item("AlreadyProcess") = 1
                End If
            End If

            ' Writes one history row per moved line. The row holds old and new keys, both table
            ' IDs, amount, price, the target's prior total for the product, and the moved amount.
            POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(dbutil, objCnn, clsUtilData.dtHistoryOfMoveOrderDetailField, _
                                               transIDMoveFrom, transComIDMoveFrom, CInt(dt.Rows(rowIndex).Item("OrderDetailID")), _
                                               fromTableID, CInt(dt.Rows(rowIndex).Item("ProductID")), _
                                               otherFoodName, _
                                               CDec(dt.Rows(rowIndex).Item("Amount")), _
                                               CDec(dt.Rows(rowIndex).Item("Price")), _
                                               transIDMoveTo, transComIDMoveTo, newOrderDetailID, toTableID, alreadyProcessTotalAmount, CDec(dt.Rows(rowIndex).Item("Amount")), _
                                               moveStaffID, posComID, CDate(dt.Rows(rowIndex).Item("SubmitOrderDateTime")), moveDateTime, _
                                               frontFunctionID, moveReason)

            ' Each ID is followed by ", ". The final two characters are trimmed before returning.
            newOrderIDList = newOrderIDList & newOrderDetailID & ", "

        Next

        ' Target products that no moved line matched still get a history row. That row has source
        ' OrderDetailID 0, amount 0 and the product's MinOrderDetailID as the new key.
        For rowIndex = 0 To dtProduct.Rows.Count - 1

            If dtProduct.Rows(rowIndex).Item("AlreadyProcess") = 0 Then
                If IsDBNull(dtProduct.Rows(rowIndex).Item("OtherFoodName")) Then
                    ' Set in memory only, so the CStr call below gets a string.
                    dtProduct.Rows(rowIndex).Item("OtherFoodName") = ""
                End If
                'Insert History
                POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(dbutil, objCnn, clsUtilData.dtHistoryOfMoveOrderDetailField, _
                                                   transIDMoveFrom, transComIDMoveFrom, 0, _
                                                   fromTableID, CInt(dtProduct.Rows(rowIndex).Item("ProductID")), _
                                                   CStr(dtProduct.Rows(rowIndex).Item("OtherFoodName")), _
                                                    0, _
                                                   CDec(dtProduct.Rows(rowIndex).Item("Price")), _
                                                   transIDMoveTo, transComIDMoveTo, CInt(dtProduct.Rows(rowIndex).Item("MinOrderDetailID")), toTableID, CDec(dtProduct.Rows(rowIndex).Item("TotalAmount")), 0, _
                                                   moveStaffID, posComID, CDate(dtProduct.Rows(rowIndex).Item("SubmitOrderDateTime")), moveDateTime, _
                                                   frontFunctionID, moveReason)
            End If

        Next

        cmd = "Select * From PayByVoucherFront " _
            & "Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' The source's voucher payments are read first so the loop can delete any matching copies
        ' on the target.
        dt = dbutil.List(cmd, objCnn)
        For rowIndex = 0 To dt.Rows.Count - 1
            ' Removes a row for the same VoucherID and VoucherTypeID from the target before the
            ' source rows are moved. This way the target ends with one row per voucher.
            cmd = "Delete From PayByVoucherFront " _
                & "Where TransactionID = " & transIDMoveTo & " AND ComputerID = " & transComIDMoveTo _
                & " AND " _
                & " VoucherID = " & dt.Rows(rowIndex).Item("VoucherID") _
                & " AND VoucherTypeID = " & dt.Rows(rowIndex).Item("VoucherTypeID")
            dbutil.sqlExecute(cmd, objCnn)
        Next

        ' dt still holds the source voucher list here. The move runs only if the source had
        ' vouchers.
        If dt.Rows.Count > 0 Then
            'After shipment Case
            cmd = "Update PayByVoucherFront " _
                & "Set TransactionID = " & transIDMoveTo & ", ComputerID = " & transComIDMoveTo _
                & " Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)
        End If

        ' When the e-voucher feature is on, every e-voucher use of the source is moved to the
        ' target.
        If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            'After shipment Case
            cmd = "Update EVoucher_UseInfoFront " _
                & "Set TransactionID = " & transIDMoveTo & ", ComputerID = " & transComIDMoveTo _
                & " Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
            dbutil.sqlExecute(cmd, objCnn)
        End If

        ' The real link tables are rewritten only now, when every New* value is known. Each end of
        ' a link belongs to a line that may be handled in a different iteration. Each scratch
        ' row's old four-part key finds exactly the live row to update.
        cmd = "Select * From MoveTransactionOrderLink" & posComID
        dt = dbutil.List(cmd, objCnn)
        For rowIndex = 0 To dt.Rows.Count - 1
            cmd = "Update OrderProductSetLinkDetailFront " _
                    & "Set TransactionID = " & dt.Rows(rowIndex).Item("NewTransactionID") & ", " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("NewComputerID") & ", " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("NewOrderDetailID") & ", " _
                    & " OrderLinkID = " & dt.Rows(rowIndex).Item("NewOrderLinkID") & " " _
                    & "Where TransactionID = " & dt.Rows(rowIndex).Item("TransactionID") & " AND " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("ComputerID") & " AND " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") & " AND " _
                    & " OrderLinkID = " & dt.Rows(rowIndex).Item("OrderLinkID")
            dbutil.sqlExecute(cmd, objCnn)
        Next

        cmd = "Select * From MoveTransactionOrderCommentLink" & posComID
        dt = dbutil.List(cmd, objCnn)
        ' Rewrites comment links in the same way. Free comments keep CommentForOrderID 0 because
        ' of the preset value.
        For rowIndex = 0 To dt.Rows.Count - 1
            cmd = "Update OrderCommentLinkFront " _
                    & "Set TransactionID = " & dt.Rows(rowIndex).Item("NewTransactionID") & ", " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("NewComputerID") & ", " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("NewOrderDetailID") & ", " _
                    & " CommentForOrderID = " & dt.Rows(rowIndex).Item("NewCommentForOrderID") & " " _
                    & "Where TransactionID = " & dt.Rows(rowIndex).Item("TransactionID") & " AND " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("ComputerID") & " AND " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") & " AND " _
                    & " CommentForOrderID = " & dt.Rows(rowIndex).Item("CommentForOrderID")
            dbutil.sqlExecute(cmd, objCnn)
        Next

        cmd = "Select * From MoveReturnProductLink" & posComID
        dt = dbutil.List(cmd, objCnn)
        ' Rewrites return links from the scratch table, setting both the returning line and the
        ' line it came from to their new IDs.
        For rowIndex = 0 To dt.Rows.Count - 1
            cmd = "Update OrderReturnProductLinkTemp " _
                    & "Set TransactionID = " & dt.Rows(rowIndex).Item("NewTransactionID") & ", " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("NewComputerID") & ", " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("NewOrderDetailID") & ", " _
                    & " ReturnFromOrderDetailID = " & dt.Rows(rowIndex).Item("NewReturnFromOrderDetailID") & " " _
                    & "Where TransactionID = " & dt.Rows(rowIndex).Item("TransactionID") & " AND " _
                    & " ComputerID = " & dt.Rows(rowIndex).Item("ComputerID") & " AND " _
                    & " OrderDetailID = " & dt.Rows(rowIndex).Item("OrderDetailID") & " AND " _
                    & " ReturnFromOrderDetailID = " & dt.Rows(rowIndex).Item("ReturnFromOrderDetailID")
            dbutil.sqlExecute(cmd, objCnn)
        Next

        'Drop Extra Table
        cmd = "Drop Table If Exists MoveTransactionOrderLink" & posComID
        ' The scratch tables are dropped once applied. The next run drops them again before use
        ' anyway.
        dbutil.sqlExecute(cmd, objCnn)

        cmd = "Drop Table If Exists MoveTransactionOrderCommentLink" & posComID
        dbutil.sqlExecute(cmd, objCnn)

        cmd = "Drop Table If Exists MoveReturnProductLink" & posComID
        dbutil.sqlExecute(cmd, objCnn)

        'Update status from moveFrom
        cmd = "Update OrderTransactionFront Set TransactionStatusID = 7, HasOrder = 0, CloseTime = " & moveDateTimeStr _
             & " Where TransactionID = " & transIDMoveFrom & " AND ComputerID = " & transComIDMoveFrom
        ' The source, now without lines, is marked with TransactionStatusID 7 and HasOrder 0, and
        ' CloseTime is set to the move time.
        dbutil.sqlExecute(cmd, objCnn)

        ' Locks taken before the updates are released before the transfer call runs on the same
        ' connection.
        UnLockAllTable(dbutil, objCnn)
        ' The closed source transaction is passed to TransferTransactionFromFrontToRealTable with
        ' the current program, shop, computer and staff settings.
        TransferTransactionFromFrontToRealTable(dbutil, objCnn, transIDMoveFrom, transComIDMoveFrom, _
                                                clsUtilData.POSProgramPropertyList, _
                                                clsUtilData.POSMainProperty, clsUtilData.POSShopProperty, _
                                                clsUtilData.POSComputerProperty, False, clsUtilData.POSStaffData.iStaffID, _
                                                clsUtilData.POSComputerID, clsUtilData.POSUseLockTableFunction, _
                                                moveDateTimeStr)

        ' An empty list means the source had no order lines.
        If newOrderIDList = "" Then
            Return "-1"
        Else
            Return Mid(newOrderIDList, 1, Len(newOrderIDList) - 2)
        End If

    End Function

#End Region

End Class
