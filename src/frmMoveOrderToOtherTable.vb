' Shows two order lists side by side and lets the user shift quantities between them before a
' single commit: either items from one table's open transaction to another table, or, in
' change-product mode, items from a completed transaction into a list of products to change. The
' form load fills each XPTable and its parallel List(Of MoveOrder_Data) from the database. The
' click, double-click and "All" handlers then route every move through
' MoveOrderBetweenTableListview, which splits or merges amounts and tags each entry with a
' MoveStatus. The submit button hands both lists to MoveOrderModule, which does the database work.
' Row index i in each grid always refers to item i of the matching list, so every insert and
' remove touches both together.
Imports System.Data
Imports POSMainManageTransaction.MoveOrderModule
Imports POSManageOrderModule
Imports POSTypeClass


Friend Class frmMoveOrderToOtherTable
    Inherits System.Windows.Forms.Form


#Region "Declaration"

    ''' <summary>
    ''' Shared global state from the caller; it supplies the database helper, the connection and the
    ''' order manager used by every load and submit call.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Identity of the source side; the transaction and computer ID pair is what MoveOrder_Data
    ''' entries carry as FromTransactionID and FromComputerID.
    ''' </summary>
    Private _fromTransactionID As Integer
    Private _fromComputerID As Integer
    Private _fromTableID As Integer

    ''' <summary>
    ''' Identity of the destination side; a transaction ID of 0 or less means the target has no open
    ''' orders yet, so the right-hand list starts empty.
    ''' </summary>
    Private _ToTransactionID As Integer
    Private _ToComputerID As Integer
    Private _ToTableID As Integer

    ''' <summary>
    ''' Sale date of the transaction; it is only passed on to MoveOrderModule when the move is
    ''' committed.
    ''' </summary>
    Private _currentSaleDate As Date

    ''' <summary>
    ''' Base design size; the constructor scales it to the current screen resolution.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 961
    Private Const FORM_HEIGHT As Integer = 677

    ''' <summary>
    ''' Column positions in the two grids, matching the cell order built in
    ''' InsertOrderDataIntoTableListviewAndList: source rows are number, name, amount, button, and
    ''' target rows are button, number, name, amount.
    ''' </summary>
    Private Const POSITION_FROM_PRODUCTNAME As Integer = 1
    Private Const POSITION_FROM_AMOUNT As Integer = 2
    Private Const POSITION_FROM_MOVEBUTTON As Integer = 3
    Private Const POSITION_TO_MOVEBUTTON As Integer = 0
    Private Const POSITION_TO_PRODUCTNAME As Integer = 2
    Private Const POSITION_TO_AMOUNT As Integer = 3

    ''' <summary>
    ''' Kept index-aligned with xptMoveOrderFrom and xptMoveOrderTo rows; both stay Nothing until
    ''' the Load handler runs InitialOrderInBothTableListviewAndList.
    ''' </summary>
    Private moveOrderFromList As List(Of MoveOrder_Data)
    Private moveOrderToList As List(Of MoveOrder_Data)

    ''' <summary>
    ''' True unless the submit succeeded; the Load handler sets it first, so closing the window any
    ''' other way also reads as a cancel.
    ''' </summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    Private _clickCancel As Boolean
    ''' <summary>
    ''' Passed to MoveOrderModule.MoveOrderBetweenTransaction on submit and exposed to the caller
    ''' through CurrentTableID.
    ''' </summary>
    Private _currentTableID As Integer
    Private _moveOrderStaffID As Integer
    ''' <summary>
    ''' Selects change-product mode: source rows come from a completed transaction, the target list
    ''' starts empty, and submit calls ChangeProductFromCompleteTransaction instead of a table move.
    ''' </summary>
    Private _isForChangeProduct As Boolean

    Public ReadOnly Property CurrentTableID() As Integer
        Get
            Return _currentTableID
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Stores both sides' IDs and the display names, sizes the form, and reads the print option;
    ''' order data is not loaded here but in the Load handler.
    ''' </summary>
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal currentTransID As Integer, ByVal currentComID As Integer, _
       ByVal moveToTransID As Integer, ByVal moveToComID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer, _
       ByVal fromTableName As String, ByVal toTableName As String, ByVal transSaleDate As Date, ByVal moveOrderStaffID As Integer _
        , ByVal isForChangeProduct As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobal
        ' The mode flag has to be set before SetControlPropertyInForm, because the titles and the
        ' hidden controls both depend on it.
        _isForChangeProduct = isForChangeProduct
        SetControlPropertyInForm()

        ' Scale the form first and then its controls, so the controls are laid out against the
        ' final form size.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        _fromTransactionID = currentTransID
        _fromComputerID = currentComID
        _fromTableID = fromTableID

        _ToTransactionID = moveToTransID
        _ToComputerID = moveToComID
        _ToTableID = toTableID
        _currentSaleDate = transSaleDate
        _moveOrderStaffID = moveOrderStaffID

        txtMoveOrderFromTable.Text = fromTableName
        txtMoveOrderToTable.Text = toTableName

        ' The "PrintMoveOrderOption" computer property picks the checkbox state; a value outside 0
        ' to 2 leaves the designer defaults untouched.
        Try
            Dim getPropertyValue = FrontUtil.clsUtilData.POSComputerProperty("PrintMoveOrderOption")
            If getPropertyValue = 0 Then
                '0=Show print option and print is Checked
                chkPrintChangeOrder.Visible = True
                chkPrintChangeOrder.Checked = True
            ElseIf getPropertyValue = 1 Then
                '1=Hide print option and print is Checked
                chkPrintChangeOrder.Visible = False
                chkPrintChangeOrder.Checked = True
            ElseIf getPropertyValue = 2 Then
                '2=Hide print option and print is UnChecked
                chkPrintChangeOrder.Visible = False
                chkPrintChangeOrder.Checked = False
            End If
        Catch ex As Exception
            chkPrintChangeOrder.Visible = True
            chkPrintChangeOrder.Checked = True
        End Try

        ' Runs after every branch above, so the checkbox ends up hidden whatever the option; the
        ' Checked value chosen above still stands.
        chkPrintChangeOrder.Visible = False

    End Sub

