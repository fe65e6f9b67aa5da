' Moves a chosen set of order lines from one transaction and table to another in the front-end
' order tables, giving each line the next free OrderDetailID in the target transaction. The
' caller's ID list is widened with the set-component and comment lines linked to it. Those link
' rows are staged in scratch tables, named after posComID, that hold their old keys and
' placeholders for the new ones. One loop then rekeys each order line and its dependent rows,
' fills in the staged mapping and writes a move-history record. The staged link rows are applied
' and the scratch tables dropped, and the new IDs are returned as a comma-separated string and
' also reported through the ByRef arrays.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient

Partial Friend Class POSTransactionSQL

    ''' <summary>
    ''' Returns "" when nothing is moved, otherwise the new IDs, such as "5, 6". On input
    ''' moveOrderID lists source OrderDetailIDs; on output it and moveToOrderID and moveToAmount are
    ''' rebuilt as parallel arrays covering every line actually moved. All SQL runs through dbutil
    ''' on objCnn.
    ''' </summary>
    Public Shared Function MoveOrderTo(ByVal dbutil As CDBUtil, ByVal objCnn As MySqlConnection, ByRef moveOrderID() As Integer, ByVal newTransID As Integer, ByVal newTransComID As Integer, _
                             ByVal newTableID As Integer, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromTableID As Integer, _
                             ByVal moveStaffID As Integer, ByVal moveDateTime As Date, ByVal frontFunctionID As Integer, ByVal moveReason As String, ByVal posComID As Integer, _
                             ByRef moveToOrderID() As Integer, ByRef moveToAmount() As Decimal) As String
        Dim dtProductID As DataTable, dtNewID As DataTable, dtOrderID As DataTable
        Dim i As Integer
        Dim strSQL As String
        Dim NewID As Integer
        Dim moveOrderDetail As String = ""
        ' These flags record whether each scratch table was created, and they gate both the
        ' per-line mapping updates and the final apply-and-drop steps.
        Dim moveSetLink As Boolean, moveOrderCommentLink As Boolean

        ' Builds the SQL IN list: {3, 5} gives "3, 5, " here, and the Mid call below strips the
        ' trailing ", " to leave "3, 5".
        For i = 0 To moveOrderID.Length - 1
            moveOrderDetail = moveOrderDetail & moveOrderID(i) & ", "
        Next
        ' An empty input array ends the call here, and the ByRef arrays are left as they were
        ' passed in.
        If Trim(moveOrderDetail) = "" Then Return ""
        moveOrderDetail = Mid(moveOrderDetail, 1, Len(moveOrderDetail) - 2)

        '****************************************************************************************************
        'Insert Setlink เพิ่ม
        strSQL = "Select OrderDetailID From OrderProductSetLinkDetailFront Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND  OrderLinkID IN (" & moveOrderDetail & ")"
        ' Finds set link rows whose OrderLinkID is one of the chosen lines; the OrderDetailID
        ' lines they point to are moved along with them.
        dtOrderID = dbutil.List(strSQL, objCnn)
        If dtOrderID.Rows.Count > 0 Then
            moveSetLink = True
            ' Any table left over from an earlier run on this computer is dropped first, so its
            ' mapping rows cannot be applied a second time.
            strSQL = "Drop Table If Exists MoveOrderLink" & posComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Create Table If Not Exists MoveOrderLink" & posComID & " " & _
                     "(TransactionID int NOT NULL, ComputerID int NOT NULL, OrderDetailID int NOT NULL, " & _
                     " OrderLinkID int NOT NULL, NewTransactionID int NOT NULL, NewComputerID int NOT NULL, " & _
                     " NewOrderDetailID int NOT NULL, NewOrderLinkID int NOT NULL); "

            dbutil.sqlExecute(strSQL, objCnn)

            ' Copies each matching link row with its old keys and the target transaction, putting
            ' -1 in both new-ID columns until the loop below learns the new IDs.
            strSQL = "Insert INTO MoveOrderLink" & posComID & " " & _
                     "Select TransactionID, ComputerID, OrderDetailID, OrderLinkID, " & _
                     newTransID & ", " & newTransComID & ", -1, -1 From OrderProductSetLinkDetailFront " & _
                     "Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND  OrderLinkID IN (" & moveOrderDetail & ")"
            dbutil.sqlExecute(strSQL, objCnn)
            ' Appends the linked detail IDs, so "3, 5" might become "3, 5, 8, 9"; those lines are
            ' then moved too, and the comment-link query below also sees them.
            For i = 0 To dtOrderID.Rows.Count - 1
                moveOrderDetail = moveOrderDetail & ", " & dtOrderID.Rows(i).Item("OrderDetailID")
            Next
        Else
            moveSetLink = False
        End If

        '****************************************************************************************************
        'Insert OrderCommentLink
        strSQL = "Select OrderDetailID From OrderCommentLinkFront Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND  CommentForOrderID IN (" & moveOrderDetail & ")"

        ' The same staging for comment links, keyed on CommentForOrderID, and it runs against the
        ' already widened list; the comment lines found are appended in turn.
        dtOrderID = dbutil.List(strSQL, objCnn)
        If dtOrderID.Rows.Count > 0 Then
            moveOrderCommentLink = True
            strSQL = "Drop Table If Exists MoveOrderCommentLink" & posComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Create Table If Not Exists MoveOrderCommentLink" & posComID & " " & _
                     "(TransactionID int NOT NULL, ComputerID int NOT NULL, OrderDetailID int NOT NULL, " & _
                     " CommentForOrderID int NOT NULL, NewTransactionID int NOT NULL, NewComputerID int NOT NULL, " & _
                     " NewOrderDetailID int NOT NULL, NewCommentForOrderID int NOT NULL); "

            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Insert INTO MoveOrderCommentLink" & posComID & " " & _
                     "Select TransactionID, ComputerID, OrderDetailID, CommentForOrderID, " & _
                     newTransID & ", " & newTransComID & ", -1, -1 From OrderCommentLinkFront " & _
                     "Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND  CommentForOrderID IN (" & moveOrderDetail & ")"
            dbutil.sqlExecute(strSQL, objCnn)

            For i = 0 To dtOrderID.Rows.Count - 1
                moveOrderDetail = moveOrderDetail & ", " & dtOrderID.Rows(i).Item("OrderDetailID")
            Next
        Else
            moveOrderCommentLink = False
        End If

        Dim moveToOrderDetail As String = ""
        '****************************************************************************************************
        strSQL = "Select OrderDetailID, ProductSetType, ProductID, Amount, OtherFoodName, Price, SubmitOrderDateTime From OrderDetailFront " & _
                 "Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND  OrderDetailID IN (" & moveOrderDetail & ")"
        ' One row per line to move; IDs in the list that are not in the source transaction simply
        ' return no row. The row order here decides the order in which new IDs are handed out.
        dtOrderID = dbutil.List(strSQL, objCnn)

        ' Only when program property 127 is nonzero are the target's existing order products
        ' loaded for matching below; otherwise the empty table leaves alreadyUsed at 0 for every
        ' line.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 127, 0) <> 0 Then
            dtProductID = POSDBSQLFront.POSManageTransaction.GetOrderProductForCopyOrderTo(dbutil, objCnn, newTransID, newTransComID)
        Else
            dtProductID = New DataTable
        End If

        ' The three output arrays restart empty and each grow by one per iteration, so index k
        ' refers to the same moved line in all three.
        ReDim moveOrderID(-1)
        ReDim moveToOrderID(-1)
        ReDim moveToAmount(-1)
        For i = 0 To dtOrderID.Rows.Count - 1
            ' This is queried on every pass, and because the previous line has already been
            ' rekeyed into the target transaction the maximum advances: a target whose highest ID
            ' is 4 gives 5, then 6. With no rows in the target, Max is NULL and NewID becomes 1.
            strSQL = "Select Max(OrderDetailID) + 1 as NewID From OrderDetailFront Where TransactionID = " & newTransID & " AND ComputerID = " & newTransComID
            dtNewID = dbutil.List(strSQL, objCnn)
            If dtNewID.Rows.Count = 0 Then
                NewID = 1
            Else
                If IsDBNull(dtNewID.Rows(0).Item("NewID")) Then
                    NewID = 1
                Else
                    NewID = dtNewID.Rows(0).Item("NewID")
                End If
            End If

            ' From here moveOrderID holds the source ID of each moved line, including linked lines
            ' the caller did not pass in.
            ReDim Preserve moveOrderID(moveOrderID.Length)
            moveOrderID(moveOrderID.Length - 1) = dtOrderID.Rows(i).Item("OrderDetailID")

            ReDim Preserve moveToOrderID(moveToOrderID.Length)
            moveToOrderID(moveToOrderID.Length - 1) = NewID
            ReDim Preserve moveToAmount(moveToAmount.Length)
            moveToAmount(moveToAmount.Length - 1) = dtOrderID.Rows(i).Item("Amount")

            ' Rekeys the line into the target transaction under NewID and keeps the source
            ' transaction in LastTransactionID and LastComputerID. The updates that follow use the
            ' same old key to carry the line's dependent rows across.
            strSQL = "Update OrderDetailFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & " ,LastTransactionID = " & fromTransID & " ,LastComputerID = " & fromTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            ' Each dependent table is matched on the old line ID plus the source transaction and
            ' computer and moved to the same new key, so it stays attached to the line. This table
            ' calls the column OrderID.
            strSQL = "Update OrderDetailPriceCalculateTemp Set OrderID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderUnSelectComponent Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderDiscountDetailFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderPromotionDiscountDetailFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderBookRecordFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderPrintNoRecordFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            strSQL = "Update OrderStaffDetailFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
            dbutil.sqlExecute(strSQL, objCnn)

            ' Feature-specific tables are only touched when the matching feature setting is on;
            ' the ValueDesign log also requires the prepaid or cash-card condition above it.
            If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
                strSQL = "Update EVoucher_PurchaseVoucherDetailFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
                dbutil.sqlExecute(strSQL, objCnn)
            End If

            If FrontUtil.clsUtilData.POSHasPrepaidCardFeature Or FrontUtil.clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature Then
                strSQL = "Update OrderPrepaidTopupInfoFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
                dbutil.sqlExecute(strSQL, objCnn)

                If FrontUtil.clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature Then
                    strSQL = "Update ValueDesign_LogInfo Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                    " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
                    dbutil.sqlExecute(strSQL, objCnn)
                End If
            End If

            If FrontUtil.clsUtilData.POSOrderingFromWebAPIFeature = True Then
                strSQL = "Update OrderDetailOrderAPIFront Set OrderDetailID = " & NewID & ", TransactionID = " & newTransID & " ,ComputerID = " & newTransComID & _
                " Where OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & " TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID
                dbutil.sqlExecute(strSQL, objCnn)
            End If

            ' Writes the new ID into the staged mapping. For types 6, 7, 1 and -2 it fills
            ' NewOrderLinkID on rows where this line is the link target; for -3, -1 and -6 it
            ' fills NewOrderDetailID where this line is the detail. Other types leave the mapping
            ' unchanged.
            If moveSetLink = True Then
                Select Case dtOrderID.Rows(i).Item("ProductSetType")
                    Case 6, 7, 1, -2

                        strSQL = " Update MoveOrderLink" & posComID & " Set NewOrderLinkID = " & NewID & " Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND OrderLinkID = " & dtOrderID.Rows(i).Item("OrderDetailID")
                        dbutil.sqlExecute(strSQL, objCnn)

                    Case -3, -1, -6
                        '************************************************************************************************************************
                        'item ปกติ หรือ ชุดเอาเกิน

                        strSQL = " Update MoveOrderLink" & posComID & " Set NewOrderDetailID = " & NewID & " Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID")
                        dbutil.sqlExecute(strSQL, objCnn)

                End Select
            End If

            ' Types 16, 14 and 15 fill NewOrderDetailID for rows where this line is the comment;
            ' every other type fills NewCommentForOrderID on rows whose comment points at this
            ' line.
            If moveOrderCommentLink = True Then
                Select Case dtOrderID.Rows(i).Item("ProductSetType")
                    Case 16, 14, 15
                        strSQL = " Update MoveOrderCommentLink" & posComID & " Set NewOrderDetailID = " & NewID & " Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID")
                        dbutil.sqlExecute(strSQL, objCnn)
                    Case Else
                        strSQL = " Update MoveOrderCommentLink" & posComID & " Set NewCommentForOrderID = " & NewID & " Where TransactionID = " & fromTransID & " AND ComputerID = " & fromTransComID & " AND CommentForOrderID = " & dtOrderID.Rows(i).Item("OrderDetailID")
                        dbutil.sqlExecute(strSQL, objCnn)
                End Select
            End If

            ' From here moveOrderDetail is reused to carry OtherFoodName, or "" when it is null,
            ' into the history record; the ID list it held is no longer needed after the query
            ' above.
            If IsDBNull(dtOrderID.Rows(i).Item("OtherFoodName")) = False Then
                moveOrderDetail = dtOrderID.Rows(i).Item("OtherFoodName")
            Else
                moveOrderDetail = ""
            End If
            ' A null submit time is replaced with Date.MinValue in the in-memory row only, so the
            ' history call receives a Date.
            If IsDBNull(dtOrderID.Rows(i).Item("SubmitOrderDateTime")) = True Then
                dtOrderID.Rows(i).Item("SubmitOrderDateTime") = Date.MinValue
            End If

            Dim alreadyUsed As Decimal = 0
            Dim drArray() As DataRow
            ' Looks for the same product already in the target. When ProductID is 0 it matches on
            ' OtherFoodName and ProductSetType, otherwise on ProductID and ProductSetType. The
            ' first match's TotalAmount becomes alreadyUsed, and that row is flagged
            ' AlreadyProcess in the in-memory table only.
            If dtProductID.Rows.Count <> 0 Then
                If dtOrderID.Rows(i).Item("ProductID") = 0 Then
                    drArray = dtProductID.Select("OtherFoodName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(dtOrderID.Rows(i).Item("OtherFoodName")) & "' AND ProductSetType = " & dtOrderID.Rows(i).Item("ProductSetType"))
                Else
                    drArray = dtProductID.Select("ProductID = " & dtOrderID.Rows(i).Item("ProductID") & " AND ProductSetType = " & dtOrderID.Rows(i).Item("ProductSetType"))
                End If
                If drArray.Length > 0 Then
                    alreadyUsed = drArray(0).Item("TotalAmount")
                    drArray(0).Item("AlreadyProcess") = 1
                End If
            End If

            ' Writes one history record per moved line, covering its source and target keys and
            ' tables, name, amount, price, alreadyUsed, staff, submit and move times, function and
            ' reason.
            POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(dbutil, objCnn, FrontUtil.clsUtilData.dtHistoryOfMoveOrderDetailField, _
                                fromTransID, fromTransComID, dtOrderID.Rows(i).Item("OrderDetailID"), fromTableID, dtOrderID.Rows(i).Item("ProductID"), moveOrderDetail, _
                                dtOrderID.Rows(i).Item("Amount"), dtOrderID.Rows(i).Item("Price"), newTransID, newTransComID, NewID, newTableID, alreadyUsed, dtOrderID.Rows(i).Item("Amount"), _
                                moveStaffID, posComID, dtOrderID.Rows(i).Item("SubmitOrderDateTime"), moveDateTime, frontFunctionID, moveReason)

            ' Collects the new ID for the return string.
            moveToOrderDetail = moveToOrderDetail & NewID & ", "
        Next

        If moveSetLink = True Then
            ' Applies the staged mapping only after the loop, once both ends of each link have
            ' their new IDs. Each link row is found by all four old key columns and rewritten with
            ' the new ones.
            strSQL = "Select * From MoveOrderLink" & posComID
            dtOrderID = dbutil.List(strSQL, objCnn)

            For i = 0 To dtOrderID.Rows.Count - 1
                strSQL = "Update OrderProductSetLinkDetailFront Set TransactionID = " & dtOrderID.Rows(i).Item("NewTransactionID") & ", " & _
                         " ComputerID = " & dtOrderID.Rows(i).Item("NewComputerID") & ", " & _
                         " OrderDetailID = " & dtOrderID.Rows(i).Item("NewOrderDetailID") & ", " & _
                         " OrderLinkID = " & dtOrderID.Rows(i).Item("NewOrderLinkID") & " " & _
                         "Where TransactionID = " & dtOrderID.Rows(i).Item("TransactionID") & " AND " & _
                         " ComputerID = " & dtOrderID.Rows(i).Item("ComputerID") & " AND " & _
                         " OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & _
                         " OrderLinkID = " & dtOrderID.Rows(i).Item("OrderLinkID")

                dbutil.sqlExecute(strSQL, objCnn)
            Next

            ' Dropping the scratch table here means the next call for this computer starts with an
            ' empty table.
            strSQL = "Drop Table If Exists MoveOrderLink" & posComID
            dbutil.sqlExecute(strSQL, objCnn)
        End If

        ' The same apply-and-drop step for the staged comment links.
        If moveOrderCommentLink = True Then
            strSQL = "Select * From MoveOrderCommentLink" & posComID
            dtOrderID = dbutil.List(strSQL, objCnn)

            For i = 0 To dtOrderID.Rows.Count - 1
                strSQL = "Update OrderCommentLinkFront Set TransactionID = " & dtOrderID.Rows(i).Item("NewTransactionID") & ", " & _
                         " ComputerID = " & dtOrderID.Rows(i).Item("NewComputerID") & ", " & _
                         " OrderDetailID = " & dtOrderID.Rows(i).Item("NewOrderDetailID") & ", " & _
                         " CommentForOrderID = " & dtOrderID.Rows(i).Item("NewCommentForOrderID") & " " & _
                         "Where TransactionID = " & dtOrderID.Rows(i).Item("TransactionID") & " AND " & _
                         " ComputerID = " & dtOrderID.Rows(i).Item("ComputerID") & " AND " & _
                         " OrderDetailID = " & dtOrderID.Rows(i).Item("OrderDetailID") & " AND " & _
                         " CommentForOrderID = " & dtOrderID.Rows(i).Item("CommentForOrderID")

                dbutil.sqlExecute(strSQL, objCnn)
            Next

            strSQL = "Drop Table If Exists MoveOrderCommentLink" & posComID
            dbutil.sqlExecute(strSQL, objCnn)
        End If


        ' Returns "" when none of the IDs matched a row in the source transaction; otherwise it
        ' trims the trailing ", ".
        If moveToOrderDetail = "" Then Return ""
        Return Mid(moveToOrderDetail, 1, Len(moveToOrderDetail) - 2)
    End Function

End Class
