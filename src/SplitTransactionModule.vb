' Moves orders between an original sale transaction and its numbered split transactions, and
' merges every split back into the original. Both public move entry points pass through
' SetSplitTransactionProcess, which finds or creates the target split, turns the requested order
' amounts into MoveOrder_Data entries with ConvertOrderAndAmountListToMoveOrderList, and passes
' them to MoveOrderListToTransaction. Split number 0 always means the original transaction itself.
' Split table names are built from the original table's name and a split number. After each move,
' the original's IsSplitTransaction flag and NoCustomer count are adjusted to follow whether
' splits exist, and ClearAllSplitTransactionProcess reverses all of it.
Imports System.Collections.Generic
Imports POSTypeClass
Imports POSDBSQLFront
Imports FrontUtil
Imports pRoMiSeProgramProperty
Imports POSMainManageTransaction.MoveOrderModule

Module SplitTransactionModule
#Region "Set Split Transaction"
    ''' <summary>
    ''' Returns False with a localized message in resultText when splitting must be refused. That
    ''' happens when the transaction already has a return order, or, when the e-voucher feature is
    ''' on, when any listed order is an e-voucher product. Otherwise it clears resultText and
    ''' returns True. It is called only when moving out of the original transaction, not between
    ''' splits.
    ''' </summary>
    Private Function CheckCanSplitTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal splitOrderList As List(Of Data_OrderAndAmount), ByRef resultText As String) As Boolean
        Dim HasReturnOrder As Boolean = POSTransactionSQL.IsTransactionHasReturnOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        If HasReturnOrder = True Then
            resultText = POSLanguageFunction.GetLanguageText(1, 96, "เนื่องจากใบเสร็จนี้มีการคืนสินค้าหรือเปลี่ยนสินค้า โปรแกรมไม่อนุญาตให้ทำการแยกใบเสร็จได้")
            Return False
        End If

        If clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            ' Builds a comma-separated order ID list for the e-voucher query. Orders 12 and 15
            ' give "12, 15, ", which the trim below turns into "12, 15".
            Dim OrderIDList As String = ""
            For Each objOrder As Data_OrderAndAmount In splitOrderList
                OrderIDList &= objOrder.iOrderID & ", "
            Next
            ' With an empty order list the string stays empty and the trim is skipped, because Mid
            ' with a negative length would raise.
            If OrderIDList <> "" Then
                OrderIDList = Mid(OrderIDList, 1, Len(OrderIDList) - 2)
            End If

            Dim HasEVoucherProduct As Boolean = POSTransactionSQL.IsTransactionHasEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                               transID, transComID, OrderIDList)

            If HasEVoucherProduct = True Then
                resultText = POSLanguageFunction.GetLanguageText(1, 115, "เนื่องจากใบเสร็จนี้มีสินค้าประเภท voucher อยู่ โปรแกรมไม่อนุญาตให้ทำการแยกใบเสร็จได้")
                Return False
            End If

        End If

        ' Clears resultText on success so the caller does not see a message left over from an
        ' earlier call.
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Moves the listed orders from the original transaction into split number toSplitNo and
    ''' returns the target's IDs through splitTransID and splitTransComID. The source and the
    ''' original are the same transaction here, so fromSplitNo is passed as 0.
    ''' </summary>
    Friend Function SetSplitOriginalTransactionTo(ByVal clsVariable As ClassGlobalVariable, _
                                                 ByVal originalTransID As Integer, ByVal originalTransComID As Integer, ByVal originalOrderList As List(Of Data_OrderAndAmount), _
                                                 ByVal toSplitNo As Integer, ByVal splitStaffID As Integer, _
                                                 ByRef splitTransID As Integer, ByRef splitTransComID As Integer, ByRef resultText As String) As Boolean

        ' The refusal check runs before the toSplitNo = 0 shortcut, so a blocked transaction fails
        ' even when nothing would move.
        If CheckCanSplitTransaction(clsVariable, originalTransID, originalTransComID, originalOrderList, resultText) = False Then
            Return False
        End If

        ' Target 0 is the original itself, so no orders move and the original's own IDs are handed
        ' back.
        If toSplitNo = 0 Then
            splitTransID = originalTransID
            splitTransComID = originalTransComID
            resultText = ""
            Return True
        Else
            Return SetSplitTransactionProcess(clsVariable, originalTransID, originalTransComID, originalTransID, originalTransComID, _
                                              originalOrderList, 0, toSplitNo, splitStaffID, splitTransID, splitTransComID, resultText)
        End If
    End Function

    ''' <summary>
    ''' Moves orders out of an existing split transaction into another split number, or back to the
    ''' original when toSplitNo is 0. The split's link row supplies its current SplitNo and the
    ''' original transaction IDs that SetSplitTransactionProcess needs. CheckCanSplitTransaction is
    ''' not run on this path.
    ''' </summary>
    Friend Function MoveOrderBetweenSplitTransactionTo(ByVal clsVariable As ClassGlobalVariable, _
                                                 ByVal splitTransID As Integer, ByVal splitTransComID As Integer, ByVal splitOrderList As List(Of Data_OrderAndAmount), _
                                                 ByVal toSplitNo As Integer, ByVal splitStaffID As Integer, _
                                                 ByRef resultTransID As Integer, ByRef resultTransComID As Integer, ByRef resultText As String) As Boolean

        Dim dtSplitDetail As DataTable = SplitTransactionSQL.GetSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, splitTransID, splitTransComID)
        ' Without a split link row there is no original transaction to resolve, so the call fails
        ' with a fixed English message.
        If dtSplitDetail.Rows.Count = 0 Then
            resultText = "Split Transaction Not Found."
            Return False
        End If

        ' Moving to the split's own number does nothing. For example, orders on split 2 with
        ' toSplitNo 2 return the split's own IDs unchanged.
        If dtSplitDetail.Rows(0)("SplitNo") = toSplitNo Then
            resultTransID = splitTransID
            resultTransComID = splitTransComID
            resultText = ""
            Return True
        End If

        Dim originalTransID As Integer = CInt(dtSplitDetail.Rows(0)("OriginalTransactionID"))
        Dim originalTransComID As Integer = CInt(dtSplitDetail.Rows(0)("OriginalComputerID"))

        Return SetSplitTransactionProcess(clsVariable, originalTransID, originalTransComID, splitTransID, splitTransComID, _
                                          splitOrderList, dtSplitDetail.Rows(0)("SplitNo"), toSplitNo, splitStaffID, resultTransID, resultTransComID, resultText)
    End Function

    ''' <summary>
    ''' Core move between any two members of one split group. It resolves or creates the target,
    ''' builds the move list, validates it, moves the orders, and then may clear an emptied source
    ''' split. Finally it updates buffet customer counts and the original's IsSplitTransaction flag.
    ''' It returns False, with resultText set, on the first failing step. Work already written to
    ''' the database by earlier steps is left in place.
    ''' </summary>
    Private Function SetSplitTransactionProcess(ByVal clsVariable As ClassGlobalVariable, _
                                                 ByVal originalTransID As Integer, ByVal originalTransComID As Integer, _
                                                 ByVal splitFromTransID As Integer, ByVal splitFromTransComID As Integer, ByVal splitFromOrderList As List(Of Data_OrderAndAmount), ByVal fromSplitNo As Integer, _
                                                 ByVal toSplitNo As Integer, ByVal splitStaffID As Integer, _
                                                 ByRef splitToTransID As Integer, ByRef splitToTransComID As Integer, ByRef resultText As String) As Boolean


        ' Outputs start at 0, so the empty-list return below reports success with no target
        ' transaction.
        splitToTransID = 0
        splitToTransComID = 0

        If splitFromOrderList.Count = 0 Then
            resultText = ""
            Return True
        End If

        Dim dtOriginalTransaction As DataTable
        Dim IsMoveSplitFromOriginal As Boolean
        ' The source counts as the original only when both the transaction ID and the computer ID
        ' match.
        If originalTransID = splitFromTransID And originalTransComID = splitFromTransComID Then
            'Split from Original Transaction
            IsMoveSplitFromOriginal = True
        Else
            'Split from Other Split Transaction
            IsMoveSplitFromOriginal = False
        End If
        ' The original header is read in every case, including split-to-split moves. Its TableID,
        ' SaleDate, IsSplitTransaction and NoCustomer drive the rest of the method, so row 0 must
        ' exist.
        dtOriginalTransaction = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, True)

        Dim HasSplitTransaction As Boolean = False
        Dim ServerCurrentDateTime As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' Both table names come from the original's table. Moving from the original to split 2,
        ' for example, gives CreateSplitTableName(name, 0) and CreateSplitTableName(name, 2).
        Dim fromTableName As String = FrontUtil.clsUtilData.CreateSplitTableName(POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtOriginalTransaction.Rows(0)("TableID")), fromSplitNo)
        Dim toTableName As String = FrontUtil.clsUtilData.CreateSplitTableName(POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtOriginalTransaction.Rows(0)("TableID")), toSplitNo)

        ' Split 0 needs no lookup because the original's IDs are already known.
        If toSplitNo = 0 Then
            splitToTransID = originalTransID
            splitToTransComID = originalTransComID
        Else
            'Get To Transaction ID
            Dim dtToSplitDetail As DataTable = SplitTransactionSQL.GetSplitTransactionFromOriginalTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, toSplitNo)

            Dim IsHasToSplitDetail As Boolean
            If dtToSplitDetail.Rows.Count = 0 Then
                IsHasToSplitDetail = False
            Else
                ' Only a split row with SplitTransactionStatusID 1 is reused. A missing row, or a
                ' row with any other status, leads to a brand new split transaction for the same
                ' number.
                If dtToSplitDetail.Rows(0)("SplitTransactionStatusID") = 1 Then
                    'Ordering
                    IsHasToSplitDetail = True
                Else
                    IsHasToSplitDetail = False
                End If
            End If
            If IsHasToSplitDetail = False Then
                'Create Split Transaction
                If CreateNewSplitTransaction(clsVariable, dtOriginalTransaction, toSplitNo, _
                                             splitStaffID, ServerCurrentDateTime, splitToTransID, splitToTransComID, resultText) = False Then
                    ' A creation failure leaves resultText from CreateNewSplitTransaction and the
                    ' zeroed target IDs.
                    Return False
                End If
            Else
                splitToTransID = CInt(dtToSplitDetail.Rows(0)("SplitTransactionID"))
                splitToTransComID = CInt(dtToSplitDetail.Rows(0)("SplitComputerID"))

                ' When the located target is the source itself there is nothing to move. The
                ' method succeeds with the target IDs already set.
                If splitFromTransID = splitToTransID And splitFromTransComID = splitToTransComID Then
                    'Sales Equal Transaction
                    resultText = ""
                    Return True
                End If
            End If

        End If

        'Create Move Order Data
        Dim dtReturnOrder As New DataTable
        Dim moveOrderList As New List(Of MoveOrder_Data)
        ' The empty tables passed here make the converter load the source's current orders itself.
        ' Because no return orders are supplied, only non-positive amounts get flagged as return
        ' type.
        ConvertOrderAndAmountListToMoveOrderList(clsVariable, splitFromTransID, splitFromTransComID, splitFromOrderList, New DataTable, New DataTable, moveOrderList)


        ' The order-together check runs against the target before any data moves, so a rejection
        ' leaves both transactions untouched.
        If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            If CheckValidCanOrderTogether_SplitTransaction(clsVariable, moveOrderList, splitToTransID, splitToTransComID, resultText) = False Then
                Return False
            End If
        End If

        'หลัง check ว่า ไม่ต้อง ByPass ค่อย  Set Bypass case By Pass is not allowed Order together case
        Dim AuthorizeData As New Data_POSAuthorize
        ' The same bypass type, empty authorize data and empty BypassUsedBy are passed in
        ' ClearAllSplitTransactionProcess.
        Dim BypassType As Integer = 31
        Dim BypassUsedBy As String = ""

        ' All moves use the original's TableID on both sides and the original's SaleDate, because
        ' every split in the group sits on the original's table. The split-specific table names
        ' tell the two sides apart.
        If MoveOrderListToTransaction(clsVariable, moveOrderList, splitFromTransID, splitFromTransComID, dtOriginalTransaction.Rows(0)("TableID"), _
                                      splitToTransID, splitToTransComID, dtOriginalTransaction.Rows(0)("TableID"), dtOriginalTransaction.Rows(0)("SaleDate"), ServerCurrentDateTime, _
                                      splitStaffID, BypassType, AuthorizeData, True, fromTableName, toTableName, BypassUsedBy, resultText) = False Then

            Return False
        End If

        ' Only a split source can become empty and be removed. Moving out of the original never
        ' clears it.
        If IsMoveSplitFromOriginal = False Then
            Dim EnableCancelEmptySplitUndoTransaction As Boolean

            ' Under Syrebex_Indo the empty split is cleared only if it may be closed or cancelled.
            ' If its header row is missing, the flag stays False.
            If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.Syrebex_Indo Then
                Dim dtSplitUndoTransactionHeader As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, splitFromTransID, splitFromTransComID, True)

                If dtSplitUndoTransactionHeader.Rows.Count > 0 Then
                    ' The check is made on the source split's own header, not on the original.
                    If TransactionModule.SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtSplitUndoTransactionHeader) = False Then
                        EnableCancelEmptySplitUndoTransaction = False
                    Else
                        EnableCancelEmptySplitUndoTransaction = True
                    End If
                End If
            Else
                ' Without the company-specific rule, an emptied split is always eligible for
                ' clearing.
                EnableCancelEmptySplitUndoTransaction = True
            End If

            'Check split transaction has order
            If EnableCancelEmptySplitUndoTransaction = True Then
                ' A split with no orders left is cleared. The original then gets one customer
                ' back, which reverses the decrement made when the split was created. The count of
                ' remaining splits is taken after this clear, so the removed split is not
                ' included.
                If POSTransactionSQL.IsTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, splitFromTransID, splitFromTransComID) = False Then
                    'Clear Split Transaction and set Not Split Transaction
                    SplitTransactionSQL.ClearSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, splitFromTransID, splitFromTransComID)
                    UpdateNoCustomerInOriginalTransaction(clsVariable, dtOriginalTransaction, True)

                    ' When program property 1075 equals 2 (default 0), the cleared split's
                    ' question-define detail is also deleted.
                    If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                        POSTransactionSQL.Melvilor_DeleteQuestionDefineDetailForDeleteTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                               splitFromTransID, splitFromTransComID)
                    End If
                End If

                'Check have other Split Transaction
                HasSplitTransaction = SplitTransactionSQL.IsTransactionHasSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 0, 0)

            Else
                'Dont Check has order
                HasSplitTransaction = True
            End If
        Else
            ' Moving out of the original means at least one split now exists.
            HasSplitTransaction = True
        End If

        ' Buffet shops recompute the customer count from buffet products on both sides after the
        ' move, which can override the counts set above.
        If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And FrontUtil.clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
            clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(splitFromTransID, splitFromTransComID)
            clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(splitToTransID, splitToTransComID)
        End If

        ' The flag is only written when it changes. It is compared against the header read before
        ' the move, so 0 with splits present becomes 1, and 1 with the last split cleared becomes
        ' 0.
        If dtOriginalTransaction.Rows(0)("IsSplitTransaction") = 0 And HasSplitTransaction = True Then
            SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 1)
        ElseIf dtOriginalTransaction.Rows(0)("IsSplitTransaction") = 1 And HasSplitTransaction = False Then
            SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 0)
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Turns requested (iOrderID, fAddAmount) pairs into MoveOrder_Data entries, replacing whatever
    ''' list the caller passed in. Moving a row's full amount produces one Move_MoveAllAmount entry.
    ''' A partial move produces Move_UpdateAmount with the amount left behind, plus Move_NewOrder
    ''' with the moved amount. For example, an order of 5 with 2 requested gives an update to 3 and
    ''' a new order of 2. Requested IDs with no matching live row produce no entry.
    ''' </summary>
    Friend Sub ConvertOrderAndAmountListToMoveOrderList(ByVal clsVariable As ClassGlobalVariable, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, _
                                                        ByVal splitFromOrderList As List(Of Data_OrderAndAmount), _
                                                        ByVal dtCurrentOrder As DataTable, ByVal dtReturnOrder As DataTable, _
                                                        ByRef moveOrderList As List(Of MoveOrder_Data))
        moveOrderList = New List(Of MoveOrder_Data)

        Dim strOrderIDList As String = ""
        For Each objOrder As Data_OrderAndAmount In splitFromOrderList
            strOrderIDList &= objOrder.iOrderID & ", "
        Next
        strOrderIDList = Mid(strOrderIDList, 1, Len(strOrderIDList) - 2)

        ' An empty dtCurrentOrder triggers a fresh load of the transaction's current orders, and
        ' the return-order table is reset to empty. Both parameters are ByVal, so the reloaded
        ' tables stay local to this call.
        If dtCurrentOrder.Rows.Count = 0 Then
            dtCurrentOrder = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, "", FrontUtil.clsUtilData.POSComputerID, _
                                                                                      FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList, FrontUtil.clsUtilData.GetCurrentLangIDForProductName(), _
                                                                                      FrontUtil.clsUtilData.POSLangIDForProductNameIn2dScreen, FrontUtil.clsUtilData.dtProductField)
            dtReturnOrder = New DataTable
        End If

        For Each objOrder As Data_OrderAndAmount In splitFromOrderList
            ' Rows with OrderStatusID 5 are excluded from the lookup, so requesting such an order
            ' moves nothing.
            Dim SplitOrderRows As DataRow() = dtCurrentOrder.Select("OrderID = " & objOrder.iOrderID & " AND OrderStatusID <> " & 5)
            Dim IsReturnType As Boolean

            If SplitOrderRows.Length <> 0 Then
                ' In the first Select, type 16 stops at its own Case. Types -3, -1, -6, 14 and 15
                ' switch to the row named by OrderLinkID, and the requested amount becomes that
                ' linked row's whole Amount, so the linked order always moves in full.
                Select Case SplitOrderRows(0)("ProductSetType")
                    Case 16
                        'Return order not show in sale screen
                    Case -3, -1, -6, 14, 15, 16
                        'Get ProductSet Sale Data Order Product Link
                        SplitOrderRows = dtCurrentOrder.Select("OrderID = " & SplitOrderRows(0)("OrderLinkID") & " AND OrderStatusID <> " & 5)
                        ' When the linked row is missing, the row array becomes empty and this
                        ' order adds no entry.
                        If SplitOrderRows.Length > 0 Then
                            objOrder.fAddAmount = CDec(SplitOrderRows(0)("Amount"))
                        Else
                            'Order not to move amount
                        End If
                End Select
            End If

            ' The second Select looks at the possibly replaced row. Only rows whose type is
            ' outside the listed sets produce entries, so a linked row of a listed type is skipped
            ' as well.
            If SplitOrderRows.Count <> 0 Then
                Select Case SplitOrderRows(0)("ProductSetType")
                    Case 16
                        'Return order not show in sale screen
                    Case -3, -1, -6, 14, 15, 16
                        'Get ProductSet Sale Data Order Product Link
                    Case Else
                        Dim i As Integer
                        ' A positive amount is flagged as return type only when dtReturnOrder
                        ' holds the same ProductID, or the same ProductName when ProductID is 0. A
                        ' zero or negative amount is always flagged.
                        If SplitOrderRows(0)("Amount") > 0 Then
                            IsReturnType = False
                            For i = 0 To dtReturnOrder.Rows.Count - 1
                                If SplitOrderRows(0)("ProductID") <> 0 Then
                                    If SplitOrderRows(0)("ProductID") = dtReturnOrder.Rows(i)("ProductID") Then
                                        IsReturnType = True
                                        Exit For
                                    End If
                                Else
                                    If SplitOrderRows(0)("ProductName") = dtReturnOrder.Rows(i)("ProductName") Then
                                        IsReturnType = True
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            IsReturnType = True
                        End If

                        ' A DBNull Comment is replaced with an empty string before the value is
                        ' passed on, because converting DBNull to String raises.
                        If IsDBNull(SplitOrderRows(0)("Comment")) = True Then
                            SplitOrderRows(0)("Comment") = ""
                        End If

                        Dim strOtherProductID As String = ""
                        Dim objOtherProductRows() As DataRow
                        Dim strSearchText As String
                        Select Case SplitOrderRows(0)("ProductSetType")
                            ' For types 7 and 6, the ProductIDs of rows linked to this order are
                            ' collected as a comma list such as "101, 102". The list is passed as
                            ' the entry's other-product IDs.
                            Case 7, 6
                                'Set Pomotion Price
                                strSearchText = "OrderLinkID = " & SplitOrderRows(0)("OrderID")
                                objOtherProductRows = dtCurrentOrder.Select("OrderLinkID = " & SplitOrderRows(0)("OrderID"))
                                For i = 0 To objOtherProductRows.Length - 1
                                    strOtherProductID &= objOtherProductRows(i)("ProductID") & ", "
                                Next

                                If strOtherProductID <> "" Then
                                    strOtherProductID = Mid(strOtherProductID, 1, Len(strOtherProductID) - 2)
                                End If
                            Case Else
                                'Order Other
                        End Select

                        'Update Current Status and Move Amount
                        If objOrder.fAddAmount = SplitOrderRows(0)("Amount") Then
                            moveOrderList.Add(MoveOrder_Data.NewMoveOrder(SplitOrderRows(0)("ProductName"), objOrder.fAddAmount, SplitOrderRows(0)("OrderID"), _
                                                                            transID, transComID, SplitOrderRows(0)("PromotionPriceID"), SplitOrderRows(0)("OrderStatusID"), _
                                                                              MoveOrder_Data.MoveStatus.Move_MoveAllAmount, SplitOrderRows(0)("Amount"), SplitOrderRows(0)("ProductID"), SplitOrderRows(0)("ProductSetType"), strOtherProductID, _
                                                                              IsReturnType, SplitOrderRows(0)("Price"), SplitOrderRows(0)("Comment")))
                        Else
                            ' The amount left on the source order is the row Amount minus the
                            ' moved amount.
                            moveOrderList.Add(MoveOrder_Data.NewMoveOrder(SplitOrderRows(0)("ProductName"), SplitOrderRows(0)("Amount") - objOrder.fAddAmount, SplitOrderRows(0)("OrderID"), _
                                                                            transID, transComID, SplitOrderRows(0)("PromotionPriceID"), SplitOrderRows(0)("OrderStatusID"), _
                                                                        MoveOrder_Data.MoveStatus.Move_UpdateAmount, SplitOrderRows(0)("Amount"), SplitOrderRows(0)("ProductID"), SplitOrderRows(0)("ProductSetType"), strOtherProductID, _
                                                                        IsReturnType, SplitOrderRows(0)("Price"), SplitOrderRows(0)("Comment")))
                            moveOrderList.Add(MoveOrder_Data.NewMoveOrder(SplitOrderRows(0)("ProductName"), objOrder.fAddAmount, SplitOrderRows(0)("OrderID"), _
                                                                            transID, transComID, SplitOrderRows(0)("PromotionPriceID"), SplitOrderRows(0)("OrderStatusID"), _
                                                                        MoveOrder_Data.MoveStatus.Move_NewOrder, SplitOrderRows(0)("Amount"), SplitOrderRows(0)("ProductID"), SplitOrderRows(0)("ProductSetType"), strOtherProductID, _
                                                                        IsReturnType, SplitOrderRows(0)("Price"), SplitOrderRows(0)("Comment")))
                        End If
                End Select

            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates a new split transaction on this computer from the original's header. It names the
    ''' split's table with CreateSplitTableName, copies sale mode, sale date, open time, shop and
    ''' member settings, and links the split to the original and its split number. On any exception
    ''' it returns False with the exception text in resultText and both new IDs reset to 0.
    ''' </summary>
    Private Function CreateNewSplitTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                                ByRef dtOriginalTransaction As DataTable, ByVal splitNo As Integer, _
                                                 ByVal splitStaffID As Integer, ByVal insertDate As DateTime, _
                                                 ByRef newSplitTransID As Integer, ByRef newSplitTransComID As Integer, ByRef resultText As String) As Boolean

        newSplitTransComID = FrontUtil.clsUtilData.POSComputerID
        ' The ID is allocated before the Try block, so an allocation failure is not caught here.
        newSplitTransID = POSDBSQLFront.POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, newSplitTransComID)

        Try
            ' The DBNull defaults are written into the caller's original table (ByRef). The
            ' OpenTime fallback is the server insert time, so FormatDateTimeForMySQL always
            ' receives a date.
            If IsDBNull(dtOriginalTransaction.Rows(0)("OpenTime")) = True Then
                dtOriginalTransaction.Rows(0)("OpenTime") = insertDate
            End If

            If IsDBNull(dtOriginalTransaction.Rows(0)("TransactionName")) = True Then
                dtOriginalTransaction.Rows(0)("TransactionName") = ""
            End If

            Dim NewTableName As String = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtOriginalTransaction.Rows(0)("TableID"))
            NewTableName = FrontUtil.clsUtilData.CreateSplitTableName(NewTableName, splitNo)

            POSDBSQLFront.POSManageTransaction.AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, newSplitTransID, newSplitTransComID, _
                                               splitStaffID, _
                                               NewTableName, dtOriginalTransaction.Rows(0)("SaleMode"), _
                                               1, dtOriginalTransaction.Rows(0)("SaleDate"), _
                                               pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(dtOriginalTransaction.Rows(0)("OpenTime")), dtOriginalTransaction.Rows(0)("ShopID"), _
                                               dtOriginalTransaction.Rows(0)("MemberDiscountID"), dtOriginalTransaction.Rows(0)("MemberPriceGroupID"))
            POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, newSplitTransID, newSplitTransComID, dtOriginalTransaction.Rows(0)("TableID"))
            ' Each new split takes one customer from the original, with the count floored at 1.
            UpdateNoCustomerInOriginalTransaction(clsVariable, dtOriginalTransaction, False)

            If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                ' When program property 1075 equals 2, the new split's customer number is derived
                ' from the original transaction.
                ManageTableModule.UpdateCustomerNoForMelvilorWhenCreatNewTransaction(clsVariable, newSplitTransID, newSplitTransComID, _
                                             dtOriginalTransaction.Rows(0)("TransactionID"), dtOriginalTransaction.Rows(0)("ComputerID"))
            End If

            If FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                ' Buffet shops copy the buffet time from the original into the new split.
                ManageTableModule.UpdateBuffetTimeFromOtherTransaction(clsVariable, dtOriginalTransaction.Rows(0)("TransactionID"), dtOriginalTransaction.Rows(0)("ComputerID"), newSplitTransID, newSplitTransComID)
            End If

            ' This link row (original IDs, split number, insert time, staff, computer) is what
            ' GetSplitTransaction and GetSplitTransactionFromOriginalTransaction read later.
            SplitTransactionSQL.InsertNewSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, newSplitTransID, newSplitTransComID, _
                                                                        dtOriginalTransaction.Rows(0)("TransactionID"), dtOriginalTransaction.Rows(0)("ComputerID"), splitNo, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(insertDate), splitStaffID, FrontUtil.clsUtilData.POSComputerID)

            ' Sets status 15 on the new split transaction.
            POSDBSQLFront.POSManageTransaction.UpdateTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, newSplitTransID, newSplitTransComID, True, 15)

        Catch ex As Exception
            resultText = ex.ToString

            newSplitTransID = 0
            newSplitTransComID = 0

            Return False
        End Try

        resultText = ""
        Return True
    End Function