#Region "Row Function"
    ''' <summary>
    ''' Writes a new amount and move status onto an existing row, picking the grid and list by side;
    ''' the amount sits in cell 2 on the source grid and in cell 3 on the target grid, because the
    ''' target grid has its button column first.
    ''' </summary>
    Private Sub UpdateOrderDataInTableListviewAndList(ByVal isMoveFromTableListView As Boolean, ByVal selIndex As Integer, ByVal amount As Decimal, ByVal moveOrderStatus As Integer)
        Dim moveOrder As MoveOrder_Data
        Dim ptRow As XPTable.Models.Row

        If isMoveFromTableListView = True Then
            moveOrder = moveOrderFromList.Item(selIndex)
            ptRow = xptMoveOrderFrom.TableModel.Rows(selIndex)
            ptRow.Cells(2).Text = Format((amount), FrontUtil.clsUtilData.StringFormat_Amount)
        Else
            moveOrder = moveOrderToList.Item(selIndex)
            ptRow = xptMoveOrderTo.TableModel.Rows(selIndex)
            ptRow.Cells(3).Text = Format((amount), FrontUtil.clsUtilData.StringFormat_Amount)
        End If

        ' Sets the values on the entry fetched from the list at the same index as the grid row,
        ' which relies on the two being kept aligned.
        moveOrder.Amount = amount
        moveOrder.MoveOrderStatus = moveOrderStatus

    End Sub

    ''' <summary>
    ''' Appends one grid row and one MoveOrder_Data entry to the chosen side, keeping the grid and
    ''' the list the same length.
    ''' </summary>
    Private Sub InsertOrderDataIntoTableListviewAndList(ByVal isInsertIntoMoveFromTableListView As Boolean, ByVal productName As String, ByVal amount As Decimal, _
        ByVal orderID As Integer, ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal promoPriceID As Integer, ByVal orderStatusID As Integer _
        , ByVal moveOrderStatus As MoveOrder_Data.MoveStatus, ByVal originalAmount As Decimal, ByVal productID As Integer, ByVal productSet As Integer, ByVal allChildProductID As String _
        , ByVal hasReturnOrder As Boolean, ByVal pricePerUnit As Decimal, ByVal orderComment As String)
        Dim newRow As New XPTable.Models.Row
        Dim moveOrder As MoveOrder_Data = Nothing

        ' The row is added before its cells, so Rows.Count already includes it and the first row
        ' is numbered "1.".
        If isInsertIntoMoveFromTableListView = True Then        'Insert to 'Move From Table' List
            xptMoveOrderFrom.TableModel.Rows.Add(newRow)
            newRow.Cells.Add(New XPTable.Models.Cell(xptMoveOrderFrom.TableModel.Rows.Count & "."))
            newRow.Cells.Add(New XPTable.Models.Cell(productName))
            newRow.Cells.Add(New XPTable.Models.Cell(Format(amount, FrontUtil.clsUtilData.StringFormat_Amount)))
            newRow.Cells.Add(New XPTable.Models.Cell(FrontUtil.POSLanguageFunction.GetLanguageText(2, 30, "ย้าย >")))

            moveOrder = MoveOrder_Data.NewMoveOrder(productName, amount, orderID, fromTransID, fromComID, promoPriceID, orderStatusID _
                , moveOrderStatus, originalAmount, productID, productSet, allChildProductID, hasReturnOrder, pricePerUnit, orderComment)
            moveOrderFromList.Add(moveOrder)

        Else                                                    'Insert to 'Move To Table' List
            xptMoveOrderTo.TableModel.Rows.Add(newRow)
            newRow.Cells.Add(New XPTable.Models.Cell(FrontUtil.POSLanguageFunction.GetLanguageText(2, 31, "< ย้าย")))
            newRow.Cells.Add(New XPTable.Models.Cell(xptMoveOrderTo.TableModel.Rows.Count & "."))
            newRow.Cells.Add(New XPTable.Models.Cell(productName))
            newRow.Cells.Add(New XPTable.Models.Cell(Format(amount, FrontUtil.clsUtilData.StringFormat_Amount)))

            moveOrder = MoveOrder_Data.NewMoveOrder(productName, amount, orderID, fromTransID, fromComID, promoPriceID, orderStatusID _
                , moveOrderStatus, originalAmount, productID, productSet, allChildProductID, hasReturnOrder, pricePerUnit, orderComment)
            moveOrderToList.Add(moveOrder)
        End If

        ' Rows shown in red are exactly those that the move handlers refuse: rows with a return
        ' order, or rows whose CanMoveOrder is False.
        If moveOrder.HasReturnOrder Then
            newRow.ForeColor = Color.Red
        End If

        If moveOrder.CanMoveOrder = False Then
            newRow.ForeColor = Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Builds both sides from scratch: it recreates the lists, fills the source from the database,
    ''' and fills the target only when a target transaction exists and the form is not in
    ''' change-product mode.
    ''' </summary>
    Private Sub InitialOrderInBothTableListviewAndList()
        moveOrderFromList = New List(Of MoveOrder_Data)
        moveOrderToList = New List(Of MoveOrder_Data)

        Dim dtOrder As DataTable

        Dim isFound As Boolean
        Dim dtOrderForReturn As New DataTable
        Dim i, j As Short

        Dim foundRows() As DataRow
        Dim orderName As String
        Dim allChildProductID As String
        Dim hasReturnOrder As Boolean
        ' For a normal table move, read the open transaction's orders; the True passed to
        ' GetOrderForReturn here versus False in change-product mode is the only difference in
        ' that call.
        If _isForChangeProduct = False Then
            dtOrder = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _fromTransactionID _
            , _fromComputerID, "", FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, FrontUtil.clsUtilData.POSLangIDForProductNameIn2dScreen, FrontUtil.clsUtilData.dtProductField)
            POSDBSQLFront.POSManageTransaction.GetOrderForReturn(clsVariable.POSDBUtil, clsVariable.POSConn, _fromTransactionID, _fromComputerID, FrontUtil.clsUtilData.POSComputerID, True, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, dtOrderForReturn)
        Else
            ' In change-product mode, read the orders of the completed transaction instead.
            dtOrder = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetailFromCompleteTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _fromTransactionID _
            , _fromComputerID, "", FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, FrontUtil.clsUtilData.POSLangIDForProductNameIn2dScreen, FrontUtil.clsUtilData.dtProductField)
            POSDBSQLFront.POSManageTransaction.GetOrderForReturn(clsVariable.POSDBUtil, clsVariable.POSConn, _fromTransactionID, _fromComputerID, FrontUtil.clsUtilData.POSComputerID, False, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, dtOrderForReturn)
            ' Removes rows that can't be changed: status 3 or 4, or SubRoomID 2.
            For i = 0 To dtOrder.Rows.Count - 1
                ' The For bound is computed once, so after removals i can reach the old count;
                ' this guard stops before indexing past the now-shorter table.
                If i = dtOrder.Rows.Count Then
                    Exit For
                End If
                isFound = False
                Select Case dtOrder.Rows(i).Item("OrderStatusID")
                    Case 3, 4
                        isFound = True
                    Case Else
                        If dtOrder.Rows(i).Item("SubRoomID") = 2 Then
                            isFound = True
                        End If
                End Select

                If isFound = True Then
                    ' Stepping i back one after RemoveAt makes the next pass test the row that
                    ' slid into this index. For example, with rows A, B and C where B is removed
                    ' at i=1, i becomes 0, then 1, and C is checked.
                    dtOrder.Rows.RemoveAt(i)
                    i = i - 1
                End If
            Next

        End If

        '******* Common Function for use in Manage Order and Map Table When query data *******
        clsVariable.clsManageOrder.SetSeatAndOrderGroupNameInOrderDataTable(_fromTransactionID, _fromComputerID, dtOrder)
        '***********************************************************************************

        xptMoveOrderFrom.TableModel.Rows.Clear()
        ' Rows with OrderStatusID 5 never appear, and neither do product set types -3, -1, -6, 14,
        ' 15 or 16.
        For i = 0 To dtOrder.Rows.Count - 1
            If dtOrder.Rows(i).Item("OrderStatusID") <> 5 Then
                Select Case dtOrder.Rows(i).Item("ProductSetType")
                    Case -3, -1, -6, 14, 15, 16
                        'Don't do any thing 

                    Case Else
                        ' A row with zero or negative amount is treated as having a return order,
                        ' so it shows in red and can't be moved.
                        If dtOrder.Rows(i).Item("Amount") > 0 Then
                            hasReturnOrder = False
                            If dtOrder.Rows(i).Item("ProductID") <> 0 Then
                                ' A return is matched by ProductID when the product has one;
                                ' otherwise it is matched by product name, escaped so that a quote
                                ' in the name doesn't break the filter expression.
                                If dtOrderForReturn.Select("ProductID = " & dtOrder.Rows(i).Item("ProductID")).Length > 0 Then
                                    hasReturnOrder = True
                                End If
                            Else
                                If dtOrderForReturn.Select("ProductName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(dtOrder.Rows(i).Item("ProductName")) & "'").Length > 0 Then
                                    hasReturnOrder = True
                                End If
                            End If
                        Else
                            hasReturnOrder = True
                        End If


                        ' A null comment is replaced by "" so that the CType to String further
                        ' down gets a string.
                        If IsDBNull(dtOrder.Rows(i).Item("Comment")) Then
                            dtOrder.Rows(i).Item("Comment") = ""
                        End If

                        orderName = clsVariable.clsManageOrder.GetDisplayProductNameFromOrderDataTable(dtOrder.Rows(i))
                        allChildProductID = ""
                        ' For product set types 6 and 7, collect the ProductIDs of every row whose
                        ' OrderLinkID equals this row's OrderID into a comma list.
                        Select Case dtOrder.Rows(i).Item("ProductSetType")
                            Case 7, 6
                                foundRows = dtOrder.Select("OrderLinkID = " & dtOrder.Rows(i).Item("OrderID"))
                                For j = 0 To foundRows.Length - 1
                                    allChildProductID = allChildProductID & foundRows(j).Item("ProductID") & ", "
                                Next
                                If allChildProductID <> "" Then
                                    ' Trims the trailing ", ": child IDs 12 and 15 build "12, 15,
                                    ' ", which becomes "12, 15".
                                    allChildProductID = Mid(allChildProductID, 1, Len(allChildProductID) - 2)
                                End If
                            Case Else

                        End Select
                        ' Both the current and the original amount start as the row's Amount, and
                        ' the status starts as Move_Default, meaning nothing has moved yet.
                        InsertOrderDataIntoTableListviewAndList(True, _
                                                                orderName, _
                                                                CType(dtOrder.Rows(i).Item("Amount"), Decimal), _
                                                                CType(dtOrder.Rows(i).Item("OrderID"), Integer), _
                                                                _fromTransactionID, _
                                                                _fromComputerID, _
                                                                CType(dtOrder.Rows(i).Item("PromotionPriceID"), Integer), _
                                                                CType(dtOrder.Rows(i).Item("OrderStatusID"), Integer), _
                                                                MoveOrder_Data.MoveStatus.Move_Default, _
                                                                CType(dtOrder.Rows(i).Item("Amount"), Decimal), _
                                                                CType(dtOrder.Rows(i).Item("ProductID"), Integer), _
                                                                CType(dtOrder.Rows(i).Item("ProductSetType"), Integer), _
                                                                 allChildProductID, _
                                                                hasReturnOrder, _
                                                                CType(dtOrder.Rows(i).Item("Price"), Decimal), _
                                                                CType(dtOrder.Rows(i).Item("Comment"), String))
                End Select
            End If
        Next i

        xptMoveOrderTo.TableModel.Rows.Clear()
        ' A target transaction ID of 0 or less leaves the target grid empty.
        If _ToTransactionID > 0 Then

            If _isForChangeProduct = False Then
                dtOrder = POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _ToTransactionID _
                                                                                    , _ToComputerID, "", FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSDisplayOrderAtEndOfList, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, FrontUtil.clsUtilData.POSLangIDForProductNameIn2dScreen, FrontUtil.clsUtilData.dtProductField)
                POSDBSQLFront.POSManageTransaction.GetOrderForReturn(clsVariable.POSDBUtil, clsVariable.POSConn, _ToTransactionID, _ToComputerID, FrontUtil.clsUtilData.POSComputerID, True, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, dtOrderForReturn)
                '******* Common Function for use in Manage Order and Map Table When query data *******
                clsVariable.clsManageOrder.SetSeatAndOrderGroupNameInOrderDataTable(_ToTransactionID, _ToComputerID, dtOrder)
                '***********************************************************************************
            Else
                ' In change-product mode the target starts with an empty table, so the loop below
                ' adds nothing and the user fills the target only by moving rows.
                dtOrder = New DataTable
                dtOrderForReturn = New DataTable
            End If

            ' Uses the same filtering, return check and child-ID collection as the source side,
            ' but for the target transaction's rows.
            For i = 0 To dtOrder.Rows.Count - 1
                If dtOrder.Rows(i).Item("OrderStatusID") <> 5 Then
                    Select Case dtOrder.Rows(i).Item("ProductSetType")
                        Case -3, -1, -6, 14, 15, 16
                            'Don't do any thing 
                        Case Else
                            If dtOrder.Rows(i).Item("Amount") > 0 Then

                                hasReturnOrder = False
                                ' Same matching as the source side, by ProductID when it is
                                ' nonzero and otherwise by name, but done by scanning the return
                                ' rows directly rather than with a filter expression.
                                For j = 0 To dtOrderForReturn.Rows.Count - 1
                                    If dtOrder.Rows(i).Item("ProductID") <> 0 Then
                                        If dtOrder.Rows(i).Item("ProductID") = dtOrderForReturn.Rows(j).Item("ProductID") Then
                                            hasReturnOrder = True
                                            Exit For
                                        End If
                                    Else
                                        If dtOrder.Rows(i).Item("ProductName") = dtOrderForReturn.Rows(j).Item("ProductName") Then
                                            hasReturnOrder = True
                                            Exit For
                                        End If
                                    End If
                                Next

                            Else
                                hasReturnOrder = True
                            End If

                            If IsDBNull(dtOrder.Rows(i).Item("Comment")) Then
                                dtOrder.Rows(i).Item("Comment") = ""
                            End If

                            allChildProductID = ""

                            Select Case dtOrder.Rows(i).Item("ProductSetType")

                                Case 7, 6
                                    foundRows = dtOrder.Select("OrderLinkID = " & dtOrder.Rows(i).Item("OrderID"))
                                    For j = 0 To foundRows.Length - 1
                                        allChildProductID = allChildProductID & foundRows(j).Item("ProductID") & ", "
                                    Next
                                    If allChildProductID <> "" Then
                                        allChildProductID = Mid(allChildProductID, 1, Len(allChildProductID) - 2)
                                    End If
                                Case Else

                            End Select

                            orderName = clsVariable.clsManageOrder.GetDisplayProductNameFromOrderDataTable(dtOrder.Rows(i))
                            InsertOrderDataIntoTableListviewAndList(False, _
                                                                    orderName, _
                                                                    CType(dtOrder.Rows(i).Item("Amount"), Decimal), _
                                                                    CType(dtOrder.Rows(i).Item("OrderID"), Integer), _
                                                                    _ToTransactionID, _
                                                                    _ToComputerID, _
                                                                    CType(dtOrder.Rows(i).Item("PromotionPriceID"), Integer), _
                                                                    CType(dtOrder.Rows(i).Item("OrderStatusID"), Integer), _
                                                                    MoveOrder_Data.MoveStatus.Move_Default, _
                                                                    CType(dtOrder.Rows(i).Item("Amount"), Decimal), _
                                                                    CType(dtOrder.Rows(i).Item("ProductID"), Integer), _
                                                                    CType(dtOrder.Rows(i).Item("ProductSetType"), Integer), _
                                                                         allChildProductID, _
                                                                    hasReturnOrder, _
                                                                    CType(dtOrder.Rows(i).Item("Price"), Decimal), _
                                                                    CType(dtOrder.Rows(i).Item("Comment"), String))

                    End Select
                End If
            Next i
        End If



    End Sub
