' Moves order lines between dining-table transactions in the POS front end, covering partial
' moves, moving a whole bill to an empty table, and combining two transactions when one side ends
' up with no orders. MoveOrderToOtherTableProcess checks the source and target tables. It then
' either opens frmMoveOrderToOtherTable or, when a list of orders and amounts is supplied, runs
' MoveOrderToOtherTableFromOrderAndAmountList. That function builds MoveOrder_Data items, runs the
' validation helpers and calls MoveOrderBetweenTransaction. MoveOrderBetweenTransaction picks a
' path from the target transaction ID and the after-move order counts: MoveAllOrderToEmptyTable, a
' whole-transaction combine, or one MoveOrderListToTransaction call per direction. Every step
' shares the connection and order manager carried by clsVariable.
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSManageOrderModule.POSManageOrderModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSDBSQLFront.POSManageTransactionHistory
Imports POSDBSQLFront.POSManageTransaction
Imports FrontUtil.POSLanguageFunction
Imports POSOrderProcessSQL.POSOrderProcessSQL
Module MoveOrderModule
    ''' <summary>
    ''' One order line chosen for a move. It carries the amount to move (Amount), the amount the
    ''' line had before the move (OriginalAmount), the keys of the transaction the line sits in, and
    ''' the product-set details the move helpers need. MoveOrderStatus tells
    ''' MoveOrderListToTransaction which database operation to run for the line.
    ''' </summary>
    Friend Class MoveOrder_Data
        Public ProductName As String
        Public Amount As Decimal
        Public OrderID As Integer
        Public FromTransactionID As Integer
        Public FromComputerID As Integer
        Public PromotionPriceID As Integer
        Public OrderStatusID As Integer
        Public MoveOrderStatus As MoveStatus
        Public OriginalAmount As Decimal
        Public ProductID As Integer
        Public ProductSet As Integer
        ''' <summary>
        ''' Comma-separated product IDs. When the can-order-together ID lists are built, this text
        ''' is appended after ProductID, and it is skipped when empty.
        ''' </summary>
        Public AllChildProductID As String
        Public OrderComment As String
        Public PricePerUnit As Decimal
        Public HasReturnOrder As Boolean
        ''' <summary>
        ''' Set only by NewMoveOrder, from OrderStatusID. Nothing else in this module reads or
        ''' changes it.
        ''' </summary>
        Public CanMoveOrder As Boolean
        ''' <summary>
        ''' Move_Default lines are skipped by MoveOrderListToTransaction. Move_UpdateAmount rewrites
        ''' the amount of the line in its own transaction. Move_MoveAllAmount collects the order ID
        ''' for one bulk MoveOrderTo call. Move_NewOrder copies the line into the other transaction
        ''' as a new order.
        ''' </summary>
        Public Enum MoveStatus
            Move_Default = 0
            Move_UpdateAmount = 1
            Move_MoveAllAmount = 2
            Move_NewOrder = 3
        End Enum
        ''' <summary>
        ''' Copies each argument into the matching field of a new instance, then derives
        ''' CanMoveOrder from the order status alone. Status 3 or 4 gives False and any other status
        ''' gives True. For example, orderStatusID 2 yields CanMoveOrder = True, while 4 yields
        ''' False.
        ''' </summary>
        Public Shared Function NewMoveOrder(ByVal productName As String, ByVal amount As Decimal, ByVal orderID As Integer, ByVal fromTransID As Integer _
                       , ByVal fromTransComID As Integer, ByVal promoPriceID As Integer, ByVal orderStatusID As Integer, ByVal moveOrderStatus As MoveStatus, ByVal originalAmount As Decimal _
                       , ByVal productID As Integer, ByVal productSet As Integer, ByVal allChildProductID As String, ByVal hasReturnOrder As Boolean, ByVal pricePerUnit As Decimal, ByVal orderComment As String) As MoveOrder_Data
            Dim iData As New MoveOrder_Data
            iData.ProductName = productName
            iData.Amount = amount
            iData.OrderID = orderID
            iData.FromTransactionID = fromTransID
            iData.FromComputerID = fromTransComID
            iData.PromotionPriceID = promoPriceID
            iData.OrderStatusID = orderStatusID
            iData.MoveOrderStatus = moveOrderStatus
            iData.OriginalAmount = originalAmount
            iData.ProductID = productID
            iData.ProductSet = productSet
            iData.AllChildProductID = allChildProductID
            iData.HasReturnOrder = hasReturnOrder
            iData.PricePerUnit = pricePerUnit
            iData.OrderComment = orderComment
            Select Case orderStatusID
                Case 3, 4
                    iData.CanMoveOrder = False
                Case Else
                    iData.CanMoveOrder = True
            End Select
            Return iData
        End Function
        ''' <summary>
        ''' Maps a move item onto a Data_OrderDetail for the flexible-product amount update. fAmount
        ''' takes OriginalAmount rather than Amount, so the detail describes the line as it stood
        ''' before the move. The caller passes the new amount as a separate argument.
        ''' </summary>
        Public Shared Function MoveOrderToOrderDetailData(ByVal mData As MoveOrder_Data) As Data_OrderDetail
            Dim iData As New Data_OrderDetail
            iData.iOrderID = mData.OrderID
            iData.iProductID = mData.ProductID
            iData.iOrderStatus = mData.OrderStatusID
            iData.iProductSetType = mData.ProductSet
            iData.szProductName = mData.ProductName
            iData.fAmount = mData.OriginalAmount
            iData.fPricePerUnit = mData.PricePerUnit
            iData.szOrderComment = mData.OrderComment
            Return iData
        End Function
    End Class
    ''' <summary>
    ''' Applies every item in moveOrderList according to its MoveOrderStatus, then runs the bulk
    ''' move, the reason rows, the kitchen-display links and a bonus recheck on the moveFrom
    ''' transaction. A failing flexible update or copy returns False at once, with resultText
    ''' filled, and items already applied stay written. Any exception is caught and also turned into
    ''' resultText with a False result. On success, changeOrderIDTo holds the comma-separated values
    ''' returned by the copies and the bulk move, and resultText is cleared.
    ''' </summary>
    Friend Function MoveOrderListToTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal moveOrderList As List(Of MoveOrder_Data) _
                                              , ByVal moveFromTransID As Integer, ByVal moveFromTransComID As Integer, ByVal moveFromTableID As Integer _
                                              , ByVal moveToTransID As Integer, ByVal moveToTransComID As Integer, ByVal moveToTableID As Integer _
                                              , ByVal saleDate As Date, ByVal moveDateTime As Date, ByVal moveStaffID As Integer, ByVal frontFunctionID As Integer _
                                              , ByVal moveReason As Data_POSAuthorize _
                                              , ByVal isForSplitTransaction As Boolean, ByVal fromSplitName As String, ByVal toSplitName As String _
                                              , ByRef changeOrderIDTo As String, ByRef resultText As String) As Boolean

        Try
            ' Reset first, because the ByRef string would otherwise keep whatever the caller
            ' passed in and the pieces below are appended to it.
            changeOrderIDTo = ""
            ' Becomes True once any item with a status other than Move_Default is handled.
            ' Together with a non-empty ReasonID, it decides whether the reason rows are written.
            Dim isHaveReturnOrder As Boolean = False
            Dim strDateTimeForMySQL As String = FormatDateTimeForMySQL(moveDateTime)

            ' Starts as an empty array (upper bound -1) and grows by one slot per
            ' Move_MoveAllAmount item. Its length later decides whether the bulk MoveOrderTo call
            ' runs at all.
            Dim moveOrderNewIDList(-1) As Integer
            For i As Integer = 0 To moveOrderList.Count - 1
                Dim iMoveOrderData As MoveOrder_Data = moveOrderList.Item(i)
                Dim tmpChangeOrderIDTo As String
                Dim resultBoolean As Boolean
                Select Case iMoveOrderData.MoveOrderStatus
                    ' Move_Default items make no database change and do not set isHaveReturnOrder.
                    Case 0


                    Case MoveOrder_Data.MoveStatus.Move_UpdateAmount
                        ' Product-set types 6 and 7 go through the order manager's
                        ' flexible-product update, which needs the full order detail, the table
                        ' and the sale date. Every other type only has its amount column rewritten
                        ' directly.
                        Select Case iMoveOrderData.ProductSet
                            Case 6, 7
                                Dim iOrderDetail As Data_OrderDetail = MoveOrder_Data.MoveOrderToOrderDetailData(iMoveOrderData)
                                resultBoolean = clsVariable.clsManageOrder.UpdateAmountOfFlexibleProductWhenMoveOrder(iMoveOrderData.FromTransactionID _
                                                                                                                      , iMoveOrderData.FromComputerID, iOrderDetail, moveFromTableID, saleDate _
                                                                                                                      , iMoveOrderData.Amount _
                                                                                                                      , clsUtilData.POSStaffData.iStaffID, resultText)
                                ' Returning here leaves any items already processed in this loop
                                ' written to the database.
                                If resultBoolean = False Then Return False
                            Case Else
                                POSDBSQLFront.POSManageTransaction.UpdateAmountInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                    , iMoveOrderData.OrderID, iMoveOrderData.FromTransactionID, iMoveOrderData.FromComputerID, iMoveOrderData.Amount)
                        End Select
                        isHaveReturnOrder = True

                    Case MoveOrder_Data.MoveStatus.Move_MoveAllAmount
                        ' Using the current Length as the new upper bound grows the array by
                        ' exactly one. For example, length 2 (bounds 0..1) becomes bounds 0..2,
                        ' and the new last index, Count - 1 = 2, receives this order ID.
                        ReDim Preserve moveOrderNewIDList(moveOrderNewIDList.Length)
                        moveOrderNewIDList(moveOrderNewIDList.Count - 1) = iMoveOrderData.OrderID
                        isHaveReturnOrder = True

                    Case MoveOrder_Data.MoveStatus.Move_NewOrder
                        ' Cleared before each copy so that an item never reuses the value returned
                        ' for the previous item.
                        tmpChangeOrderIDTo = ""
                        resultBoolean = clsVariable.clsManageOrder.CopyOrderToNewOrderDetailFront( _
                                   moveFromTransID, moveFromTransComID, iMoveOrderData.OrderID _
                                   , moveFromTableID _
                                   , moveToTransID, moveToTransComID, moveToTableID _
                                   , iMoveOrderData.ProductID, iMoveOrderData.ProductSet _
                                   , iMoveOrderData.Amount, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, moveDateTime, saleDate _
                                   , frontFunctionID, moveReason.AllReasonText _
                                   , isForSplitTransaction, fromSplitName, toSplitName _
                                   , tmpChangeOrderIDTo, resultText)
                        If resultBoolean = False Then Return False
                        isHaveReturnOrder = True
                        ' Each copied item appends its returned value followed by ", ". The
                        ' trailing separator is trimmed once, after all pieces are added.
                        changeOrderIDTo &= tmpChangeOrderIDTo & ", "
                End Select
            Next

            ' Reason rows are written once for the whole list, against the moveFrom transaction.
            ' This happens only when reason IDs were supplied and at least one item was handled.
            If moveReason.ReasonID.Length > 0 And isHaveReturnOrder = True Then
                InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveFromTransID, moveFromTransComID, moveStaffID, moveReason.ReasonID, frontFunctionID, moveDateTime)
            End If

            If moveOrderNewIDList.Length > 0 Then
                Dim toOrderList(-1) As Integer
                Dim newAmountList(-1) As Decimal
                ' MoveOrderTo fills toOrderList and newAmountList. The KDS loop below reads them
                ' by the same index as moveOrderNewIDList, so it relies on the three arrays lining
                ' up entry by entry.
                changeOrderIDTo &= POSTransactionSQL.MoveOrderTo(clsVariable.POSDBUtil, clsVariable.POSConn, moveOrderNewIDList _
                                                           , moveToTransID, moveToTransComID, moveToTableID _
                                                           , moveFromTransID, moveFromTransComID, moveFromTableID _
                                                           , moveStaffID, moveDateTime, frontFunctionID, moveReason.AllReasonText, clsUtilData.POSComputerID _
                                                           , toOrderList, newAmountList) & ", "
                ' When HasCheckerSystem is 3, the kitchen-display process detail of each
                ' bulk-moved order is moved to its new order. The loop uses index i in all three
                ' arrays, with the old ID, the new ID and the new amount.
                If clsUtilData.POSShopProperty("HasCheckerSystem") = 3 Then
                    For i As Integer = 0 To moveOrderNewIDList.Length - 1
                        KDS_MoveKDSOrderProcessDetailToNewKDSOrderProcessDetailFront( _
                                                  clsVariable.POSDBUtil, clsVariable.POSConn _
                                                 , moveFromTransID, moveFromTransComID _
                                                 , moveOrderNewIDList(i), moveFromTableID _
                                                 , moveToTransID, moveToTransComID _
                                                 , toOrderList(i), moveToTableID, newAmountList(i), saleDate, isForSplitTransaction, fromSplitName, toSplitName)
                    Next
                End If
            End If
            ' Drops the trailing ", ". For example, "12, 15, " has length 8, and Mid(…, 1, 6)
            ' gives "12, 15". The empty check keeps Mid from being given a negative length.
            If changeOrderIDTo <> "" Then
                changeOrderIDTo = Mid(changeOrderIDTo, 1, Len(changeOrderIDTo) - 2)
            End If
            ' Runs after all moves so that the bonus-product list of the moveFrom transaction
            ' reflects its final set of orders.
            clsVariable.clsManageOrder.ReCheckBonusProductListInOrderDetail(moveFromTransID, moveFromTransComID, saleDate)
        Catch ex As Exception
			' Any exception from a database helper ends the move here with the full exception
			' text. Changes made before the exception are not undone by this function.
			resultText = "Error At MoveOrderToTransaction Function" & vbLf & ex.ToString
			Return False
        End Try
        ' Reached only when the Try block finishes without returning, so success always clears
        ' resultText.
        resultText = ""
        Return True
    End Function
	''' <summary>
	''' Entry point for moving orders from one table to another. The source table must pass
	''' CanChangeOrCombineTableOrMoveOrderFromTableID, and the target status must be occupied or
	''' NoOpen. An empty moveOrderAndAmountList opens the interactive dialog, while a non-empty list
	''' is processed without UI. afterMoveOrderTableData is finally loaded for the table the move
	''' ended on. Rejections return False with resultText set, and resultID is set to 99 on most of
	''' them.
	''' </summary>
	Public Function MoveOrderToOtherTableProcess(
            ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer, ByVal toTableID As Integer, ByVal moveOrderAndAmountList As List(Of Data_OrderAndAmount), ByVal fromWebMoveReason As Data_POSAuthorize _
            , ByRef afterMoveOrderTableData As Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Dim fromTransactionID As Integer
        Dim fromComputerID As Integer
        Dim fromDateTime As Date
        Dim fromStaffID As Integer
        Dim fromTableStatus As TableStatus
        Dim toTransactionID As Integer
        Dim toComputerID As Integer
        ' Validates the source table with function code 3 and, through the ByRef arguments,
        ' supplies the source transaction keys, open time, staff and table status used in the rest
        ' of the method.
        If CanChangeOrCombineTableOrMoveOrderFromTableID(clsVariable, fromTableID, 3, fromTransactionID, fromComputerID _
                                                         , fromDateTime, fromStaffID, fromTableStatus, resultID, resultText) = False Then Return False

        Dim toTableData As DataTable
        ' The target status decides how the target transaction is found. Occupied statuses look up
        ' the open transaction on the table. NoOpen leaves both keys at 0, which
        ' MoveOrderBetweenTransaction treats as an empty target. Reserved, paid-unconfirmed and
        ' any other status are rejected.
        Select Case POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSShopID)
            Case TableStatus.OrderSent, TableStatus.NoPrintBillDetail, TableStatus.PrintBillDetail
                toTableData = GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TransactionStatus.Open, clsUtilData.POSShopID)
                If toTableData.Rows.Count = 0 Then
                    resultText = "Can not find transaction for selected table. Please select new table."
                    Return False
                End If
                toTransactionID = CInt(toTableData.Rows(0).Item("TransactionID"))
                toComputerID = CInt(toTableData.Rows(0).Item("ComputerID"))

                ' A split transaction on the target is refused. The source table's access-computer
                ' mark is set to 0 before returning.
                If POSTransactionSQL.IsThisSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID) = True Then
                    resultText = GetLanguageText(1, 16, "เนื่องจากใบเสร็จนี้มีการแยกใบเสร็จกัน โปรแกรมไม่อนุญาตให้ย้ายรายการได้")
                    POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0, True)
                    resultID = 99
                    Return False
                End If
            Case TableStatus.NoOpen
                toTransactionID = 0
                toComputerID = 0
            Case TableStatus.TableReserved, TableStatus.PayButNoConfirmTable
                resultText = GetLanguageText(1, 44, "Can not move order for Reserved or Paid Table.")
                resultID = 99
                Return False
            Case Else
                resultText = GetLanguageText(1, 43, "Unknow Table Status. Can not Process Function.")
                resultID = 99
                Return False
        End Select

        ' When the shop property AllowMoveOrderAfterPrintBillDetail is 0, a target whose
        ' GetNoPrintBillDetailInOrderTransaction count is above 0 is refused. For a NoOpen target
        ' the call is made with transaction 0.
        If clsUtilData.POSShopProperty("AllowMoveOrderAfterPrintBillDetail") = 0 Then
            If POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True) > 0 Then
                resultText = GetLanguageText(1, 17, "ไม่สามารถให้ย้ายรายการได้เพราะโต๊ะที่เลือกได้มีการพิมพ์ใบเสร็จให้ลูกค้าแล้ว")
                resultID = 99
                Return False
            End If
        End If

        Dim fromTableName As String = GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
        Dim toTableName As String = GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)

        Dim toTableID_AferMoveOrder As Integer
        ' With no order list, the dialog handles the whole move. Cancel leaves the result on the
        ' source table, and any other exit takes the form's CurrentTableID.
        If moveOrderAndAmountList.Count = 0 Then
            Dim iFormation As New frmMoveOrderToOtherTable(clsVariable, fromTransactionID, fromComputerID, toTransactionID, toComputerID, fromTableID, toTableID, fromTableName _
                          , toTableName, fromDateTime, fromStaffID, False)
            iFormation.ShowDialog()
            afterMoveOrderTableData = New Data_TableDetail
            If iFormation.ClickCancel Then
                toTableID_AferMoveOrder = fromTableID
            Else
                toTableID_AferMoveOrder = iFormation.CurrentTableID
            End If
        Else
            ' The non-UI path fills toTableID_AferMoveOrder through its ByRef argument and passes
            ' its own resultID and resultText straight back on failure.
            If MoveOrderToOtherTableFromOrderAndAmountList(clsVariable, fromTableID, fromTransactionID, fromComputerID, toTableID _
                  , toTransactionID, toComputerID, moveOrderAndAmountList, fromStaffID, fromWebMoveReason, toTableID_AferMoveOrder _
                  , resultID, resultText) = False Then Return False
        End If

        ' Reloads the table details of wherever the move ended, so the caller sees the state after
        ' the move rather than before it.
        If GetTableDataFromTableID(clsVariable, toTableID_AferMoveOrder, afterMoveOrderTableData, resultText) = False Then
            resultID = 99
            Return False
        End If

        resultText = ""
        resultID = 0
        Return True
    End Function
    ''' <summary>
    ''' Moves the orders listed in moveOrderAndAmountList without UI. It loads the source orders and
    ''' return data, marks lines that count as fully returned, and builds MoveOrder_Data items. It
    ''' then checks the reason, the product sets and the can-order-together rules, and works out how
    ''' many source orders remain before calling MoveOrderBetweenTransaction in one direction only.
    ''' Each failed check returns False with resultID 99.
    ''' </summary>
    Private Function MoveOrderToOtherTableFromOrderAndAmountList(ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer, ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal toTableID As Integer, ByVal toTransactionID As Integer, ByVal toComputerID As Integer _
                        , ByVal moveOrderAndAmountList As List(Of Data_OrderAndAmount), ByVal moveStaffID As Integer _
                        , ByVal fromWebMoveReason As Data_POSAuthorize _
                        , ByRef resultTableID As Integer, ByRef resultID As Integer, ByRef resultText As String) As Boolean


        Dim isPrintChangeOrder As Boolean
        Dim tmpMoveOrderList As New List(Of MoveOrder_Data)
        Dim moveReason As Data_POSAuthorize = fromWebMoveReason

        ' Current order lines of the source transaction. Its rows supply OrderStatusID,
        ' ProductSetType, Amount, ProductID and ProductName for the checks below.
        Dim currentOrderTable As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, "", clsUtilData.POSComputerID _
                                                , clsUtilData.POSDisplayOrderAtEndOfList, clsUtilData.GetCurrentLangIDForProductName, clsUtilData.POSLangIDForProductNameIn2dScreen _
                                                , clsUtilData.dtProductField)

        Dim iReturnOrderDetailTable As New DataTable
        ' Fills iReturnOrderDetailTable with the source's returnable orders. Its rows are matched
        ' by ProductID, or by ProductName, to flag lines that have a return product.
        POSDBSQLFront.POSManageTransaction.GetOrderForReturn(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID _
                                              , fromComputerID, clsUtilData.POSComputerID, True, clsUtilData.GetCurrentLangIDForProductName, iReturnOrderDetailTable)

        ' Counts source lines that are not status 5 and whose product-set type is not one of -3,
        ' -1, -6, 14, 15 or 16. For example, with four lines where one has status 5 and one is
        ' type 14, the count is 2. The comparison further down uses this count to detect that
        ' every eligible line is leaving.
        Dim numberOfOrder_NotVoid_AndNotIgnorePaymentProductType As Integer = 0
        ' Adds the HasReturnProduct column and sets it to 0 on every row, so rows not named in the
        ' request keep 0.
        currentOrderTable.Columns.Add("HasReturnProduct", Type.GetType("System.Int32"))
        For i As Integer = 0 To currentOrderTable.Rows.Count - 1
            currentOrderTable.Rows(i).Item("HasReturnProduct") = 0
            If currentOrderTable.Rows(i).Item("OrderStatusID") <> 5 Then
                Select Case currentOrderTable.Rows(i).Item("ProductSetType")
                    Case -3, -1, -6, 14, 15, 16

                    Case Else
                        numberOfOrder_NotVoid_AndNotIgnorePaymentProductType += 1
                End Select
            End If
        Next

        Dim haveOrderProductSet As Boolean = False
        ' For each requested order found in the source, the row is skipped if its status is 5.
        ' Rows with the excluded product-set types stop the request when it comes from the web
        ' service. Other rows are flagged with HasReturnProduct = 1 when their amount is 0 or
        ' below, or when a return row matches them.
        For Each iData As Data_OrderAndAmount In moveOrderAndAmountList
            Dim rowArr As DataRow() = currentOrderTable.Select("OrderID = " & iData.iOrderID)
            If rowArr.Length > 0 Then
                If rowArr(0).Item("OrderStatusID") <> 5 Then
                    Select Case rowArr(0).Item("ProductSetType")
                        Case -3, -1, -6, 14, 15, 16
                            If clsVariable.FromWebService = True Then
                                haveOrderProductSet = True
                                ' Exit For stops the scan at the first excluded product-set row.
                                ' The request is then refused just below.
                                Exit For
                            End If
                        Case Else
                            If rowArr(0).Item("Amount") > 0 Then
                                Dim isHaveReturnProduct As Boolean = False
                                If rowArr(0).Item("ProductID") <> 0 Then
                                    If iReturnOrderDetailTable.Select("ProductID = " & rowArr(0).Item("ProductID")).Length > 0 Then
                                        isHaveReturnProduct = True
                                    End If
                                Else
                                    ' For lines without a product ID, the match is by name. The
                                    ' name passes through ReplaceSuitableStringForSQL before being
                                    ' quoted inside the DataTable.Select filter.
                                    If iReturnOrderDetailTable.Select("ProductName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(CStr(rowArr(0).Item("ProductName"))) & "'").Length > 0 Then
                                        isHaveReturnProduct = True
                                    End If
                                End If
                                If isHaveReturnProduct = True Then rowArr(0).Item("HasReturnProduct") = 1
                            Else
                                rowArr(0).Item("HasReturnProduct") = 1
                            End If
                    End Select
                End If
            End If
        Next

        If haveOrderProductSet = True Then
            resultText = "Not allow to move item(s) in product set from iOrder."
            resultID = 99
            Return False
        End If

        ' Fills tmpMoveOrderList from the requested orders, using the order and return tables
        ' prepared above. Every later check and the move itself work on this list.
        Call ConvertOrderAndAmountListToMoveOrderList(clsVariable, fromTransactionID, fromComputerID, moveOrderAndAmountList, currentOrderTable, iReturnOrderDetailTable, tmpMoveOrderList)

        ' Passing False for isForChangeProduct makes the helper also choose the print option and
        ' re-check the target table. moveReason may be replaced through ByRef by the reason the
        ' user enters.
        If GetReasonAndCheckValidMoveOrderToOtherTable(clsVariable, toTransactionID, toComputerID, toTableID, moveReason, isPrintChangeOrder, False, resultText) = False Then
            resultID = 99
            Return False
        End If


        ' Only the list moving to the target is checked. The empty list stands in the other
        ' direction, because this path never moves lines back.
        If CheckValidProductSetForMoveOrderBetweenTransaction(clsVariable, New List(Of MoveOrder_Data), tmpMoveOrderList, resultText) = False Then
            resultID = 99
            Return False
        End If

        If clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            If CheckValidCanOrderTogether_SplitTransaction(clsVariable, tmpMoveOrderList, toTransactionID, toComputerID, resultText) = False Then
                resultID = 99
                Return False
            End If
        End If

        ' Works out the count passed to MoveOrderBetweenTransaction as the source's after-move
        ' order count. Any partial or copied line (Move_UpdateAmount or Move_NewOrder) makes the
        ' count the list size. Otherwise it is the number of Move_MoveAllAmount lines, and it
        ' drops to 0 when that number equals the eligible count from above. For example, three
        ' eligible lines all requested in full gives 3 = 3, then 0, so the source is treated as
        ' emptied.
        Dim numberOfHasReturnProduct As Integer = 0
        Dim isNewTransaction As Boolean = False
        For Each iData As MoveOrder_Data In tmpMoveOrderList
            Select Case iData.MoveOrderStatus
                Case MoveOrder_Data.MoveStatus.Move_MoveAllAmount
                    numberOfHasReturnProduct += 1
                Case MoveOrder_Data.MoveStatus.Move_UpdateAmount, MoveOrder_Data.MoveStatus.Move_NewOrder
                    isNewTransaction = True
                    Exit For
            End Select
        Next

        If isNewTransaction Then
            numberOfHasReturnProduct = tmpMoveOrderList.Count
        Else
            If numberOfOrder_NotVoid_AndNotIgnorePaymentProductType = numberOfHasReturnProduct Then numberOfHasReturnProduct = 0
        End If

        ' The target's after-move count is simply the number of items moved. If that is 0 and the
        ' target table is empty, MoveOrderBetweenTransaction returns at once with the source
        ' table.
        Dim totalOrderToAfterMove As Integer = tmpMoveOrderList.Count

        ' Server time is used so that every history and reason row written for this move carries
        ' one timestamp, whichever computer runs it.
        Dim moveDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' An empty list goes in the moveOrderFromList slot because nothing moves from the target
        ' back to the source. resultTableID receives the table the move ends on.
        If MoveOrderBetweenTransaction(clsVariable, fromTableID, fromTransactionID, fromComputerID, New List(Of MoveOrder_Data), numberOfHasReturnProduct, toTableID, toTransactionID, toComputerID, tmpMoveOrderList _
                                       , totalOrderToAfterMove, clsUtilData.POSCurrentDate, moveStaffID, moveDateTime, moveReason, isPrintChangeOrder, resultTableID, resultText) = False Then
            resultID = 99
            Return False
        End If

        resultID = 0
        Return True
    End Function
    ''' <summary>
    ''' Moves a whole source transaction onto an empty table by relinking it, without copying
    ''' orders. The transaction keeps its IDs. Its table links are rewritten, move history and
    ''' reason rows are written, the two table statuses are swapped, kitchen links get the new table
    ''' ID, and a change order is printed on request. resultTableID is set to the target table.
    ''' </summary>
    Friend Function MoveAllOrderToEmptyTable(ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer, ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal toTableID As Integer _
                                       , ByVal moveStaffID As Integer, ByVal moveDateTime As Date, ByVal moveReason As Data_POSAuthorize, ByVal isPrintChangeOrder As Boolean _
                                       , ByRef resultTableID As Integer) As Boolean

		' The current highest history track of the source transaction. Every table-link row added
		' below is written with this track number.
		Dim maxTrackNo As Integer = POSTransactionSQL.GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)

        ' The bill-detail function ID recorded in history depends on this query. With no rows it
        ' is NoPrintBillDetail. With a first row whose NoPrintBill is above 0 it is
        ' NoPrintBillDetail_MoveAllOrderFromLineItem, and otherwise NoPrintBillDetail.
        Dim tmpTable As DataTable = GetDetailOfPrintBillDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)

        Dim billDetailFunctionID As Integer
        If tmpTable.Rows.Count = 0 Then
            billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
        Else
            If tmpTable.Rows(0)("NoPrintBill") > 0 Then
                billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail_MoveAllOrderFromLineItem
            Else
                billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
            End If
        End If

        ' Open time and total price are read only when the history field list has a TotalPrice
        ' column. Otherwise Nothing and 0 are written into the move history.
        Dim openTime As Date = Nothing

        Dim totalPrice As Decimal = 0
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(clsUtilData.dtHistoryOfMoveTableField, "TotalPrice") = True Then
            POSTransactionSQL.GetTransactionOpenTimeAndTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, openTime, totalPrice)
        End If

        ' Re-adds a table link for every table of the transaction, with toTableID replacing
        ' fromTableID and all other tables kept. For example, a transaction on tables 5 and 8
        ' moved from 5 to 12 gains links for 12 and 8.
        tmpTable = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
        For i As Short = 0 To tmpTable.Rows.Count - 1
            If tmpTable.Rows(i).Item("TableID") = fromTableID Then
                POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, toTableID, maxTrackNo)
            Else
                POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, CInt(tmpTable.Rows(i).Item("TableID")), maxTrackNo)
            End If
        Next

        ' The same transaction keys go on both sides of the history row because the transaction
        ' itself is not replaced, only its table.
        POSDBSQLFront.POSManageTransactionHistory.InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtHistoryOfMoveTableField, fromTransactionID, fromComputerID, fromTableID, fromTransactionID, fromComputerID, toTableID, totalPrice, moveStaffID, FrontUtil.clsUtilData.POSComputerID, openTime, moveDateTime, billDetailFunctionID, moveReason.AllReasonText)
        If moveReason.ReasonID.Length > 0 Then
            POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, moveStaffID, moveReason.ReasonID, billDetailFunctionID, moveDateTime)
        End If

        Dim transName As String = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
        ' The source table becomes NoOpen, and the target becomes OrderSent under the
        ' transaction's name and this computer. The dummy-table flags are then set to 1 for the
        ' source and 0 for the target.
        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, TableStatus.NoOpen)
        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TableStatus.OrderSent, transName, clsUtilData.POSComputerID)
        POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
        POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)

        POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, toTableID)

        ' HasCheckerSystem 1 or 2 updates the order-process detail, and 3 updates the
        ' kitchen-display detail. Any other value leaves both untouched.
        Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
            Case 1, 2
                SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, toTableID, clsUtilData.POSShopID)
            Case 3
                KDS_SetTableIDToKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, toTableID, True)
        End Select

        ' Program property 127, when nonzero, adds a separate move-order history record for this
        ' whole-bill move.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 127, 0) <> 0 Then
            POSTransactionSQL.InsertMoveOrderHistoryForCombineEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID _
                                                   , fromTableID, toTableID, moveStaffID, moveDateTime, billDetailFunctionID, moveReason.AllReasonText _
                                                   , clsUtilData.POSComputerID)
        End If

        ' The change-order print covers order detail IDs listed for the two OrderNewOwn values.
        ' Staff details come from the logged-in staff when they did the move, and otherwise from
        ' the first row of a staff lookup.
        If isPrintChangeOrder = True Then
            Dim iOrderIDList As String = CInt(OrderNewOwn.NewOrder) & "," & CInt(OrderNewOwn.ChildOfProductSet)
            iOrderIDList = POSTransactionSQL.GetListOfOrderDetailID(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID _
                                                , fromComputerID, "", iOrderIDList)
            Dim staffCode, staffFirstName, staffLastName As String
            If clsUtilData.POSStaffData.iStaffID = moveStaffID Then
                staffCode = clsUtilData.POSStaffData.szStaffCode
                staffFirstName = clsUtilData.POSStaffData.szStaffFirstName
                staffLastName = clsUtilData.POSStaffData.szStaffLastName
            Else
                tmpTable = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveStaffID)
                staffCode = tmpTable.Rows(0).Item("StaffCode")
                staffFirstName = tmpTable.Rows(0).Item("StaffFirstName")
                staffLastName = tmpTable.Rows(0).Item("StaffLastName")
            End If
            clsVariable.clsManageOrder.PrintChangeOrder(fromTransactionID, fromComputerID, fromTableID, toTableID, billDetailFunctionID, iOrderIDList, moveStaffID, staffCode, staffFirstName, staffLastName, moveReason.AllReasonText, "")
        End If

        resultTableID = toTableID
        Return True
    End Function
    ''' <summary>
    ''' Carries out a move between two tables along one of three paths. If the target is empty, it
    ''' either moves the whole bill there or first creates a new target transaction. If either side
    ''' ends with no orders, the emptied transaction is combined into the other one. Otherwise the
    ''' two item lists are applied in opposite directions. toTransactionID and toComputerID are
    ''' ByRef, so the caller sees a newly created transaction. resultTableID reports where the
    ''' result lives.
    ''' </summary>
    Friend Function MoveOrderBetweenTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer _
                                         , ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer _
                                         , ByVal moveOrderFromList As List(Of MoveOrder_Data), ByVal totalOrderFromAfterMoveOrder As Integer _
                                         , ByVal toTableID As Integer _
                                         , ByRef toTransactionID As Integer, ByRef toComputerID As Integer _
                                         , ByVal moveOrderToList As List(Of MoveOrder_Data), ByVal totalOrderToAfterMoveOrder As Integer _
                                         , ByVal currentSaleDate As Date, ByVal moveStaffID As Integer, ByVal moveDateTime As Date _
                                         , ByVal moveReason As Data_POSAuthorize _
                                         , ByVal isPrintChangeOrder As Boolean _
                                         , ByRef resultTableID As Integer, ByRef resultText As String) As Boolean

        Dim i As Short

        ' Cached price calculations for both transactions are deleted first, so that the refresh
        ' at the end of each path rebuilds them from the moved orders.
        POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
        POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)

        Dim tmpTable As DataTable
        Dim billDetailFunctionID As Integer
        Dim strOrderFirstIDList As String = ""
        Dim strOrderSecondIDList As String = ""
        Dim orderFirstIDList(-1) As Integer
        Dim orderSecondIDList(-1) As Integer

        ' An empty target with nothing moving is a no-op that leaves the result on the source
        ' table.
        If toTransactionID = 0 And totalOrderToAfterMoveOrder = 0 Then
            resultTableID = fromTableID
            resultText = ""
            Return True
        ElseIf toTransactionID = 0 Then
            ' The source would be left empty and the target has no transaction, so the whole bill
            ' is relinked to the empty table instead of creating a second transaction.
            If totalOrderFromAfterMoveOrder = 0 Then
                If MoveAllOrderToEmptyTable(clsVariable, fromTableID, fromTransactionID, fromComputerID, toTableID, moveStaffID _
                                         , moveDateTime, moveReason, isPrintChangeOrder, resultTableID) = False Then Return False
                Return True
            Else
                ' Otherwise a new open transaction is created on this computer, with the source's
                ' sale mode. LockTableForOpenEmptyTable is held from before the new transaction ID
                ' is taken until after the target table status is updated.
                Dim saleMode As Integer = POSDBSQLFront.POSManageTransaction.GetTransactionSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, True)
                POSTransactionSQL.LockTableForOpenEmptyTable(clsVariable.POSDBUtil, clsVariable.POSConn)

                toTransactionID = POSDBSQLFront.POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID)
                toComputerID = clsUtilData.POSComputerID
                POSDBSQLFront.POSManageTransaction.AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, clsUtilData.POSStaffData.iStaffID, "" _
                                    , saleMode, TransactionStatus.Open, clsUtilData.POSCurrentDate, FormatDateTimeForMySQL(moveDateTime), clsUtilData.POSShopID, 0, 0)

                ' The new transaction is linked to the target table with history track 0, and its
                ' own table ID is set to match.
                POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID, 0)
                POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID)

                POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TableStatus.OrderSent, "", clsUtilData.POSComputerID)
                POSDBSQLFront.POSUtilSQL.UnLockAllTable(clsVariable.POSDBUtil, clsVariable.POSConn)
                ' When program property 1075 is 2, the customer-number update for a newly created
                ' transaction runs, taking its data from the source transaction.
                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                    UpdateCustomerNoForMelvilorWhenCreatNewTransaction(clsVariable, toTransactionID, toComputerID, fromTransactionID, fromComputerID)
                End If
                If clsUtilData.POSCreateReferenceNoForTransaction = 1 Then
                    AutoCreateTransactionReferenceNo(clsVariable, toTransactionID, toComputerID, "", resultText)
                End If
                ' Shops with the buffet feature copy the source's buffet time onto the new
                ' transaction.
                If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    UpdateBuffetTimeFromOtherTransaction(clsVariable, fromTransactionID, fromComputerID, toTransactionID, toComputerID)
                End If

            End If


        End If

        ' Evaluated after any new transaction was created above. A zero count on either side means
        ' combining whole transactions, and otherwise the partial two-way move runs.
        If totalOrderFromAfterMoveOrder = 0 Or totalOrderToAfterMoveOrder = 0 Then
            If totalOrderFromAfterMoveOrder = 0 Then
                ' If the source table shows no orders, this returns True without combining
                ' anything.
                If POSTransactionSQL.HasOrders(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, clsUtilData.POSShopID) = False Then
                    Return True
                End If

                Dim openTime As Date = Nothing
                Dim fromTotalPrice As Decimal = 0
                ' For the main-system company value checked here, the source's transaction detail
                ' must pass SyrebexIndo_CanCloseOrCancelTransaction, or the combine is refused.
                ' Every other system reads the open time and total price when the history has a
                ' TotalPrice column.
                If clsUtilData.POSMainSystemCompany = MainSystemForCompany.TelvoNex Then
                    tmpTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, True)
                    If tmpTable.Rows.Count > 0 Then
                        If TransactionModule.SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, tmpTable) = False Then
                            resultText = GetLanguageText(1, 106, "Can not move to this table because this bill is already print bill.")
                            Return False
                        End If
                    End If
                Else
                    If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(clsUtilData.dtHistoryOfMoveTableField, "TotalPrice") = True Then
                        POSTransactionSQL.GetTransactionOpenTimeAndTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, openTime, fromTotalPrice)
                    End If
                End If

                ' The bill-detail function ID follows the NoPrintBill rule also used in
                ' MoveAllOrderToEmptyTable.
                tmpTable = POSDBSQLFront.POSManageTransactionHistory.GetDetailOfPrintBillDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)

                If tmpTable.Rows.Count = 0 Then
                    billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
                Else
                    If tmpTable.Rows(i)("NoPrintBill") > 0 Then
                        billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail_MoveAllOrderFromLineItem
                    Else
                        billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
                    End If
                End If

                ' The source's table links are read before RemoveThisTransactionFromTableForOrder
                ' runs, so the loop below still knows which tables the source occupied.
                tmpTable = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
                POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, fromTableID)
                If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, toTransactionID, toComputerID, fromTransactionID, fromComputerID)
                End If
                Try
                    ' Moves every order of the source transaction into the target and then
                    ' detaches the source from its tables. A failure writes an error-detail row
                    ' and stops. Steps already done, such as the buffet-time update, remain.
                    strOrderSecondIDList = POSTransactionSQL.MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, orderFirstIDList, fromTableID _
                                                          , toTransactionID, toComputerID, orderSecondIDList, toTableID, moveStaffID, moveDateTime, billDetailFunctionID _
                                                          , moveReason.AllReasonText, clsUtilData.POSComputerID)
                    POSTransactionSQL.RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
                Catch ex As Exception
                    resultText = "Error When Combine Table. Please Try Again." & vbLf & ex.ToString
                    Dim errorMessage As String = "Error When MoveOrder Between Transaction (Combine Case). For TransactionID = " & fromTransactionID & ", ComputerID = " & fromComputerID & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorMessage)
                    Return False
                End Try

                ' One below the target's highest history track. For example, a GetMaxHistoryTrack
                ' result of 4 means the relinked tables are written with track 3.
                Dim maxTrackNo As Integer = POSTransactionSQL.GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID) - 1
                Dim transName As String = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)
                ' Walks the source's former tables. The source table itself is freed, and every
                ' other table is linked to the target and marked OrderSent under the target's
                ' name.
                For i = 0 To tmpTable.Rows.Count - 1
                    If tmpTable.Rows(i).Item("TableID") = fromTableID Then
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tmpTable.Rows(i).Item("TableID")), TableStatus.NoOpen)
                    Else
                        POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, CInt(tmpTable.Rows(i).Item("TableID")), maxTrackNo)
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tmpTable.Rows(i).Item("TableID")), TableStatus.OrderSent, transName)
                    End If
                Next

                POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 1)
                POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)

                ' The target table is marked as accessed by this computer, and the target
                ' transaction is flagged as having orders.
                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSComputerID, True)
                POSTransactionSQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True)


                POSDBSQLFront.POSManageTransactionHistory.InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtHistoryOfMoveTableField _
                                         , fromTransactionID, fromComputerID, fromTableID _
                                         , toTransactionID, toComputerID, toTableID, fromTotalPrice, moveStaffID, clsUtilData.POSComputerID, openTime, moveDateTime, billDetailFunctionID, moveReason.AllReasonText)

                If moveReason.ReasonID.Length > 0 Then
                    POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, moveStaffID, moveReason.ReasonID, billDetailFunctionID, moveDateTime)
                End If

                resultTableID = toTableID

                ' Kitchen links follow the merge. Checker system 1 or 2 retags the target's
                ' order-process rows with the target table. System 3 moves the kitchen-display
                ' rows using the two order ID arrays.
                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case 1, 2
                        SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID, clsUtilData.POSShopID)
                    Case 3
                        KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, orderFirstIDList _
                                                                                     , fromTableID _
                                                                                     , toTransactionID, toComputerID, orderSecondIDList, toTableID, clsUtilData.POSShopID _
                                                                                     , clsUtilData.POSCurrentDate, True)
                End Select

                ' When the credit-card property is 1, temporary card rows of the source are moved
                ' to the target transaction.
                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, SystemProperty_Code.AlwaysCreateNewTransactionForNewCreditCardData, 0) = 1 Then
                    POSTransactionSQL.UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, toTransactionID, toComputerID)
                End If

                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 Then
                    UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, toTransactionID, toComputerID, fromTransactionID, fromComputerID)
                End If

                ' Reloads the merged target transaction, then rebuilds its discounts and summary
                ' from the reloaded detail.
                Dim iTransactionDetail As New Data_TransactionDetail
                RefreshTransactionDetail(clsVariable, toTransactionID, toComputerID, iTransactionDetail, i, resultText)

                clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, iTransactionDetail)

            ElseIf totalOrderToAfterMoveOrder = 0 Then
                If POSTransactionSQL.HasOrders(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSShopID) = False Then
                    Return True
                End If

                Dim openTime As Date = Nothing
                Dim toTotalPrice As Decimal = 0
                If clsUtilData.POSMainSystemCompany = MainSystemForCompany.TelvoNex Then
                    tmpTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True)
                    If tmpTable.Rows.Count > 0 Then
                        If TransactionModule.SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, tmpTable) = False Then
                            resultText = GetLanguageText(1, 106, "Can not move to this table because this bill is already print bill.")
                            Return False
                        End If
                    End If
                Else
                    If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(clsUtilData.dtHistoryOfMoveTableField, "TotalPrice") = True Then
                        POSTransactionSQL.GetTransactionOpenTimeAndTotalPrice(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, openTime, toTotalPrice)
                    End If
                End If

                tmpTable = POSDBSQLFront.POSManageTransactionHistory.GetDetailOfPrintBillDetail(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)

                If tmpTable.Rows.Count = 0 Then
                    billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
                Else
                    If tmpTable.Rows(i)("NoPrintBill") > 0 Then
                        billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail_MoveAllOrderFromLineItem
                    Else
                        billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail
                    End If
                End If


                tmpTable = GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)
                POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID)
                If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 Then
                    UpdateBuffetTimeBetween2TransactionForMoveTransaction(clsVariable, fromTransactionID, fromComputerID, toTransactionID, toComputerID)
                End If
                Try
                    strOrderFirstIDList = POSTransactionSQL.MoveTransactionTo(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, orderSecondIDList, toTableID _
                                                          , fromTransactionID, fromComputerID, orderFirstIDList, fromTableID, moveStaffID, moveDateTime, billDetailFunctionID _
                                                          , moveReason.AllReasonText, clsUtilData.POSComputerID)
                    POSTransactionSQL.RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)
                Catch ex As Exception
                    resultText = "Error When Combine Table. Please Try Again." & vbLf & ex.ToString
                    Dim errorMessage As String = "Error When MoveOrder Between Transaction (Combine Case). For TransactionID = " & toTransactionID & ", ComputerID = " & toComputerID & vbLf & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorMessage)
                    Return False
                End Try

                ' Uses the source's highest track minus one, because here the source is the
                ' transaction that survives.
                Dim maxTrackNo As Integer = POSTransactionSQL.GetMaxHistoryTrack(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID) - 1
                Dim transName As String = GetTransactionName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID)
                For i = 0 To tmpTable.Rows.Count - 1
                    If tmpTable.Rows(i).Item("TableID") = toTableID Then
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tmpTable.Rows(i).Item("TableID")), TableStatus.NoOpen)
                    Else
                        POSTransactionSQL.AddNewTableNoForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, CInt(tmpTable.Rows(i).Item("TableID")), maxTrackNo)
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(tmpTable.Rows(i).Item("TableID")), TableStatus.OrderSent, transName)
                    End If
                Next

                ' The dummy flags are reversed compared with the other combine: the source is kept
                ' (0) and the target is deleted (1).
                POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0)
                POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 1)

                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, clsUtilData.POSComputerID, True)
                POSTransactionSQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, True)

                POSDBSQLFront.POSManageTransactionHistory.InsertMoveTableHistory(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtHistoryOfMoveTableField _
                                                          , toTransactionID, toComputerID, toTableID _
                                                          , fromTransactionID, fromComputerID, fromTableID, toTotalPrice, moveStaffID, clsUtilData.POSComputerID, openTime _
                                                          , moveDateTime, billDetailFunctionID, moveReason.AllReasonText)

                resultTableID = fromTableID

				If moveReason.ReasonID.Length > 0 Then POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, moveStaffID, moveReason.ReasonID, billDetailFunctionID, moveDateTime)

                Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                    Case 1, 2
                        SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, fromTableID, clsUtilData.POSShopID)
                    Case 3
                        KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, orderSecondIDList _
                                                                                     , toTableID _
                                                                                     , fromTransactionID, fromComputerID, orderFirstIDList, fromTableID, clsUtilData.POSShopID _
                                                                                     , clsUtilData.POSCurrentDate, True)
                End Select

                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, SystemProperty_Code.AlwaysCreateNewTransactionForNewCreditCardData, 0) = 1 Then
                    POSTransactionSQL.UpdateTransactionIDInCreditCardDetailTemp(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, fromTransactionID, fromComputerID)
                End If

                Dim iTransactionDetail As New Data_TransactionDetail
                RefreshTransactionDetail(clsVariable, fromTransactionID, fromComputerID, iTransactionDetail, i, resultText)

                clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, iTransactionDetail)

            End If
            ' Runs only when the source still has orders, which inside this block means the
            ' target-emptied merge. It applies the combine customer-number update with the source
            ' as the surviving transaction.
            If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1075, 0) = 2 And totalOrderFromAfterMoveOrder <> 0 Then
                UpdateCustomerNoForMelvilorWhenCombineTransaction(clsVariable, fromTransactionID, fromComputerID, toTransactionID, toComputerID)
            End If
        Else

            ' Partial move in both directions. moveOrderFromList holds lines that end up on the
            ' source side, so it is applied with the target as the moveFrom arguments. The
            ' bill-detail ID depends on whether the target has unprinted bill detail.
            If POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True) = 0 Then
                billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail_MoveOrderBetweenTransaction
            Else
                billDetailFunctionID = PrintBillDetailID.PrintBillDetail_MoveOrderBetweenTransaction
            End If
            If MoveOrderListToTransaction(clsVariable, moveOrderFromList, toTransactionID, toComputerID, toTableID, fromTransactionID, fromComputerID, fromTableID, currentSaleDate _
                                          , moveDateTime, moveStaffID, billDetailFunctionID, moveReason, False, "", "", strOrderFirstIDList, resultText) = False Then
                Dim errorMessage As String = "Error When MoveOrder Between Transaction (Move Between Transaction). For TransactionID = " & fromTransactionID & ", ComputerID = " & fromComputerID & vbLf & resultText
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorMessage)
                resultText = "Error When Move Order Between Table." & resultText

                Return False
            End If

            ' Recomputed from the source's print state for the second direction. This final value
            ' is also the one both change-order prints receive.
            If POSTransactionSQL.GetNoPrintBillDetailInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, True) = 0 Then
                billDetailFunctionID = PrintBillDetailID.NoPrintBillDetail_MoveOrderBetweenTransaction
            Else
                billDetailFunctionID = PrintBillDetailID.PrintBillDetail_MoveOrderBetweenTransaction
            End If

            If MoveOrderListToTransaction(clsVariable, moveOrderToList, fromTransactionID, fromComputerID, fromTableID, toTransactionID, toComputerID, toTableID, currentSaleDate _
                                          , moveDateTime, moveStaffID, billDetailFunctionID, moveReason, False, "", "", strOrderSecondIDList, resultText) = False Then
                Dim errorMessage As String = "Error When MoveOrder Between Transaction (Move Between Transaction). For TransactionID = " & toTransactionID & ", ComputerID = " & toComputerID & vbLf & resultText
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorMessage)
                resultText = "Error When Move Order Between Table." & resultText

                Return False
            End If

            ' Both tables stay in use after a partial move, so both dummy flags are cleared.
            POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID, 0)
            POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, 0)

            Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
                Case 1, 2
                    SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, fromTableID, clsUtilData.POSShopID)
                    SetTableIDToOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID, clsUtilData.POSShopID)
                Case 3
                    KDS_SetTableIDToKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, fromTransactionID, fromComputerID, fromTableID, True)
                    KDS_SetTableIDToKDSOrderProcessDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, toTableID, True)
            End Select

            ' The target's has-order flag follows the count supplied by the caller, not a new
            ' query.
            If totalOrderToAfterMoveOrder > 0 Then
                POSTransactionSQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True)
            Else
                POSTransactionSQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, False)
            End If

            ' The buffet customer count is recalculated for both sides only when the buffet
            ' feature and the save-by-product option are both on.
            If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
                clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(fromTransactionID, fromComputerID)
                clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(toTransactionID, toComputerID)
            End If

            ' One Data_TransactionDetail instance is reused. It is refreshed for the source and
            ' summarized, then refreshed for the target and summarized again.
            Dim iTransactionDetail As New Data_TransactionDetail
            RefreshTransactionDetail(clsVariable, fromTransactionID, fromComputerID, iTransactionDetail, i, resultText)

            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, iTransactionDetail)
            RefreshTransactionDetail(clsVariable, toTransactionID, toComputerID, iTransactionDetail, i, resultText)

            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, iTransactionDetail)

            ' Prints one change order per direction. The source's list goes from toTableID to
            ' fromTableID, and the target's list goes the other way. Staff details are looked up
            ' as in MoveAllOrderToEmptyTable.
            If isPrintChangeOrder = True Then
                Dim staffCode, staffFirstName, staffLastName As String
                If clsUtilData.POSStaffData.iStaffID = moveStaffID Then
                    staffCode = clsUtilData.POSStaffData.szStaffCode
                    staffFirstName = clsUtilData.POSStaffData.szStaffFirstName
                    staffLastName = clsUtilData.POSStaffData.szStaffLastName
                Else
                    tmpTable = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, moveStaffID)
                    staffCode = tmpTable.Rows(0).Item("StaffCode")
                    staffFirstName = tmpTable.Rows(0).Item("StaffFirstName")
                    staffLastName = tmpTable.Rows(0).Item("StaffLastName")
                End If

                clsVariable.clsManageOrder.PrintChangeOrder(fromTransactionID, fromComputerID, toTableID, fromTableID _
                                                              , billDetailFunctionID, strOrderFirstIDList, moveStaffID, staffCode, staffFirstName _
                                                              , staffLastName _
                                                              , moveReason.AllReasonText, "")

                clsVariable.clsManageOrder.PrintChangeOrder(toTransactionID, toComputerID, fromTableID, toTableID _
                                                              , billDetailFunctionID, strOrderSecondIDList, moveStaffID, staffCode, staffFirstName _
                                                              , staffLastName _
                                                              , moveReason.AllReasonText, "")
            End If

            ' After a partial move the result table is always the source table.
            resultTableID = fromTableID
        End If
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Gathers the move reason and the print choice, then re-checks the target table. When the shop
    ''' requires a note and the call is not from the web service, the user is asked for a reason. An
    ''' empty text with no IDs means the user gave up, so False is returned with an empty
    ''' resultText. The print choice and target checks are skipped for change-product calls.
    ''' </summary>
    Friend Function GetReasonAndCheckValidMoveOrderToOtherTable(ByVal clsVariable As ClassGlobalVariable, ByVal toTransactionID As Integer, ByVal toComputerID As Integer _
                                               , ByVal toTableID As Integer, ByRef moveReason As Data_POSAuthorize, ByRef isPrintChangeOrder As Boolean, ByVal isForChangeProduct As Boolean, ByRef resultText As String) As Boolean

        If clsUtilData.POSShopProperty("RequiredNoteMoveTableAndOrder") = 1 Then
            If clsVariable.FromWebService = False Then
                Dim authorizeID As Integer
                If isForChangeProduct = False Then
                    authorizeID = POSPermissionAuthorize.MoveOrder
                Else
                    authorizeID = POSPermissionAuthorize.MoveOrderFromChangeProductFunction
                End If
                ' The authorize ID differs only by whether the call comes from the change-product
                ' function. The returned object replaces the ByRef moveReason.
                moveReason = AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, authorizeID)
                If moveReason.ReasonText = "" And moveReason.ReasonID.Length = 0 Then
                    resultText = ""
                    Return False
                End If
            End If
        End If

        If isForChangeProduct = False Then
            If clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                Dim responseKey As DialogResult
				Try
					' PrintMoveOrderOption 0 asks the user, or always prints for web-service
					' calls. 1 always prints and 2 never prints. Any other value leaves
					' isPrintChangeOrder unchanged, and any exception while reading or asking sets
					' it to True.
					Select Case clsUtilData.POSComputerProperty("PrintMoveOrderOption")
						Case 0
							If clsVariable.FromWebService = False Then
								responseKey = ConfirmDialog(GetLanguageText(1, 48, "รายการที่มีการย้าย ต้องการให้พิมพ์รายการด้วยหรือไม่"), GetLanguageText(1, 49, "พิมพ์ย้ายเลิกรายการ"))

								If responseKey = Windows.Forms.DialogResult.Yes Then
									isPrintChangeOrder = True
								Else
									isPrintChangeOrder = False
								End If
							Else
								isPrintChangeOrder = True
							End If
						Case 1
							isPrintChangeOrder = True
						Case 2
							isPrintChangeOrder = False
					End Select

				Catch ex As Exception
					isPrintChangeOrder = True
				End Try
			Else
                isPrintChangeOrder = False
            End If

            ' Re-checks the target against the toTransactionID captured earlier, because the table
            ' can change while orders are being chosen. NoOpen with a nonzero ID fails, and an
            ' occupied table with ID 0 fails. An occupied table's open transaction must match both
            ' keys. Statuses not listed here pass.
            Select Case POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, clsUtilData.POSShopID)
                Case TableStatus.NoOpen
                    If toTransactionID <> 0 Then
                        resultText = GetLanguageText(2, 24, "ระหว่างการเลือกรายการที่ต้องการย้าย โต๊ะที่เลือกเปลี่ยนจากไม่ว่างเป็นโต๊ะว่างไปแล้ว ไม่สามารถดำเนินการต่อได้")
                        Return False
                    End If
                Case TableStatus.OrderSent, TableStatus.NoPrintBillDetail, TableStatus.PrintBillDetail
                    If toTransactionID = 0 Then
                        resultText = GetLanguageText(2, 25, "ระหว่างการเลือกรายการที่ต้องการย้าย โต๊ะที่เลือกเปลี่ยนจากว่างเป็นโต๊ะไม่ว่างไปแล้ว ไม่สามารถดำเนินการต่อได้")
                        Return False
                    End If
                    Dim tmpTable As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID, TransactionStatus.Open, clsUtilData.POSShopID)
                    If tmpTable.Rows.Count = 0 Then
                        resultText = GetLanguageText(2, 25, "ระหว่างการเลือกรายการที่ต้องการย้าย โต๊ะที่เลือกได้มีการเปลี่ยนแปลงรายการไปแล้ว ไม่สามารถดำเนินการต่อได้")
                        Return False
                    End If
                    If toTransactionID <> tmpTable.Rows(0).Item("TransactionID") Or toComputerID <> tmpTable.Rows(0).Item("ComputerID") Then
                        resultText = GetLanguageText(2, 25, "ระหว่างการเลือกรายการที่ต้องการย้าย โต๊ะที่เลือกได้มีการเปลี่ยนแปลงรายการไปแล้ว ไม่สามารถดำเนินการต่อได้")
                        Return False
                    End If
                Case TableStatus.TableReserved, TableStatus.PayButNoConfirmTable
                    resultText = GetLanguageText(1, 44, "โต๊ะที่เลือกเป็นโต๊ะที่จองหรือจ่ายเงินแล้วจึงไม่สามารถดำเนินการต่อได้")
                    Return False
            End Select

            ' Another computer currently holding the target table blocks the move, and its name is
            ' shown when it can be found. A value of 0 or this computer's own ID passes.
            Dim tmpComputerID As Integer = POSTransactionSQL.GetCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)
            If tmpComputerID <> 0 And tmpComputerID <> clsUtilData.POSComputerID Then
                Dim computerName As String = POSTransactionSQL.GetComputerName(clsVariable.POSDBUtil, clsVariable.POSConn, tmpComputerID)
                If computerName <> "" Then
                    resultText = GetLanguageText(1, 45, "โต๊ะตัวนี้กำลังถูกใช้งานโดย") & computerName & " " & GetLanguageText(1, 46, "จึงไม่สามารถดำเนินการต่อได้")
                Else
                    resultText = GetLanguageText(1, 47, "โต๊ะที่เลือกกำลังถูกใช้งานโดยเครื่องอื่นอยู่จึงไม่สามารถดำเนินการต่อได้")
                End If
                Return False
            End If
        End If


        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Scans both lists and refuses the first item of product-set type 6 or 7 whose amount changes
    ''' or which is copied as a new order, when its flexible add type is ExampleModifyForProduct.
    ''' Lines moved in full pass.
    ''' </summary>
    Friend Function CheckValidProductSetForMoveOrderBetweenTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal moveOrderFromList As List(Of MoveOrder_Data), ByVal moveOrderToList As List(Of MoveOrder_Data), ByRef resultText As String) As Boolean

        For i As Integer = 0 To 1
            Dim tmpMoveOrderList As List(Of MoveOrder_Data)
            If i = 0 Then
                tmpMoveOrderList = moveOrderFromList
            Else
                tmpMoveOrderList = moveOrderToList
            End If

            For Each iData As MoveOrder_Data In tmpMoveOrderList
                Select Case iData.ProductSet
                    Case 6, 7
                        Select Case iData.MoveOrderStatus
                            Case MoveOrder_Data.MoveStatus.Move_UpdateAmount, MoveOrder_Data.MoveStatus.Move_NewOrder
                                If clsVariable.clsManageOrder.GetFlexibleAddProductType(iData.ProductID) = POSManageOrderModule.POSManageOrderModule.FlexibleAddProductType.ExampleModifyForProduct Then
                                    resultText = GetLanguageText(5, 43, "ไม่สามารถให้แก้ไขจำนวนได้ เพราะไม่ใช่ชุดสินค้าที่เพิ่มเป็นชุด ๆ")
                                    Return False
                                End If
                        End Select
                End Select
            Next
        Next

        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Copies changed order lines from a completed transaction into an existing target transaction
    ''' under function ID 35. A target ID of 0 is refused, and an empty list returns True without
    ''' touching the database. Otherwise it clears the target's price cache and old change links,
    ''' copies each line, records the reason, links the two transactions and flags the target as
    ''' having orders.
    ''' </summary>
    Friend Function ChangeProductFromCompleteTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal fromTableID As Integer, ByVal fromTransactionID As Integer _
                                             , ByVal fromComputerID As Integer, ByVal changeOrderList As List(Of MoveOrder_Data), ByVal toTableID As Integer _
                                             , ByRef toTransactionID As Integer, ByRef toComputerID As Integer, ByVal currentSaleDate As Date, ByVal changeStaffID As Integer _
                                             , ByVal changeDateTime As Date, ByVal changeReason As Data_POSAuthorize _
                                             , ByRef resultText As String) As Boolean

        If toTransactionID = 0 Then
            resultText = "Transaction for this change order can not be found."
            Return False
        End If

        If changeOrderList.Count = 0 Then
            resultText = ""
            Return True
        End If

        Dim functionID As Integer = 35

        POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)
        Dim strSaleDate As String = FormatDateForMySQL(currentSaleDate)

        ' Old change links of the target are removed first, so that only the link inserted at the
        ' end remains.
        POSDBSQLFront.POSManageTransaction.DeleteChangeTransactionOrderLink(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID)

        Dim tmpOrderAfterChangeName As String = ""
        For Each iData As MoveOrder_Data In changeOrderList
            ' The source table is passed as 0. The first failing copy returns False, earlier
            ' copies stay, and no change link is written.
            If clsVariable.clsManageOrder.CopyOrderToNewOrderDetailFront(fromTransactionID, fromComputerID, iData.OrderID, 0 _
                                   , toTransactionID, toComputerID, toTableID _
                                   , iData.ProductID, iData.ProductSet _
                                   , iData.Amount, changeStaffID, clsUtilData.POSComputerID, changeDateTime, currentSaleDate _
                                   , functionID, changeReason.AllReasonText _
                                   , False, "", "" _
                                   , tmpOrderAfterChangeName, resultText) = False Then Return False
        Next
        If changeReason.ReasonID.Length > 0 Then
            InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, changeStaffID, changeReason.ReasonID, functionID, changeDateTime)
        End If

        POSDBSQLFront.POSManageTransaction.InsertChangeTransactionLink(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, fromTransactionID, fromComputerID, changeReason.AllReasonText _
                                                 , clsUtilData.POSShopID, strSaleDate, changeDateTime)

        Call POSTransactionSQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, toTransactionID, toComputerID, True)


        resultText = ""
        Return True

    End Function
    ''' <summary>
    ''' Checks whether products being moved may sit with the products already on the destination
    ''' list. moveFromIndex -1 checks every from item, and any other index checks that item only. It
    ''' returns True when the feature is off, the destination list is empty, or either ID list ends
    ''' up empty. Otherwise the first conflicting pair found names both products in resultText.
    ''' </summary>
    Friend Function CheckValidCanOrderTogether_MoveOrder(ByVal clsVariable As ClassGlobalVariable, ByVal moveFromList As List(Of MoveOrder_Data), ByVal moveFromIndex As Integer, ByVal moveToList As List(Of MoveOrder_Data), ByRef resultText As String) As Boolean
        If clsUtilData.POSCheckProductCanOrderTogetherFeature = False Then
            'Don't use this feauture
            Return True
        End If

        If moveToList.Count = 0 Then Return True

        Dim strProductIDFrom As String = ""
        If moveFromIndex = -1 Then
            ' Builds "id, children, " for each item with a nonzero ProductID. For example, (10,
            ' "11, 12") and (20, "") give "10, 11, 12, 20, ", which is trimmed to "10, 11, 12,
            ' 20".
            For i As Integer = 0 To moveFromList.Count - 1
                If moveFromList(i).ProductID <> 0 Then
                    strProductIDFrom &= moveFromList(i).ProductID & ", "
                    If moveFromList(i).AllChildProductID <> "" Then
                        strProductIDFrom &= moveFromList(i).AllChildProductID & ", "
                    End If
                End If
            Next
            If strProductIDFrom <> "" Then
                strProductIDFrom = Mid(strProductIDFrom, 1, Len(strProductIDFrom) - 2)
            End If
        Else
            ' For a single index, the same format is built without a trailing separator, so no
            ' trimming is needed.
            If moveFromList(moveFromIndex).ProductID <> 0 Then
                strProductIDFrom = moveFromList(moveFromIndex).ProductID
                If moveFromList(moveFromIndex).AllChildProductID <> "" Then
                    strProductIDFrom &= ", " & moveFromList(moveFromIndex).AllChildProductID
                End If
            End If
        End If


        If strProductIDFrom = "" Then
            Return True
        End If

        Dim strProductIDTo As String = ""
        For i As Integer = 0 To moveToList.Count - 1
            If moveToList(i).ProductID <> 0 Then
                strProductIDTo &= moveToList(i).ProductID & ", "
                If moveToList(i).AllChildProductID <> "" Then
                    strProductIDTo &= moveToList(i).AllChildProductID & ", "
                End If
            End If
        Next
        If strProductIDTo <> "" Then
            strProductIDTo = Mid(strProductIDTo, 1, Len(strProductIDTo) - 2)
        Else
            Return True
        End If


        ' Returns product pairs that may not be ordered together across the two ID lists. Only the
        ' first row is used for the message.
        Dim tmpTable As DataTable = POSDBSQLFront.POSManageTransaction.NotOrderTogether_GetProductCanNotOrderTogetherWithGroupOfProduct(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                                     , strProductIDFrom, strProductIDTo)

        If tmpTable.Rows.Count <> 0 Then
            resultText = GetLanguageText(2, 55, "ไม่อนุญาตให้ย้าย") & " " & tmpTable.Rows(0).Item("ForOrderProductName") & " " & GetLanguageText(2, 56, "ไปร่วมกับ") & " " & tmpTable.Rows(0).Item("ProductName")
            Return False
        End If

        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Same rule as CheckValidCanOrderTogether_MoveOrder, but the destination IDs come from the
    ''' order detail of the target transaction. It returns True when the feature is off, nothing is
    ''' moving, or the target has no product IDs. resultText is cleared up front, so every True
    ''' result leaves it empty.
    ''' </summary>
    Friend Function CheckValidCanOrderTogether_SplitTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal moveOrderList As List(Of MoveOrder_Data), ByVal splitToTransID As Integer, ByVal splitToTransComID As Integer _
                                                          , ByRef resultText As String) As Boolean
        resultText = ""
        If clsUtilData.POSCheckProductCanOrderTogetherFeature = False Then
            'Don't use this feauture
            Return True
        End If

        Dim tmpTable As DataTable

        ' The target's product IDs are read from the database before the empty-list check, so this
        ' query runs even when no items are moving.
        Dim strProductIDTo As String = SplitTransactionSQL.ListAllProductIDFromOrderDetailForCheckCanOrderTogether(clsVariable.POSDBUtil, clsVariable.POSConn, splitToTransID, splitToTransComID)

        If moveOrderList.Count = 0 Then Return True
        If strProductIDTo = "" Then Return True

        Dim strProductIDFrom As String = ""
        ' Builds the from-list as "id, children, " per item with a nonzero ProductID, then trims
        ' the trailing separator.
        For i As Integer = 0 To moveOrderList.Count - 1
            If moveOrderList(i).ProductID <> 0 Then
                strProductIDFrom &= moveOrderList(i).ProductID & ", "
                If moveOrderList(i).AllChildProductID <> "" Then
                    strProductIDFrom &= moveOrderList(i).AllChildProductID & ", "
                End If
            End If
        Next
        If strProductIDFrom <> "" Then
            strProductIDFrom = Mid(strProductIDFrom, 1, Len(strProductIDFrom) - 2)
        End If

        tmpTable = POSDBSQLFront.POSManageTransaction.NotOrderTogether_GetProductCanNotOrderTogetherWithGroupOfProduct(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                                     , strProductIDFrom, strProductIDTo)
        If tmpTable.Rows.Count <> 0 Then
            resultText = GetLanguageText(2, 55, "ไม่อนุญาตให้ย้าย") & " " & tmpTable.Rows(0).Item("ForOrderProductName") & " " & GetLanguageText(2, 56, "ไปร่วมกับ") & " " & tmpTable.Rows(0).Item("ProductName")
            Return False
        End If

        Return True
    End Function
End Module