#End Region

#Region "Clear Split Transaction"
    ''' <summary>
    ''' Merges every split back into the original. For each split row it moves all eligible orders
    ''' in full to the original, clears the split, and gives one customer back to the original. It
    ''' then resets the original's IsSplitTransaction flag to 0. A failing move returns False at
    ''' once, so earlier splits stay merged and the flag is not reset on that path.
    ''' </summary>
    Friend Function ClearAllSplitTransactionProcess(ByVal clsVariable As ClassGlobalVariable, _
                                                     ByVal originalTransID As Integer, ByVal originalTransComID As Integer, _
                                                     ByVal clearStaffID As Integer, _
                                                     ByRef resultText As String) As Boolean
        Dim dtOriginalTransaction As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, True)
        ' Called here with split number 0, and every returned row is treated as one split to
        ' merge.
        Dim dtSplitDetail As DataTable = SplitTransactionSQL.GetSplitTransactionFromOriginalTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 0)
        ' One query loads the orders of all splits. Each split's own orders are filtered out of it
        ' below.
        Dim dtOrder As DataTable = SplitTransactionSQL.GetAllOrderDetailFromSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID)

        Dim originalTableName As String = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtOriginalTransaction.Rows(0)("TableID"))

        If FrontUtil.clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.Syrebex_Indo Then
            ' Under Syrebex_Indo the check covers all split rows, so a single split that may not
            ' be closed stops the whole merge.
            If TransactionModule.SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtSplitDetail) = False Then
                resultText = POSLanguageFunction.GetLanguageText(1, 105, "Can not clear split bill because some split bill is already print bill.")
                Return False
            End If
        End If

        Dim serverCurrentDateTime As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        'Clear All Order
        For i As Integer = 0 To dtSplitDetail.Rows.Count - 1
            Dim moveOrderList As New List(Of MoveOrder_Data)
            ' Orders are matched to the split by both TransactionID and ComputerID.
            Dim orderRows() As DataRow = dtOrder.Select("TransactionID = " & dtSplitDetail.Rows(i)("SplitTransactionID") & " AND ComputerID = " & dtSplitDetail.Rows(i)("SplitComputerID"))

            For j As Integer = 0 To orderRows.Length - 1
                ' DBNull names and comments are replaced with empty strings so they can be passed
                ' as strings to NewMoveOrder.
                If IsDBNull(orderRows(j)("ProductName")) = True Then
                    orderRows(j)("ProductName") = ""
                End If
                If IsDBNull(orderRows(j)("Comment")) = True Then
                    orderRows(j)("Comment") = ""
                End If

                Select Case orderRows(j)("ProductSetType")
                    ' Linked and set-type rows are not listed themselves. Every other row moves
                    ' its whole Amount, with no return flag and no other-product list.
                    Case -3, -1, -6, 14, 15, 16
                        'Not make order
                    Case Else
                        moveOrderList.Add(MoveOrder_Data.NewMoveOrder(orderRows(j)("ProductName"), orderRows(j)("Amount"), orderRows(j)("OrderID"), _
                                                                    orderRows(j)("TransactionID"), orderRows(j)("ComputerID"), orderRows(j)("PromotionPriceID"), orderRows(j)("OrderStatusID"), _
                                                                      MoveOrder_Data.MoveStatus.Move_MoveAllAmount, orderRows(j)("Amount"), orderRows(j)("ProductID"), orderRows(j)("ProductSetType"), "", False, orderRows(j)("Price"), _
                                                                      orderRows(j)("Comment")))
                End Select
            Next

            Dim AuthorizeData As New Data_POSAuthorize
            Dim BypassType As Integer = 31
            Dim BypassUsedBy As String = ""
            ' The source name is built from the split row's TableID and SplitNo. The target name
            ' is the original's plain table name.
            Dim splitTableName As String = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtSplitDetail.Rows(i)("TableID"))
            splitTableName = FrontUtil.clsUtilData.CreateSplitTableName(splitTableName, dtSplitDetail.Rows(i)("SplitNo"))

            If MoveOrderListToTransaction(clsVariable, moveOrderList, dtSplitDetail.Rows(i)("SplitTransactionID"), dtSplitDetail.Rows(i)("SplitComputerID"), dtOriginalTransaction.Rows(0)("TableID"), _
                                          originalTransID, originalTransComID, dtOriginalTransaction.Rows(0)("TableID"), dtOriginalTransaction.Rows(0)("SaleDate"), serverCurrentDateTime, clearStaffID, _
                                          BypassType, AuthorizeData, True, splitTableName, originalTableName, BypassUsedBy, resultText) = False Then
                Return False
            End If

            'update IsSplitTransaction to False
            SplitTransactionSQL.ClearSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dtSplitDetail.Rows(i)("SplitTransactionID"), dtSplitDetail.Rows(i)("SplitComputerID"))
            ' The in-memory NoCustomer is updated on each pass, so the increments add up. For
            ' example, 2 customers and three splits end at 5.
            UpdateNoCustomerInOriginalTransaction(clsVariable, dtOriginalTransaction, True)
        Next
        ' Reset unconditionally after the loop, including when there were no split rows at all.
        SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 0)

        resultText = ""
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Recomputes the original's IsSplitTransaction flag and always writes it. The split count
    ''' leaves out the transaction named by notIncludeTransID and notIncludeTransComID. When
    ''' checkHasOrderForOriginal is True, it also refreshes the original's transaction detail.
    ''' </summary>
    Friend Sub CheckAndUpdateIsSplitTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal originalTransID As Integer, ByVal originalTransComID As Integer, _
                                                ByVal notIncludeTransID As Integer, ByVal notIncludeTransComID As Integer, _
                                                ByVal checkHasOrderForOriginal As Boolean)
        If SplitTransactionSQL.IsTransactionHasSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, notIncludeTransID, notIncludeTransComID) = False Then
            'Not have Split Transaction
            SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 0)
        Else
            'Have Split Transaction
            SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, originalTransID, originalTransComID, 1)
        End If

        If checkHasOrderForOriginal = True Then
            'Check original has order
            Dim clsSaleTran As New Data_TransactionDetail
            ' The refreshed detail goes into a local object that is discarded, so only the refresh
            ' call's own effects remain.
            TransactionModule.RefreshTransactionDetail(clsVariable, originalTransID, originalTransComID, clsSaleTran, 0, "")
        End If
    End Sub

    ''' <summary>
    ''' Adds one customer to the original when a split is cleared, or removes one when a split is
    ''' created, with the floor at 1. For example, 1 becomes 0 and is raised back to 1. The new
    ''' value is written both to the database and to the in-memory row, so repeated calls in one
    ''' operation build on the latest count.
    ''' </summary>
    Private Sub UpdateNoCustomerInOriginalTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef dtOriginalTransDetail As DataTable, ByVal forClearSplitTransaction As Boolean)
        Dim noCustomer As Integer = dtOriginalTransDetail.Rows(0)("NoCustomer")
        If forClearSplitTransaction = True Then
            'Clear split transaction
            noCustomer += 1
        Else
            'Create split transaction
            noCustomer -= 1
            If noCustomer <= 0 Then
                noCustomer = 1
            End If
        End If

        POSTransactionSQL.UpdateNumberOfCustomerInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dtOriginalTransDetail.Rows(0)("TransactionID"), dtOriginalTransDetail.Rows(0)("ComputerID"), noCustomer)
        dtOriginalTransDetail.Rows(0)("NoCustomer") = noCustomer
    End Sub
End Module