#End Region

    ''' <summary>
    ''' Moves moveAmount of one row from one side to the other. It clamps the amount, merges into a
    ''' target row that has the same origin or adds a new one, sets move statuses for both sides,
    ''' then shrinks or removes the source row and renumbers. isFromTableListView tells which
    ''' physical grid is the source.
    ''' </summary>
    Private Sub MoveOrderBetweenTableListview(ByVal isFromTableListView As Boolean, ByVal xptMoveFrom As XPTable.Models.Table, ByVal moveFromList As List(Of MoveOrder_Data), _
       ByVal moveFromIndex As Integer, ByVal moveAmount As Decimal, ByVal xptMoveTo As XPTable.Models.Table, ByVal moveToList As List(Of MoveOrder_Data), _
       ByVal toTransID As Integer, ByVal toComID As Integer)

        Dim ptRowMoveFrom As XPTable.Models.Row
        Dim moveAmountAfterSubtract, moveAmountAfterAdd As Decimal
        Dim moveFromData As MoveOrder_Data
        Dim removeFromIndex As Integer = -1
        Dim j As Integer
        Dim moveStatus, moveStatus2 As MoveOrder_Data.MoveStatus
        Dim isMoveToOriginalTrans As Boolean
        Dim orderName As String

        ptRowMoveFrom = xptMoveFrom.TableModel.Rows(moveFromIndex)

        moveFromData = moveFromList(moveFromIndex)

        ' Asking for more than the row holds moves the whole row: with Amount 5 and a request of
        ' 7, moveAmount becomes 5 and nothing remains.
        moveAmountAfterSubtract = moveFromData.Amount - moveAmount
        If moveAmountAfterSubtract < 0 Then
            moveAmount = moveFromData.Amount
            moveAmountAfterSubtract = 0
        End If
        ' Starts as the moved quantity; if the target already holds a row from the same origin,
        ' that row's amount is added below. For example, moving 2 onto an existing 3 gives 5.
        moveAmountAfterAdd = moveAmount

        Dim moveOrderData As MoveOrder_Data
        For j = 0 To moveToList.Count - 1

            moveOrderData = moveToList.Item(j)

            ' A row is matched by its origin (transaction, computer and OrderID) rather than by
            ' name, so moving part of an order back merges with the row it came from.
            If moveFromData.FromTransactionID = moveOrderData.FromTransactionID And moveFromData.FromComputerID = moveOrderData.FromComputerID _
             And moveFromData.OrderID = moveOrderData.OrderID Then

                removeFromIndex = j
                moveAmountAfterAdd = moveAmountAfterAdd + moveOrderData.Amount
                Exit For
            End If
        Next

        ' True when the destination side is the transaction this order originally belongs to,
        ' which is the case when moving back.
        If moveFromData.FromTransactionID = toTransID And moveFromData.FromComputerID = toComID Then
            isMoveToOriginalTrans = True
        Else
            isMoveToOriginalTrans = False
        End If

        ' The status for the source row is needed only when some amount stays behind. A partial
        ' move away marks the source Move_UpdateAmount, and a partial move back marks it
        ' Move_NewOrder. When nothing remains, the row is removed and moveStatus goes unused.
        If moveAmountAfterSubtract > 0 Then 'มียอดเหลือในรายการสินค้าที่ไม่ถูกย้าย
            If isMoveToOriginalTrans = True Then  'Insert ก้อนสินค้าที่ลบเรียบร้อยแล้วกลับเข้าไปใน ผังได้เลย ไม่ต้อง Insert ใหม่ 
                moveStatus = MoveOrder_Data.MoveStatus.Move_NewOrder
            Else
                moveStatus = MoveOrder_Data.MoveStatus.Move_UpdateAmount  'Insert ใหม่เมื่อ Update แล้ว
            End If

        Else
        End If

        ' The status for the destination row: a partial move away makes it Move_NewOrder, and a
        ' partial move back makes it Move_UpdateAmount. A full move away makes it
        ' Move_MoveAllAmount, and a full move back restores Move_Default.
        If moveAmountAfterSubtract > 0 Then  'Update Status List สำหรับสินค้าที่ถูกย้าย
            If isMoveToOriginalTrans = True Then
                moveStatus2 = MoveOrder_Data.MoveStatus.Move_UpdateAmount  'สำหรับเอาไว้ Insert ที่ต้นฉบับ ในกรณีที่ใส่ยอดไว้ไม่เท่ากัน 
            Else
                'สำหรับ รายการใหม่
                moveStatus2 = MoveOrder_Data.MoveStatus.Move_NewOrder
            End If
        Else
            If isMoveToOriginalTrans = True Then
                moveStatus2 = MoveOrder_Data.MoveStatus.Move_Default  'Update Amount เพื่อที่จะไม่ Update Line ไม่ให้ เพราะไม่มีย้าย
            Else
                'Insert Line ลงไปเลย
                moveStatus2 = MoveOrder_Data.MoveStatus.Move_MoveAllAmount
            End If
        End If

        'Add Amount to Move To List Item (moveToList)
        If removeFromIndex <> -1 Then   'Add to exists move to order 
            ' Not isFromTableListView points at the destination side, so the update lands on the
            ' other grid.
            UpdateOrderDataInTableListviewAndList(Not isFromTableListView, removeFromIndex, moveAmountAfterAdd, CInt(moveStatus2))
        Else     'Add new move to order . OrderID จะเป็น Null เนื่องจากไม่มีใน List ขล่างของตัวใหม่ที่จะกับย้ายไป
            ' The display name is read from the source grid's name cell, which is cell 1 on the
            ' source grid and cell 2 on the target grid.
            If isFromTableListView = True Then
                orderName = ptRowMoveFrom.Cells(1).Text
            Else
                orderName = ptRowMoveFrom.Cells(2).Text
            End If

            ' The new destination row copies the origin's IDs, original amount, product and child
            ' data, and is always created with HasReturnOrder False.
            InsertOrderDataIntoTableListviewAndList(Not isFromTableListView _
                                                    , orderName _
                                                    , moveAmountAfterAdd _
                                                    , moveFromData.OrderID _
                                                    , moveFromData.FromTransactionID _
                                                    , moveFromData.FromComputerID _
                                                    , moveFromData.PromotionPriceID _
                                                    , moveFromData.OrderStatusID _
                                                    , moveStatus2 _
                                                    , moveFromData.OriginalAmount _
                                                    , moveFromData.ProductID _
                                                    , moveFromData.ProductSet _
                                                    , moveFromData.AllChildProductID _
                                                    , False, moveFromData.PricePerUnit, moveFromData.OrderComment)
        End If

        'Update Amount to Move From List Item (moveFromList)
        If moveAmountAfterSubtract = 0 Then
            ' A fully moved row is removed from both the grid and the list at the same index, so
            ' the two stay aligned.
            xptMoveFrom.TableModel.Rows.RemoveAt(moveFromIndex)
            moveFromList.RemoveAt(moveFromIndex)
        Else
            UpdateOrderDataInTableListviewAndList(isFromTableListView, moveFromIndex, moveAmountAfterSubtract, CInt(moveStatus))
        End If

        ' Removal and insertion leave gaps or repeats in the "n." numbering, so both grids are
        ' renumbered.
        RefreshOrderingInList()

    End Sub

    ''' <summary>
    ''' Rewrites the running numbers as 1., 2. and so on; it uses cell 0 on the source grid and cell
    ''' 1 on the target grid.
    ''' </summary>
    Private Sub RefreshOrderingInList()
        Dim ptRow As XPTable.Models.Row
        Dim i As Integer

        For i = 0 To xptMoveOrderFrom.TableModel.Rows.Count - 1
            ptRow = xptMoveOrderFrom.TableModel.Rows(i)
            ptRow.Cells(0).Text = (i + 1) & "."
        Next

        For i = 0 To xptMoveOrderTo.TableModel.Rows.Count - 1
            ptRow = xptMoveOrderTo.TableModel.Rows(i)
            ptRow.Cells(1).Text = (i + 1) & "."
        Next

    End Sub

    ''' <summary>
    ''' Moves every movable source row to the target in full; rows with a return order, or with
    ''' CanMoveOrder False, stay where they are.
    ''' </summary>
    Private Sub cmdMoveAllOrderTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdMoveAllOrderTo.Click

        If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            Dim noti As String = ""
            ' When the order-together feature is on, the whole list is checked once with -1 as the
            ' index; if the check fails, a message is shown and nothing moves.
            If MoveOrderModule.CheckValidCanOrderTogether_MoveOrder(clsVariable, moveOrderFromList, -1, moveOrderToList, noti) = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(noti, FrontUtil.POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        Dim moveOrderData As MoveOrder_Data
        Dim i As Short

        ' The bound is fixed at the start, while each full move removes a row, so the guard below
        ' ends the loop once i passes the shrinking count.
        For i = 0 To moveOrderFromList.Count - 1
            If i >= moveOrderFromList.Count Then
                Exit For
            End If
            moveOrderData = moveOrderFromList.Item(i)

            If moveOrderData.HasReturnOrder = False And moveOrderData.CanMoveOrder Then
                MoveOrderBetweenTableListview(True, xptMoveOrderFrom, moveOrderFromList, i, moveOrderData.Amount, xptMoveOrderTo, moveOrderToList, _ToTransactionID, _ToComputerID)
                ' A full move always removes row i, so stepping i back makes the next pass look at
                ' the row that shifted into this index.
                i = i - 1

            End If
        Next

    End Sub

    ''' <summary>
    ''' Column 3 is the source grid's move button; clicks in other columns do nothing.
    ''' </summary>
    Private Sub xptMoveOrderFrom_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptMoveOrderFrom.CellButtonClicked
        Select Case e.Column
            Case 3
                MoveOrderAmountTo(e.Cell.Row.Index)

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Moves part or all of one source row to the target, asking for a quantity only when needed.
    ''' Rows with an amount of 1, e-voucher products, and set types 6 or 7 whose flexible type is
    ''' AddComanche skip the dialog and move whole.
    ''' </summary>
    Private Sub MoveOrderAmountTo(ByVal moveFromIndex As Integer)
        Dim moveOrderData As MoveOrder_Data
        Dim moveOrderAmountForm As frmMoveOrderAmount
        Dim noti As String

        moveOrderData = moveOrderFromList.Item(moveFromIndex)
        ' Rows drawn in red are refused before any check or dialog.
        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub
        End If

        If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            noti = ""
            ' The order-together check here receives the single row's index, unlike the -1 used by
            ' the move-all button.
            If MoveOrderModule.CheckValidCanOrderTogether_MoveOrder(clsVariable, moveOrderFromList, moveFromIndex, moveOrderToList, noti) = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(noti, FrontUtil.POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        If moveOrderData.Amount = 1 Then
            MoveOneOrderTo(moveFromIndex)
            Exit Sub
        End If

        'If product is E-Voucher then move 1 product by 1 qty.
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            ' Checks the database for e-voucher status only when that feature is enabled; an
            ' e-voucher row moves its entire Amount through MoveOneOrderTo.
            Dim isEVoucherProduct As Boolean
            isEVoucherProduct = POSDBSQLFront.POSManageTransaction.IsEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, moveOrderData.ProductID)
            If isEVoucherProduct = True Then
                MoveOneOrderTo(moveFromIndex)
                Exit Sub
            End If
        End If


        Select Case moveOrderData.ProductSet
            Case 6, 7
                If clsVariable.clsManageOrder.GetFlexibleAddProductType(moveOrderData.ProductID) = POSManageOrderModule.POSManageOrderModule.FlexibleAddProductType.AddComanche Then
                    MoveOneOrderTo(moveFromIndex)
                    Exit Sub
                End If
        End Select

        ' The quantity dialog receives the source table name first and the target name second, and
        ' the row's amount as the maximum.
        moveOrderAmountForm = New frmMoveOrderAmount(clsVariable, moveOrderData.ProductName, txtMoveOrderFromTable.Text, txtMoveOrderToTable.Text, moveOrderData.Amount, _isForChangeProduct)
        moveOrderAmountForm.ShowDialog()
        ' A returned amount of 0 means no move; the dialog is disposed on both paths.
        If moveOrderAmountForm.MoveOrderAmount = 0 Then
            moveOrderAmountForm.Dispose()
            Exit Sub

        Else
            MoveOrderBetweenTableListview(True, xptMoveOrderFrom, moveOrderFromList, moveFromIndex, moveOrderAmountForm.MoveOrderAmount, xptMoveOrderTo, moveOrderToList, _ToTransactionID, _ToComputerID)
            moveOrderAmountForm.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Moves the row's entire Amount to the target, with no dialog, after the same red-row refusal
    ''' as the other handlers.
    ''' </summary>
    Private Sub MoveOneOrderTo(ByVal moveFromIndex As Integer)
        Dim moveOrderData As MoveOrder_Data

        moveOrderData = moveOrderFromList.Item(moveFromIndex)
        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub

        Else
            MoveOrderBetweenTableListview(True, xptMoveOrderFrom, moveOrderFromList, moveFromIndex, moveOrderData.Amount, xptMoveOrderTo, moveOrderToList, _ToTransactionID, _ToComputerID)
        End If
    End Sub

    ''' <summary>
    ''' Column 0 is the target grid's move button, because that grid puts its button first.
    ''' </summary>
    Private Sub xptMoveOrderTo_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptMoveOrderTo.CellButtonClicked
        Select Case e.Column
            Case 0
                MoveOrderAmountBack(e.Cell.Row.Index)
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Mirrors MoveOrderAmountTo in the other direction: the lists are swapped in the check and the
    ''' move, and the destination is the source transaction.
    ''' </summary>
    Private Sub MoveOrderAmountBack(ByVal moveToIndex As Integer)
        Dim moveOrderData As MoveOrder_Data
        Dim moveOrderAmountForm As frmMoveOrderAmount
        Dim noti As String

        moveOrderData = moveOrderToList.Item(moveToIndex)

        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub
        End If

        If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            noti = ""
            If MoveOrderModule.CheckValidCanOrderTogether_MoveOrder(clsVariable, moveOrderToList, moveToIndex, moveOrderFromList, noti) = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(noti, FrontUtil.POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        If moveOrderData.Amount = 1 Then
            MoveOneOrderBack(moveToIndex)
            Exit Sub
        End If
        'If product is E-Voucher then move 1 product by 1 qty.
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True Then
            Dim isEVoucherProduct As Boolean
            isEVoucherProduct = POSDBSQLFront.POSManageTransaction.IsEVoucherProduct(clsVariable.POSDBUtil, clsVariable.POSConn, moveOrderData.ProductID)
            If isEVoucherProduct = True Then
                MoveOneOrderBack(moveToIndex)
                Exit Sub
            End If
        End If


        Select Case moveOrderData.ProductSet
            Case 6, 7
                If clsVariable.clsManageOrder.GetFlexibleAddProductType(moveOrderData.ProductID) = POSManageOrderModule.POSManageOrderModule.FlexibleAddProductType.AddComanche Then
                    MoveOneOrderBack(moveToIndex)
                    Exit Sub
                End If
        End Select

        ' The table names are swapped here, so the dialog shows the move going from the target
        ' back to the source.
        moveOrderAmountForm = New frmMoveOrderAmount(clsVariable, moveOrderData.ProductName, txtMoveOrderToTable.Text, txtMoveOrderFromTable.Text, moveOrderData.Amount, _isForChangeProduct)
        moveOrderAmountForm.ShowDialog()

        If moveOrderAmountForm.MoveOrderAmount = 0 Then
            moveOrderAmountForm.Dispose()
            Exit Sub

        Else
            ' isFromTableListView False makes the target grid the source of this move; giving the
            ' source transaction's IDs as the destination lets MoveOrderBetweenTableListview
            ' recognize a move back to an order's own transaction.
            MoveOrderBetweenTableListview(False, xptMoveOrderTo, moveOrderToList, moveToIndex, moveOrderAmountForm.MoveOrderAmount, xptMoveOrderFrom, moveOrderFromList, _fromTransactionID, _fromComputerID)
            moveOrderAmountForm.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Moves the target row's entire Amount back to the source side without a dialog.
    ''' </summary>
    Private Sub MoveOneOrderBack(ByVal moveToIndex As Integer)
        Dim moveOrderData As MoveOrder_Data

        moveOrderData = moveOrderToList.Item(moveToIndex)

        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub
        Else

            MoveOrderBetweenTableListview(False, xptMoveOrderTo, moveOrderToList, moveToIndex, moveOrderData.Amount, xptMoveOrderFrom, moveOrderFromList, _fromTransactionID, _fromComputerID)

        End If


    End Sub


    ''' <summary>
    ''' Reverse of the move-all button: every movable target row goes back in full, with the same
    ''' shrinking-list loop and index step-back.
    ''' </summary>
    Private Sub cmdMoveOrderAllBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdMoveOrderAllBack.Click

        If FrontUtil.clsUtilData.POSCheckProductCanOrderTogetherFeature = True Then
            Dim noti As String = ""
            If MoveOrderModule.CheckValidCanOrderTogether_MoveOrder(clsVariable, moveOrderToList, -1, moveOrderFromList, noti) = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(noti, FrontUtil.POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        Dim moveOrderData As MoveOrder_Data
        Dim i As Short

        For i = 0 To moveOrderToList.Count - 1
            If i >= moveOrderToList.Count Then
                Exit For
            End If
            moveOrderData = moveOrderToList.Item(i)

            If moveOrderData.HasReturnOrder = False And moveOrderData.CanMoveOrder Then
                MoveOrderBetweenTableListview(False, xptMoveOrderTo, moveOrderToList, i, moveOrderData.Amount, xptMoveOrderFrom, moveOrderFromList, _fromTransactionID, _fromComputerID)
                i = i - 1
            End If

        Next

    End Sub

    ''' <summary>
    ''' Double-clicking a source row moves its whole amount straight to the target, with no quantity
    ''' dialog.
    ''' </summary>
    Private Sub xptMoveOrderFrom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptMoveOrderFrom.DoubleClick
        'Button work like space bar
        If xptMoveOrderFrom.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim selIndex As Integer
        Dim moveOrderData As MoveOrder_Data

        selIndex = xptMoveOrderFrom.SelectedItems(0).Index
        moveOrderData = moveOrderFromList.Item(selIndex)

        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub
        Else

            MoveOrderBetweenTableListview(True, xptMoveOrderFrom, moveOrderFromList, selIndex, moveOrderData.Amount, xptMoveOrderTo, moveOrderToList, _ToTransactionID, _ToComputerID)

        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a target row moves its whole amount straight back to the source.
    ''' </summary>
    Private Sub xptMoveOrderTo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptMoveOrderTo.DoubleClick
        'Button work like space bar
        If xptMoveOrderTo.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim selIndex As Integer
        Dim moveOrderData As MoveOrder_Data

        selIndex = xptMoveOrderTo.SelectedItems(0).Index
        moveOrderData = moveOrderToList.Item(selIndex)

        If moveOrderData.HasReturnOrder Or moveOrderData.CanMoveOrder = False Then
            Exit Sub
        Else

            MoveOrderBetweenTableListview(False, xptMoveOrderTo, moveOrderToList, selIndex, moveOrderData.Amount, xptMoveOrderFrom, moveOrderFromList, _fromTransactionID, _fromComputerID)

        End If

    End Sub

    ''' <summary>
    ''' Marks the result as cancelled, so nothing in the two lists is committed.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits the edited lists. It runs the reason and authorization check, then the product-set
    ''' check, reads the server time, and calls the move or the change-product routine. Any failure
    ''' shows the returned reason when there is one and leaves the form open.
    ''' </summary>
    Private Sub xcmdSubmitMoveOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmitMoveOrder.Click
        Dim isRequestSupervisor As Boolean
        Dim authorizeData As New Data_POSAuthorize
        Dim notiReason As String = ""
        Dim moveOrderDateTime As Date

        ' Fills authorizeData and isRequestSupervisor, which are passed on to the commit call
        ' below.
        If MoveOrderModule.GetReasonAndCheckValidMoveOrderToOtherTable(clsVariable, _ToTransactionID, _ToComputerID, _ToTableID, authorizeData, isRequestSupervisor, _isForChangeProduct, notiReason) = False Then
            If notiReason <> "" Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(notiReason, FrontUtil.POSLanguageFunction.GetLanguageText(2, 23, "ไม่สามารถดำเนินการได้"), MessageBoxIcon.Exclamation)
            End If
            Exit Sub
        End If

        notiReason = ""
        If MoveOrderModule.CheckValidProductSetForMoveOrderBetweenTransaction(clsVariable, moveOrderFromList, moveOrderToList, notiReason) = False Then
            If notiReason <> "" Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(notiReason, "!! Error !!", MessageBoxIcon.Exclamation)
            End If
            Exit Sub
        End If

        ' The timestamp comes from the server, not the local clock, and the same value is passed
        ' to either commit routine.
        moveOrderDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        If _isForChangeProduct = False Then
            ' A table move sends both lists along with each grid's current row count.
            If MoveOrderModule.MoveOrderBetweenTransaction(clsVariable, _fromTableID, _fromTransactionID, _fromComputerID, moveOrderFromList, xptMoveOrderFrom.TableModel.Rows.Count _
            , _ToTableID, _ToTransactionID, _ToComputerID, moveOrderToList, xptMoveOrderTo.TableModel.Rows.Count, _currentSaleDate, _moveOrderStaffID, moveOrderDateTime, authorizeData, isRequestSupervisor, _currentTableID, notiReason) = False Then
                If notiReason <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(notiReason, "!! Error !!", MessageBoxIcon.Exclamation)
                End If
                Exit Sub
            End If
        Else
            ' Change-product mode sends only the target list, which holds the products chosen for
            ' the change.
            If MoveOrderModule.ChangeProductFromCompleteTransaction(clsVariable, _fromTableID, _fromTransactionID, _fromComputerID, moveOrderToList _
            , _ToTableID, _ToTransactionID, _ToComputerID, _currentSaleDate, _moveOrderStaffID, moveOrderDateTime, authorizeData, notiReason) = False Then
                If notiReason <> "" Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(notiReason, "!! Error !!", MessageBoxIcon.Exclamation)
                End If
                Exit Sub
            End If
        End If

        ' Reached only after a successful commit, so the caller can treat ClickCancel False as
        ' "changes saved".
        _clickCancel = False
        Me.Close()
        Exit Sub

    End Sub

    Private Sub frmMoveOrderToOtherTable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults to cancelled before anything else, so closing the window without submitting
        ' reads as a cancel.
        _clickCancel = True
        ' Loads the data here rather than in the constructor, so both lists exist before any
        ' handler can run.
        InitialOrderInBothTableListviewAndList()
    End Sub

    ''' <summary>
    ''' Called from the constructor after the mode flag is set; the texts and visibility it sets
    ''' depend on that flag.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
        SetFormAppearance()
    End Sub

    ''' <summary>
    ''' Change-product mode hides the table names, the return-order legend and the print checkbox.
    ''' </summary>
    Private Sub SetFormAppearance()
        If _isForChangeProduct = True Then
            txtMoveOrderFromTable.Visible = False
            txtMoveOrderToTable.Visible = False
            lblReturnOrderNote.Visible = False
            lblForReturnOrder.Visible = False
            chkPrintChangeOrder.Visible = False
        End If
    End Sub

    Private Sub SetFontInControl()

    End Sub

    ''' <summary>
    ''' The title and both list captions depend on the mode, while the column and button captions
    ''' are the same in both modes.
    ''' </summary>
    Private Sub SetTextInControl()
        If _isForChangeProduct = True Then
            Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 27, "ทำการเปลี่ยนสินค้าจากใบเสร็จ")
            lblMoveOrderFrom.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 28, "รายการที่สามารถเปลี่ยนได้จากใบเสร็จ")
            lblMoveOrderTo.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 29, "รายการที่ต้องการเปลี่ยน")
        Else

            Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 9, "ย้ายรายการอาหารบางรายการ")
            lblMoveOrderFrom.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 10, "โต๊ะต้นทาง :")
            lblMoveOrderTo.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 11, "โต๊ะปลายทาง :")
        End If
        ' The header label copies the window title, so it has to come after the mode-specific
        ' title is set.
        lblHeader.Text = Me.Text
        lblReturnOrderNote.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 12, "สินค้าที่ไม่สามารถให้ย้ายรายการได้")
        cmdColMoveOrderTo.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 13, "ย้าย")
        cmdColMoveOrderFrom.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 13, "ย้าย")
        xcmdMoveOrderAllBack.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 14, "<< All")
        xcmdMoveAllOrderTo.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 15, "All >>")
        txtColMoveFromOrderName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 16, "รายการ")
        txtColMoveFromOrderAmount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 17, "จำนวน")
        txtColMoveToOrderName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 16, "รายการ")
        txtColMoveToOrderAmount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 17, "จำนวน")
        xcmdSubmitMoveOrder.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 18, "Ok")
        xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 19, "Cancel")
        chkPrintChangeOrder.Text = FrontUtil.POSLanguageFunction.GetLanguageText(2, 20, "พิมพ์รายการที่ย้าย")

    End Sub
End Class
