' Stand-in for the maker's POSManageOrderModule library: the order service of an open transaction
' (add, edit and delete order rows, comments, sale mode, seat and group, discounts, totals),
' rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace POSManageOrderModule

    ''' <summary>
    ''' Order service held by ClassGlobalVariable.clsManageOrder; built on the caller's CDBUtil and
    ''' open connection.
    ''' </summary>
    Public Class POSManageOrderModule

        ''' <summary>How a product may be added with a flexible amount or detail (MoveOrderModule,
        ''' frmMoveOrderToOtherTable). 0 is left for a product with no flexible add.</summary>
        Public Enum FlexibleAddProductType
            AddComanche = 1
            ExampleModifyForProduct = 2
        End Enum

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _isFromWebService As Boolean

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
            _dbUtil = dbUtil
            _conn = conn
            _isFromWebService = isFromWebService
        End Sub

#Region "Add order"

        Public Function AddNewProductProcess(ByVal splitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer,
                                             ByVal productSet As Integer, ByVal productID As Integer, ByVal productCode As String,
                                             ByVal productName As String, ByVal productName1 As String, ByVal vatType As Integer,
                                             ByVal amount As Decimal, ByVal durationTime As Integer, ByVal hasServiceCharge As Integer,
                                             ByVal printerID As String, ByVal isOutOfStock As Integer,
                                             ByVal productExpire As POSTypeClass.ProductEnableExpireForAdd_Data, ByVal isCheckProduct As Boolean,
                                             ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' Adds one not yet submitted order row (status 2) of the product at its main price for the sale mode on
            ' the sale date. splitNo names the split bill, which is transDetail itself, so it is not stored again.
            resultText = ""
            If isCheckProduct = True AndAlso isOutOfStock <> 0 Then
                resultText = "สินค้า " & productName & " หมด"
                Return False
            End If
            Dim dtPrice As DataTable = StubSql.Query(_conn, "Select ProductPrice From ProductPrice Where ProductID = @p0 AND SaleMode = @p1 AND MainPrice = 1 " & _
                                                     "AND FromDate <= @p2 AND ToDate >= @p2", productID, saleMode, FrontUtil.clsUtilData.POSCurrentDate.Date)
            If dtPrice.Rows.Count = 0 OrElse IsDBNull(dtPrice.Rows(0)("ProductPrice")) Then
                resultText = "ไม่พบราคาของสินค้า " & productName
                Return False
            End If
            Dim price As Decimal = CDec(dtPrice.Rows(0)("ProductPrice"))
            InsertNewOrder(productID, productSet, DBNull.Value, saleMode, amount, price, vatType, durationTime, hasServiceCharge, printerID, seatID, orderGroupNo, transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            Return True
        End Function

        Public Function AddOtherProductInTransaction(ByVal splitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer,
                                                     ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' An item not in the product list: the staff enter its name, price and amount in frmAddOtherProduct. It is
            ' stored with ProductID 0 and the name in OtherFoodName. Cancelling adds nothing and returns False.
            resultText = ""
            Using dlg As New frmAddOtherProduct()
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                InsertNewOrder(0, 0, dlg.OtherProductName, saleMode, dlg.Amount, dlg.Price, 0, 0, 0, "", seatID, orderGroupNo, transDetail)
            End Using
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            Return True
        End Function

        ''' <summary>Writes one new order row (status 2, not yet submitted) and marks the transaction as having orders.</summary>
        Private Sub InsertNewOrder(ByVal productID As Integer, ByVal productSet As Integer, ByVal otherFoodName As Object, ByVal saleMode As Integer,
                                   ByVal amount As Decimal, ByVal price As Decimal, ByVal vatType As Integer, ByVal durationTime As Integer,
                                   ByVal hasServiceCharge As Integer, ByVal printerID As String, ByVal seatID As Integer, ByVal orderGroupNo As Integer,
                                   ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            Dim newID As Integer = CInt(StubSql.Query(_conn, "Select IfNull(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                      transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductSetType, OrderStatusID, SaleMode, " & _
                            "Amount, Price, RetailPrice, Comment, OtherFoodName, VATType, DurationTime, HasServiceCharge, PrinterID, SeatID, OrderGroupNo, " & _
                            "OrderStaffID, OrderComputerID, OrderTableID) Values(@p0, @p1, @p2, @p3, @p4, 2, @p5, @p6, @p7, @p7, '', @p8, @p9, @p10, @p11, @p12, " & _
                            "@p13, @p14, @p15, @p16, @p17)", newID, transDetail.TransactionID, transDetail.ComputerID, productID, productSet, saleMode, _
                            amount, price, otherFoodName, vatType, durationTime, hasServiceCharge, printerID, seatID, orderGroupNo, _
                            FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID, transDetail.TableID)
            StubSql.Execute(_conn, "Update OrderTransactionFront Set HasOrder = 1 Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
            transDetail.HasOrder = True
        End Sub

        ''' <summary>
        ''' The dialog of AddOtherProductInTransaction: txtProductName, txtPrice, txtAmount, btnOK, btnCancel. OK closes it
        ''' only with a name, a price of 0 or more and an amount above 0; lblError says what is missing.
        ''' </summary>
        Friend Class frmAddOtherProduct
            Inherits Form

            Friend txtProductName As New TextBox()
            Friend txtPrice As New TextBox()
            Friend txtAmount As New TextBox()
            Friend lblError As New Label()
            Friend WithEvents btnOK As New Button()
            Friend btnCancel As New Button()
            Public OtherProductName As String = ""
            Public Price As Decimal
            Public Amount As Decimal

            Public Sub New()
                Me.Name = "frmAddOtherProduct"
                Me.Text = "เพิ่มสินค้าอื่นๆ"
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Me.StartPosition = FormStartPosition.CenterScreen
                Me.ShowInTaskbar = False
                Me.ClientSize = New Size(380, 220)
                AddRow("ชื่อสินค้า", "txtProductName", txtProductName, 16)
                AddRow("ราคา", "txtPrice", txtPrice, 56)
                AddRow("จำนวน", "txtAmount", txtAmount, 96)
                txtAmount.Text = "1"
                lblError.Name = "lblError"
                lblError.Location = New Point(16, 132)
                lblError.Size = New Size(348, 24)
                lblError.ForeColor = Color.Red
                Me.Controls.Add(lblError)
                btnOK.Name = "btnOK" : btnOK.Text = "OK" : btnOK.Location = New Point(90, 168) : btnOK.Size = New Size(90, 36)
                btnCancel.Name = "btnCancel" : btnCancel.Text = "Cancel" : btnCancel.Location = New Point(200, 168) : btnCancel.Size = New Size(90, 36)
                btnCancel.DialogResult = DialogResult.Cancel
                Me.Controls.Add(btnOK)
                Me.Controls.Add(btnCancel)
                Me.AcceptButton = btnOK
                Me.CancelButton = btnCancel
            End Sub

            Private Sub AddRow(ByVal caption As String, ByVal boxName As String, ByVal box As TextBox, ByVal top As Integer)
                Dim lbl As New Label()
                lbl.Text = caption
                lbl.Location = New Point(16, top + 3)
                lbl.Size = New Size(100, 24)
                box.Name = boxName
                box.Location = New Point(120, top)
                box.Size = New Size(240, 24)
                Me.Controls.Add(lbl)
                Me.Controls.Add(box)
            End Sub

            Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
                If txtProductName.Text.Trim() = "" Then
                    lblError.Text = "กรุณาใส่ชื่อสินค้า"
                ElseIf Not Decimal.TryParse(txtPrice.Text, Price) OrElse Price < 0 Then
                    lblError.Text = "ราคาไม่ถูกต้อง"
                ElseIf Not Decimal.TryParse(txtAmount.Text, Amount) OrElse Amount <= 0 Then
                    lblError.Text = "จำนวนไม่ถูกต้อง"
                Else
                    OtherProductName = txtProductName.Text.Trim()
                    Me.DialogResult = DialogResult.OK
                End If
            End Sub
        End Class

        Public Function GARLARIA_AddInvoiceOrder(ByVal productID As Integer, ByVal productCode As String, ByVal productName As String,
                                                 ByVal productName1 As String, ByVal vatType As Integer, ByVal amount As Decimal,
                                                 ByVal price As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                 ByRef resultText As String) As Boolean
            ' One line of the invoice or privilege at the given amount and price, named productName on the bill.
            InsertNewOrder(productID, 0, productName, transDetail.SaleMode, amount, price, vatType, 0, 0, "", 0, 0, transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function Deposit_AddDepositProductOrder(ByVal amount As Decimal, ByVal depositPrice As Decimal,
                                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The deposit bill's line for what is paid now (product DepositProductID at depositPrice), sold in place of the goods.
            InsertNewOrder(FrontUtil.clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID, 0, DBNull.Value, transDetail.SaleMode, amount, depositPrice, 0, 0, 0, "", 0, 0, transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function Deposit_AddOrUpdateDepositToProductOrder(ByVal orderID As Integer, ByVal amount As Decimal, ByVal depositPrice As Decimal,
                                                                 ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The pickup bill's credit line for the deposit paid (product DepositToProductID, price -depositPrice): added when orderID is 0, else rewritten.
            If orderID = 0 Then
                StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, SaleMode, Amount, Price, RetailPrice, " & _
                                "OrderStaffID, OrderComputerID) Select Coalesce(Max(OrderDetailID), 0) + 1, @p0, @p1, @p2, 1, @p3, @p4, -@p5, -@p5, @p6, @p7 " & _
                                "From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID, _
                                FrontUtil.clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID, transDetail.SaleMode, amount, depositPrice, _
                                FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID)
            Else
                StubSql.Execute(_conn, "Update OrderDetailFront Set OrderStatusID = 1, Amount = @p3, Price = -@p4, RetailPrice = -@p4 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                transDetail.TransactionID, transDetail.ComputerID, orderID, amount, depositPrice)
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function CloneOrderFromOtherTransaction(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal isBackSale As Boolean,
                                                       ByVal staffID As Integer, ByVal currentDateTime As String,
                                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The lines of the closed bill (OrderDetail) that are neither void nor cancelled become the open bill's lines under
            ' their numbers, already sent (the kitchen made them) at currentDateTime by staffID; a back sale takes the bill's sale date.
            Dim dt As DataTable = StubSql.Query(_conn, "Select * From OrderDetail Where TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID Not In (3, 4) " & _
                                                "Order By OrderDetailID", fromTransactionID, fromComputerID)
            For Each row As DataRow In dt.Rows
                row("TransactionID") = transDetail.TransactionID
                row("ComputerID") = transDetail.ComputerID
                row("OrderTableID") = transDetail.TableID
                row("OrderStatusID") = POSTypeClass.OrderStatus.SendToKitchen
                row("SubmitOrderDateTime") = CDate(StubSql.FromSqlLiteral(currentDateTime))
                row("OrderStaffID") = staffID
                row("OrderComputerID") = FrontUtil.clsUtilData.POSComputerID
                row("LastTransactionID") = fromTransactionID
                row("LastComputerID") = fromComputerID
                InsertOrderRow(row)
            Next
            If isBackSale Then
                StubSql.Execute(_conn, "Update OrderTransactionFront Set SaleDate = (Select SaleDate From OrderTransaction Where TransactionID = @p2 AND ComputerID = @p3) " & _
                                "Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID, fromTransactionID, fromComputerID)
                transDetail.SaleDate = POSDBSQLFront.POSManageTransaction.GetTransactionSaleDate(_dbUtil, _conn, transDetail.TransactionID, transDetail.ComputerID)
            End If
            UpdateHasOrder(transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function CopyOrderToNewOrderDetailFront(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal orderID As Integer,
                                                       ByVal fromTableID As Integer, ByVal toTransactionID As Integer, ByVal toComputerID As Integer,
                                                       ByVal toTableID As Integer, ByVal productID As Integer, ByVal productSet As Integer,
                                                       ByVal amount As Decimal, ByVal staffID As Integer, ByVal computerID As Integer,
                                                       ByVal moveDateTime As Date, ByVal saleDate As Date, ByVal functionID As Integer,
                                                       ByVal reasonText As String, ByVal isForSplitTransaction As Boolean,
                                                       ByVal fromSplitName As String, ByVal toSplitName As String,
                                                       ByRef newOrderIDList As String, ByRef resultText As String) As Boolean
            ' The part of a line moved to another bill: a copy of the line with the moved amount as the target's next line,
            ' remembering the bill it came from (LastTransactionID), and the move in HistoryOfMoveOrderDetail.
            Dim dt As DataTable = StubSql.Query(_conn, "Select * From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                fromTransactionID, fromComputerID, orderID)
            ' A closed bill's line (a change of product from a receipt) is in the real table.
            If dt.Rows.Count = 0 Then dt = StubSql.Query(_conn, "Select * From OrderDetail Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                         fromTransactionID, fromComputerID, orderID)
            If dt.Rows.Count = 0 Then
                resultText = "This order is not found."
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            Dim newID As Integer = NewOrderDetailID(toTransactionID, toComputerID)
            Dim fromAmount As Decimal = CDec(row("Amount"))
            row("OrderDetailID") = newID
            row("TransactionID") = toTransactionID
            row("ComputerID") = toComputerID
            row("Amount") = amount
            row("OrderTableID") = toTableID
            row("LastTransactionID") = fromTransactionID
            row("LastComputerID") = fromComputerID
            InsertOrderRow(row)
            ' A flexible set takes its chosen items along: each the target's next line at amount x its amount per set, linked to the new set line.
            If productSet = 6 OrElse productSet = 7 Then
                For Each link As DataRow In StubSql.Query(_conn, "Select * From OrderProductSetLinkDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderLinkID = @p2", _
                                                          fromTransactionID, fromComputerID, orderID).Rows
                    Dim item As DataRow = StubSql.Query(_conn, "Select * From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                        fromTransactionID, fromComputerID, link("OrderDetailID")).Rows(0)
                    item("OrderDetailID") = NewOrderDetailID(toTransactionID, toComputerID)
                    item("TransactionID") = toTransactionID
                    item("ComputerID") = toComputerID
                    item("Amount") = amount * CDec(link("AmountInFlexiblePerUnit"))
                    item("OrderTableID") = toTableID
                    item("LastTransactionID") = fromTransactionID
                    item("LastComputerID") = fromComputerID
                    InsertOrderRow(item)
                    link("OrderDetailID") = item("OrderDetailID")
                    link("TransactionID") = toTransactionID
                    link("ComputerID") = toComputerID
                    link("OrderLinkID") = newID
                    StubSql.Execute(_conn, "Insert Into OrderProductSetLinkDetailFront(" & String.Join(", ", link.Table.Columns.Cast(Of DataColumn)().Select(Function(c) "`" & c.ColumnName & "`")) & _
                                    ") Values(" & String.Join(", ", Enumerable.Range(0, link.Table.Columns.Count).Select(Function(i) "@p" & i)) & ")", link.ItemArray)
                Next
            End If
            POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(_dbUtil, _conn, FrontUtil.clsUtilData.dtHistoryOfMoveOrderDetailField, fromTransactionID, fromComputerID, _
                orderID, fromTableID, productID, row("OtherFoodName").ToString(), fromAmount, CDec(row("Price")), toTransactionID, toComputerID, newID, toTableID, 0D, amount, _
                staffID, computerID, If(IsDBNull(row("SubmitOrderDateTime")), Date.MinValue, CDate(row("SubmitOrderDateTime"))), moveDateTime, functionID, reasonText)
            newOrderIDList = newID.ToString()
            resultText = ""
            Return True
        End Function

#End Region

#Region "Edit and delete order"

        Public Function EditOrderDetail(ByVal editOrderID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The order's detail (its VAT type) is edited in frmEditOrderDetail; cancelling changes nothing and returns False.
            resultText = ""
            Dim order As DataRow = GetEditableOrder(editOrderID, transDetail, resultText)
            If order Is Nothing Then Return False
            Using dlg As New frmEditOrderDetail(OrderName(order), CInt(order("VATType")))
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                StubSql.Execute(_conn, "Update OrderDetailFront Set VATType = @p0 Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p3", _
                                CInt(dlg.nudVATType.Value), transDetail.TransactionID, transDetail.ComputerID, editOrderID)
            End Using
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            Return True
        End Function

        Public Function EditOrderAmount(ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' Sets the amount of an order of this transaction; the amount must be above 0 (taking an order off is a delete).
            resultText = ""
            If GetEditableOrder(editOrderID, transDetail, resultText) Is Nothing Then Return False
            If editAmount <= 0 Then
                resultText = "จำนวนสินค้าต้องมากกว่า 0"
                Return False
            End If
            StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = @p0 Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p3", _
                            editAmount, transDetail.TransactionID, transDetail.ComputerID, editOrderID)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            Return True
        End Function

        Public Function EditAmountOrDetailOfFlexibleProduct(ByVal editOrderID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' A flexible set (ProductSetType 6 or 7) is edited in frmEditFlexibleProduct: the set's amount and each chosen
            ' item's amount per set (OrderProductSetLinkDetailFront.AmountInFlexiblePerUnit, OrderLinkID = the set's order).
            ' Each item's order amount becomes set amount x amount per set. Cancelling changes nothing and returns False.
            resultText = ""
            Dim order As DataRow = GetEditableOrder(editOrderID, transDetail, resultText)
            If order Is Nothing Then Return False
            If CInt(order("ProductSetType")) <> 6 AndAlso CInt(order("ProductSetType")) <> 7 Then
                resultText = "รายการที่เลือกไม่ใช่สินค้าแบบ Flexible"
                Return False
            End If
            Dim dtItem As DataTable = StubSql.Query(_conn, "Select l.OrderDetailID, l.AmountInFlexiblePerUnit, IfNull(p.ProductName, od.OtherFoodName) As ProductName " & _
                                                    "From OrderProductSetLinkDetailFront l Join OrderDetailFront od On od.TransactionID = l.TransactionID " & _
                                                    "AND od.ComputerID = l.ComputerID AND od.OrderDetailID = l.OrderDetailID Left Join Products p On p.ProductID = od.ProductID " & _
                                                    "Where l.TransactionID = @p0 AND l.ComputerID = @p1 AND l.OrderLinkID = @p2 Order By l.OrderDetailID", _
                                                    transDetail.TransactionID, transDetail.ComputerID, editOrderID)
            Using dlg As New frmEditFlexibleProduct(OrderName(order), CDec(order("Amount")), dtItem)
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = @p0 Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p3", _
                                dlg.SetAmount, transDetail.TransactionID, transDetail.ComputerID, editOrderID)
                For Each item As DataRow In dtItem.Rows
                    Dim itemID As Integer = CInt(item("OrderDetailID"))
                    Dim perUnit As Decimal = dlg.AmountPerSet(itemID)
                    StubSql.Execute(_conn, "Update OrderProductSetLinkDetailFront Set AmountInFlexiblePerUnit = @p0 Where TransactionID = @p1 AND ComputerID = @p2 " & _
                                    "AND OrderLinkID = @p3 AND OrderDetailID = @p4", perUnit, transDetail.TransactionID, transDetail.ComputerID, editOrderID, itemID)
                    StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = @p0 Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p3", _
                                    dlg.SetAmount * perUnit, transDetail.TransactionID, transDetail.ComputerID, itemID)
                Next
            End Using
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            Return True
        End Function

        ''' <summary>The order row of this transaction that may be edited (not void or cancelled); Nothing with resultText otherwise.</summary>
        Private Function GetEditableOrder(ByVal orderID As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As DataRow
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.*, p.ProductName From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderDetailID = @p2 AND od.OrderStatusID Not In (@p3, @p4)", _
                                                transDetail.TransactionID, transDetail.ComputerID, orderID,
                                                CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            If dt.Rows.Count = 0 Then
                resultText = "ไม่พบรายการที่ต้องการแก้ไข"
                Return Nothing
            End If
            Return dt.Rows(0)
        End Function

        Private Shared Function OrderName(ByVal order As DataRow) As String
            If IsDBNull(order("ProductName")) Then Return order("OtherFoodName").ToString()
            Return order("ProductName").ToString()
        End Function

        ''' <summary>The dialog of EditOrderDetail: lblProductName, nudVATType, btnOK, btnCancel.</summary>
        Friend Class frmEditOrderDetail
            Inherits Form

            Friend nudVATType As New NumericUpDown()
            Friend btnOK As New Button()
            Friend btnCancel As New Button()

            Public Sub New(ByVal productName As String, ByVal vatType As Integer)
                Me.Name = "frmEditOrderDetail"
                Me.Text = "แก้ไขรายการ"
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Me.StartPosition = FormStartPosition.CenterScreen
                Me.ShowInTaskbar = False
                Me.ClientSize = New Size(340, 150)
                Dim lblProductName As New Label()
                lblProductName.Name = "lblProductName" : lblProductName.Text = productName
                lblProductName.Location = New Point(16, 16) : lblProductName.Size = New Size(308, 24)
                Dim lblVAT As New Label()
                lblVAT.Text = "ประเภท VAT" : lblVAT.Location = New Point(16, 56) : lblVAT.Size = New Size(110, 24)
                nudVATType.Name = "nudVATType" : nudVATType.Location = New Point(130, 54) : nudVATType.Size = New Size(80, 24)
                nudVATType.Minimum = 0 : nudVATType.Maximum = 99 : nudVATType.Value = vatType
                btnOK.Name = "btnOK" : btnOK.Text = "OK" : btnOK.DialogResult = DialogResult.OK
                btnOK.Location = New Point(70, 100) : btnOK.Size = New Size(90, 36)
                btnCancel.Name = "btnCancel" : btnCancel.Text = "Cancel" : btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.Location = New Point(180, 100) : btnCancel.Size = New Size(90, 36)
                Me.Controls.AddRange(New Control() {lblProductName, lblVAT, nudVATType, btnOK, btnCancel})
                Me.AcceptButton = btnOK
                Me.CancelButton = btnCancel
            End Sub
        End Class

        ''' <summary>
        ''' The dialog of EditAmountOrDetailOfFlexibleProduct: txtSetAmount, one txtItem{OrderDetailID} per chosen item
        ''' (its amount per set), lblError, btnOK, btnCancel. OK closes it only with amounts above 0.
        ''' </summary>
        Friend Class frmEditFlexibleProduct
            Inherits Form

            Friend txtSetAmount As New TextBox()
            Friend lblError As New Label()
            Friend WithEvents btnOK As New Button()
            Friend btnCancel As New Button()
            Private ReadOnly _itemBoxes As New Dictionary(Of Integer, TextBox)
            Public SetAmount As Decimal
            Public ReadOnly AmountPerSet As New Dictionary(Of Integer, Decimal)

            Public Sub New(ByVal productName As String, ByVal setAmount As Decimal, ByVal dtItem As DataTable)
                Me.Name = "frmEditFlexibleProduct"
                Me.Text = productName
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Me.StartPosition = FormStartPosition.CenterScreen
                Me.ShowInTaskbar = False
                Dim top As Integer = 16
                AddBox("จำนวนชุด", "txtSetAmount", txtSetAmount, setAmount, top)
                For Each item As DataRow In dtItem.Rows
                    top += 36
                    Dim box As New TextBox()
                    AddBox(item("ProductName").ToString(), "txtItem" & CInt(item("OrderDetailID")), box, CDec(item("AmountInFlexiblePerUnit")), top)
                    _itemBoxes.Add(CInt(item("OrderDetailID")), box)
                Next
                lblError.Name = "lblError" : lblError.ForeColor = Color.Red
                lblError.Location = New Point(16, top + 36) : lblError.Size = New Size(348, 24)
                btnOK.Name = "btnOK" : btnOK.Text = "OK" : btnOK.Location = New Point(90, top + 68) : btnOK.Size = New Size(90, 36)
                btnCancel.Name = "btnCancel" : btnCancel.Text = "Cancel" : btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.Location = New Point(200, top + 68) : btnCancel.Size = New Size(90, 36)
                Me.Controls.AddRange(New Control() {lblError, btnOK, btnCancel})
                Me.ClientSize = New Size(380, top + 120)
                Me.AcceptButton = btnOK
                Me.CancelButton = btnCancel
            End Sub

            Private Sub AddBox(ByVal caption As String, ByVal boxName As String, ByVal box As TextBox, ByVal value As Decimal, ByVal top As Integer)
                Dim lbl As New Label()
                lbl.Text = caption : lbl.Location = New Point(16, top + 3) : lbl.Size = New Size(200, 24)
                box.Name = boxName : box.Text = value.ToString("0.####") : box.Location = New Point(220, top) : box.Size = New Size(140, 24)
                Me.Controls.Add(lbl)
                Me.Controls.Add(box)
            End Sub

            Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
                If Not Decimal.TryParse(txtSetAmount.Text, SetAmount) OrElse SetAmount <= 0 Then
                    lblError.Text = "จำนวนชุดไม่ถูกต้อง"
                    Return
                End If
                AmountPerSet.Clear()
                For Each pair As KeyValuePair(Of Integer, TextBox) In _itemBoxes
                    Dim perSet As Decimal
                    If Not Decimal.TryParse(pair.Value.Text, perSet) OrElse perSet <= 0 Then
                        lblError.Text = "จำนวนไม่ถูกต้อง"
                        Return
                    End If
                    AmountPerSet.Add(pair.Key, perSet)
                Next
                Me.DialogResult = DialogResult.OK
            End Sub
        End Class

        Public Function GetFlexibleAddProductType(ByVal productID As Integer) As FlexibleAddProductType
            ' How the flexible set is added (Products.FlexibleAddProductType); 0 for a product with no flexible add.
            Dim dt As DataTable = StubSql.Query(_conn, "Select IfNull(FlexibleAddProductType, 0) From Products Where ProductID = @p0", productID)
            Return CType(If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)(0))), FlexibleAddProductType)
        End Function

        Public Function UpdateAmountOfFlexibleProductWhenMoveOrder(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer,
                                                                   ByVal orderDetail As POSTypeClass.Data_OrderDetail, ByVal fromTableID As Integer,
                                                                   ByVal saleDate As Date, ByVal moveAmount As Decimal, ByVal staffID As Integer,
                                                                   ByRef resultText As String) As Boolean
            ' The part of a flexible set left on its bill: the set line gets moveAmount (the amount that stays, as the other set
            ' types get it in UpdateAmountInOrderDetail) and each chosen item moveAmount x its amount per set.
            StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                            fromTransactionID, fromComputerID, orderDetail.iOrderID, moveAmount)
            For Each link As DataRow In StubSql.Query(_conn, "Select OrderDetailID, AmountInFlexiblePerUnit From OrderProductSetLinkDetailFront " & _
                                                      "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderLinkID = @p2", fromTransactionID, fromComputerID, orderDetail.iOrderID).Rows
                StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                fromTransactionID, fromComputerID, link("OrderDetailID"), moveAmount * CDec(link("AmountInFlexiblePerUnit")))
            Next
            resultText = ""
            Return True
        End Function

        Public Function DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                 ByVal authorizeStaffID As Integer, ByVal deleteReason As POSTypeClass.Data_POSAuthorize,
                                                 ByRef resultID As Integer, ByRef resultText As String) As Boolean
            ' Orders not yet sent to the kitchen are removed with their comments; sent or billed
            ' ones stay on the bill as void under the authorizing staff (see RemoveOrVoidOrder).
            Dim saleDate As Date
            Dim orders As DataTable = LoadOrdersOfBill(deleteOrderID, True, transDetail, saleDate, resultText)
            If orders Is Nothing Then
                resultID = 99
                Return False
            End If
            For Each row As DataRow In orders.Rows
                RemoveOrVoidOrder(row, authorizeStaffID, deleteReason)
            Next
            UpdateHasOrder(transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultID = 0
            resultText = ""
            Return True
        End Function

        Public Function DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteAmount As Decimal,
                                                           ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                           ByVal authorizeStaffID As Integer, ByVal deleteReason As POSTypeClass.Data_POSAuthorize,
                                                           ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Dim saleDate As Date
            Dim orders As DataTable = LoadOrdersOfBill(New Integer() {deleteOrderID}, True, transDetail, saleDate, resultText)
            If orders Is Nothing Then
                resultID = 99
                Return False
            End If
            Dim row As DataRow = orders.Rows(0)
            Dim orderAmount As Decimal = CDec(row("Amount"))
            If deleteAmount <= 0 OrElse deleteAmount > orderAmount Then
                resultText = "The amount to delete must be more than 0 and not more than the ordered amount (" & orderAmount.ToString("0.##") & ")."
                resultID = 99
                Return False
            End If
            If deleteAmount = orderAmount Then
                RemoveOrVoidOrder(row, authorizeStaffID, deleteReason)
            Else
                ' Part of the order: the row keeps the rest. Once sent to the kitchen the deleted
                ' part stays on the bill as a new void row with the same data.
                StubSql.Execute(_conn, "Update OrderDetailFront Set Amount = Amount - @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                transDetail.TransactionID, transDetail.ComputerID, deleteOrderID, deleteAmount)
                If CInt(row("OrderStatusID")) <> NotSubmittedOrderStatus Then
                    Dim voidRow As DataRow = row.Table.NewRow()
                    voidRow.ItemArray = row.ItemArray
                    voidRow("OrderDetailID") = NewOrderDetailID(transDetail.TransactionID, transDetail.ComputerID)
                    voidRow("Amount") = deleteAmount
                    voidRow("OrderStatusID") = POSTypeClass.OrderStatus.Void
                    voidRow("VoidStaffID") = authorizeStaffID
                    InsertOrderRow(voidRow)
                    PrintVoidOrderToKitchen(row, deleteAmount, authorizeStaffID, deleteReason)
                End If
            End If
            UpdateHasOrder(transDetail)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultID = 0
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Deletes every order of a bill not yet saved (with their comments). isClearTransaction
        ''' also deletes the transaction itself and leaves its tables, which are open again when no
        ''' other bill is on them.
        ''' </summary>
        Public Function DeleteAllFastFoodAndRetailOrder(ByVal isClearTransaction As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                        ByRef resultText As String) As Boolean
            Dim saleDate As Date
            If LoadOrdersOfBill(New Integer() {}, False, transDetail, saleDate, resultText) Is Nothing Then Return False
            Dim key As Object() = {transDetail.TransactionID, transDetail.ComputerID}
            StubSql.Execute(_conn, "Delete From OrderCommentLinkFront Where TransactionID = @p0 AND ComputerID = @p1", key)
            StubSql.Execute(_conn, "Delete From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", key)
            If isClearTransaction Then
                Dim tables As DataTable = StubSql.Query(_conn, "Select Distinct TableNo From TableNoForOrder Where TransactionID = @p0 AND ComputerID = @p1", key)
                StubSql.Execute(_conn, "Delete From TableNoForOrder Where TransactionID = @p0 AND ComputerID = @p1", key)
                StubSql.Execute(_conn, "Delete From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", key)
                For Each row As DataRow In tables.Rows
                    StubSql.Execute(_conn, "Update TableNo Set Status = 0, CurrentAccessComputer = 0, CurrentTransName = NULL Where TableID = @p0 " & _
                                    "AND Not Exists(Select 1 From TableNoForOrder Where TableNo = @p0)", row("TableNo"))
                Next
            Else
                UpdateHasOrder(transDetail)
            End If
            transDetail.OrderList = New List(Of POSTypeClass.Data_OrderDetail)()
            transDetail.TransactionSummary = New POSTypeClass.Data_TransactionSummary()
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Takes every live order off the bill under deleteStaffID, keeping the transaction (its
        ''' callers close, transfer or pay it next): isVoidOrder voids them all; otherwise orders not
        ''' yet sent to the kitchen are removed and the others voided. isClearTransaction also marks
        ''' the bill as having no order. The caller's transDetail is not changed.
        ''' </summary>
        Public Function DeleteAllFastFoodAndRetailOrder(ByVal isClearTransaction As Boolean, ByVal isVoidOrder As Boolean, ByVal deleteStaffID As Integer,
                                                        ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Dim saleDate As Date
            If LoadOrdersOfBill(New Integer() {}, False, transDetail, saleDate, resultText) Is Nothing Then Return False
            Dim orders As DataTable = StubSql.Query(_conn, "Select * From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                                    "AND OrderStatusID Not In (@p2, @p3) Order By OrderDetailID", transDetail.TransactionID, transDetail.ComputerID, _
                                                    CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            For Each row As DataRow In orders.Rows
                If isVoidOrder AndAlso CInt(row("OrderStatusID")) = NotSubmittedOrderStatus Then
                    StubSql.Execute(_conn, "Update OrderDetailFront Set OrderStatusID = @p3, VoidStaffID = @p4 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                    row("TransactionID"), row("ComputerID"), row("OrderDetailID"), CInt(POSTypeClass.OrderStatus.Void), deleteStaffID)
                Else
                    RemoveOrVoidOrder(row, deleteStaffID, New POSTypeClass.Data_POSAuthorize())
                End If
            Next
            If isClearTransaction Then
                StubSql.Execute(_conn, "Update OrderTransactionFront Set HasOrder = 0 Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
            End If
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Lets the staff choose a sent line of the bill and the amount to give back (frmReturnProduct),
        ''' then writes the return as a new line of the same product with the negative amount, linked
        ''' to the line it returns (OrderReturnProductLinkTemp) and not yet sent, so the next submit
        ''' tells the kitchen; then reloads the bill. Only sent lines (status 1 or 5) of ordinary
        ''' products, less what was returned of them already, can be returned.
        ''' </summary>
        Public Function ReturnProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal authorizeStaffID As Integer, ByRef resultText As String) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, " & _
                                                "od.Amount + Coalesce((Select Sum(r.Amount) From OrderReturnProductLinkTemp rl Join OrderDetailFront r " & _
                                                "On r.TransactionID = rl.TransactionID AND r.ComputerID = rl.ComputerID AND r.OrderDetailID = rl.OrderDetailID " & _
                                                "Where rl.TransactionID = od.TransactionID AND rl.ComputerID = od.ComputerID AND rl.ReturnFromOrderDetailID = od.OrderDetailID " & _
                                                "AND r.OrderStatusID Not In (3, 4)), 0) As ReturnableAmount " & _
                                                "From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID In (1, 5) AND od.Amount > 0 " & _
                                                "AND od.ProductSetType Not In (14, 15, 16) Order By od.OrderDetailID", transDetail.TransactionID, transDetail.ComputerID)
            For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                If CDec(dt.Rows(i)("ReturnableAmount")) <= 0 Then dt.Rows.RemoveAt(i)
            Next
            If dt.Rows.Count = 0 Then
                resultText = "There is no sent product to return."
                Return False
            End If
            Dim returnOrderID As Integer
            Dim returnAmount As Decimal
            Using dlg As New frmReturnProduct(dt)
                If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.ReturnAmount <= 0 Then
                    resultText = ""
                    Return False
                End If
                returnOrderID = dlg.SelectedOrderID
                returnAmount = dlg.ReturnAmount
            End Using
            Dim newOrderID As Integer = CInt(StubSql.Query(_conn, "Select Coalesce(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                           transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, OtherFoodName, ProductSetType, Amount, Price, RetailPrice, " & _
                            "OrderStatusID, SaleMode, OrderTableID, PrinterID, VATType, HasServiceCharge, OrderStaffID, OrderComputerID) " & _
                            "Select @p0, TransactionID, ComputerID, ProductID, OtherFoodName, ProductSetType, -@p3, Price, RetailPrice, 2, SaleMode, OrderTableID, PrinterID, " & _
                            "VATType, HasServiceCharge, @p4, @p5 From OrderDetailFront Where TransactionID = @p1 AND ComputerID = @p2 AND OrderDetailID = @p6", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, returnAmount, authorizeStaffID, FrontUtil.clsUtilData.POSComputerID, returnOrderID)
            StubSql.Execute(_conn, "Insert Into OrderReturnProductLinkTemp(OrderDetailID, TransactionID, ComputerID, ReturnFromOrderDetailID) Values(@p0, @p1, @p2, @p3)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, returnOrderID)
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function ChangeOrderSaleModeInTransaction(ByVal changeOrderID() As Integer, ByVal changeToSaleMode As Integer,
                                                         ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The orders take the sale mode and, when the product has one, its price in that sale
            ' mode on the bill's sale date (ProductPrice); otherwise they keep their price.
            If FrontUtil.clsUtilData.POSShopSaleModeProperty.Select("SaleMode = " & changeToSaleMode).Length = 0 Then
                resultText = "This sale mode is not found."
                Return False
            End If
            Dim saleDate As Date
            Dim orders As DataTable = LoadOrdersOfBill(changeOrderID, False, transDetail, saleDate, resultText)
            If orders Is Nothing Then Return False
            For Each row As DataRow In orders.Rows
                Dim price As DataTable = StubSql.Query(_conn, "Select ProductPrice From ProductPrice Where ProductID = @p0 AND SaleMode = @p1 AND MainPrice = 1 " & _
                                                       "AND FromDate <= @p2 AND ToDate >= @p2", row("ProductID"), changeToSaleMode, saleDate)
                If price.Rows.Count = 0 Then
                    StubSql.Execute(_conn, "Update OrderDetailFront Set SaleMode = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                    row("TransactionID"), row("ComputerID"), row("OrderDetailID"), changeToSaleMode)
                Else
                    StubSql.Execute(_conn, "Update OrderDetailFront Set SaleMode = @p3, Price = @p4, RetailPrice = @p4 " & _
                                    "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                    row("TransactionID"), row("ComputerID"), row("OrderDetailID"), changeToSaleMode, price.Rows(0)("ProductPrice"))
                End If
            Next
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function SetSeatNoToOrderDetail(ByVal seatID As Integer, ByVal forOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                               ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Return SetOrderColumn("SeatID", seatID, forOrderID, transDetail, resultID, resultText)
        End Function

        Public Function SetOrderGroupNoToOrderDetail(ByVal orderGroupNo As Integer, ByVal forOrderID() As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                     ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Return SetOrderColumn("OrderGroupNo", orderGroupNo, forOrderID, transDetail, resultID, resultText)
        End Function

        ''' <summary>OrderStatusID of an order not yet sent to the kitchen (1 is sent, 5 billed).</summary>
        Private Const NotSubmittedOrderStatus As Integer = 2

        ''' <summary>
        ''' The bill's order rows with the given IDs (all of them must be on the bill and, when
        ''' onlyLive, neither void nor cancelled), and its sale date; Nothing with resultText when the
        ''' transaction or an order is not found.
        ''' </summary>
        Private Function LoadOrdersOfBill(ByVal orderIDs() As Integer, ByVal onlyLive As Boolean, ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                          ByRef saleDate As Date, ByRef resultText As String) As DataTable
            Dim trans As DataTable = StubSql.Query(_conn, "Select SaleDate From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                   transDetail.TransactionID, transDetail.ComputerID)
            If trans.Rows.Count = 0 Then
                resultText = "This transaction is not found."
                Return Nothing
            End If
            saleDate = If(IsDBNull(trans.Rows(0)("SaleDate")), Date.Today, CDate(trans.Rows(0)("SaleDate")))
            Dim orders As DataTable = StubSql.Query(_conn, "Select * From OrderDetailFront Where 1 = 0")
            For Each orderID As Integer In orderIDs
                Dim dt As DataTable = StubSql.Query(_conn, "Select * From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                    transDetail.TransactionID, transDetail.ComputerID, orderID)
                If dt.Rows.Count = 0 Then
                    resultText = "This order is not found."
                    Return Nothing
                End If
                Dim status As Integer = CInt(dt.Rows(0)("OrderStatusID"))
                If onlyLive AndAlso (status = POSTypeClass.OrderStatus.Void OrElse status = POSTypeClass.OrderStatus.Cancel) Then
                    resultText = "This order is already voided."
                    Return Nothing
                End If
                orders.ImportRow(dt.Rows(0))
            Next
            Return orders
        End Function

        ''' <summary>
        ''' An order not yet sent to the kitchen is deleted with its comments; a sent one becomes
        ''' void under staffID and its void slip goes to the kitchen.
        ''' </summary>
        Private Sub RemoveOrVoidOrder(ByVal row As DataRow, ByVal staffID As Integer, ByVal reason As POSTypeClass.Data_POSAuthorize)
            Dim key As Object() = {row("TransactionID"), row("ComputerID"), row("OrderDetailID")}
            If CInt(row("OrderStatusID")) = NotSubmittedOrderStatus Then
                StubSql.Execute(_conn, "Delete From OrderCommentLinkFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", key)
                StubSql.Execute(_conn, "Delete From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", key)
            Else
                StubSql.Execute(_conn, "Update OrderDetailFront Set OrderStatusID = @p3, VoidStaffID = @p4 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                row("TransactionID"), row("ComputerID"), row("OrderDetailID"), CInt(POSTypeClass.OrderStatus.Void), staffID)
                PrintVoidOrderToKitchen(row, CDec(row("Amount")), staffID, reason)
            End If
        End Sub

        ''' <summary>Kitchen printing is a plain stand-in: one log line for the void slip.</summary>
        Private Sub PrintVoidOrderToKitchen(ByVal row As DataRow, ByVal voidAmount As Decimal, ByVal staffID As Integer, ByVal reason As POSTypeClass.Data_POSAuthorize)
            StandInLog.Write("POSManageOrderModule.PrintVoidOrderToKitchen", "TransactionID=" & row("TransactionID").ToString(), _
                             "ComputerID=" & row("ComputerID").ToString(), "OrderDetailID=" & row("OrderDetailID").ToString(), _
                             "PrinterID=" & row("PrinterID").ToString(), "Amount=" & voidAmount.ToString(), "StaffID=" & staffID, _
                             "Reason=" & If(reason Is Nothing, "", reason.AllReasonText))
        End Sub

        ''' <summary>The next OrderDetailID of the bill.</summary>
        Private Function NewOrderDetailID(ByVal transactionID As Integer, ByVal computerID As Integer) As Integer
            Return CInt(StubSql.Query(_conn, "Select IfNull(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                      transactionID, computerID).Rows(0)(0))
        End Function

        ''' <summary>Inserts an order row with every column of the row given.</summary>
        Private Sub InsertOrderRow(ByVal row As DataRow)
            Dim names As New List(Of String)
            Dim params As New List(Of String)
            For i As Integer = 0 To row.Table.Columns.Count - 1
                names.Add("`" & row.Table.Columns(i).ColumnName & "`")
                params.Add("@p" & i)
            Next
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(" & String.Join(", ", names) & ") Values(" & String.Join(", ", params) & ")", row.ItemArray)
        End Sub

        ''' <summary>HasOrder of the bill: 1 while it has an order that is neither void nor cancelled.</summary>
        Private Sub UpdateHasOrder(ByVal transDetail As POSTypeClass.Data_TransactionDetail)
            StubSql.Execute(_conn, "Update OrderTransactionFront Set HasOrder = Exists(Select 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                            "AND OrderStatusID Not In (@p2, @p3)) Where TransactionID = @p0 AND ComputerID = @p1", _
                            transDetail.TransactionID, transDetail.ComputerID, CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
        End Sub

        ''' <summary>Sets the seat (SeatID) or group (OrderGroupNo) of the bill's orders; resultID 0, or 99 when refused.</summary>
        Private Function SetOrderColumn(ByVal columnName As String, ByVal value As Integer, ByVal forOrderID() As Integer,
                                        ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
            Dim saleDate As Date
            Dim orders As DataTable = LoadOrdersOfBill(forOrderID, False, transDetail, saleDate, resultText)
            If orders Is Nothing Then
                resultID = 99
                Return False
            End If
            For Each row As DataRow In orders.Rows
                StubSql.Execute(_conn, "Update OrderDetailFront Set " & columnName & " = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                row("TransactionID"), row("ComputerID"), row("OrderDetailID"), value)
            Next
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultID = 0
            resultText = ""
            Return True
        End Function

        Public Sub SetSeatAndOrderGroupNameInOrderDataTable(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal dtOrder As DataTable)
            ' The seat and group of each order line, by number ("" for none).
            If Not dtOrder.Columns.Contains("SeatName") Then dtOrder.Columns.Add("SeatName", GetType(String))
            If Not dtOrder.Columns.Contains("OrderGroupName") Then dtOrder.Columns.Add("OrderGroupName", GetType(String))
            For Each row As DataRow In dtOrder.Rows
                row("SeatName") = If(CInt(row("SeatID")) = 0, "", row("SeatID").ToString())
                row("OrderGroupName") = If(CInt(row("OrderGroupNo")) = 0, "", row("OrderGroupNo").ToString())
            Next
        End Sub

        Public Function GetDisplayProductNameFromOrderDataTable(ByVal orderRow As DataRow) As String
            Return orderRow("ProductName").ToString()
        End Function

#End Region

#Region "Comments"

        ' A comment is an order line of its own (the comment product, ProductSetType 14 or 15 for an
        ' order, 16 for the bill) tied by OrderCommentLinkFront to the line it is for
        ' (CommentForOrderID; 0 for a comment on the whole bill). The free text of a line is its
        ' OrderDetailFront.Comment.

        ''' <summary>
        ''' Adds each comment of the list as a new comment line of the order and, when commentText is
        ''' given, sets it as the order's note; then reloads the bill. A comment without an amount
        ''' takes the amount of the order it is for.
        ''' </summary>
        Public Function AddCommentToOrder(ByVal orderDetail As POSTypeClass.Data_OrderDetail, ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                          ByVal commentText As String, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Dim orderRow As DataTable = StubSql.Query(_conn, "Select Amount, SaleMode, OrderTableID, PrinterID From OrderDetailFront " & _
                                                      "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                      transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID)
            If orderRow.Rows.Count = 0 Then
                resultText = FrontUtil.POSLanguageFunction.GetLanguageText(1, 1, "ไม่พบรายการที่ต้องการเพิ่ม comment")
                Return False
            End If
            Dim owner As DataRow = orderRow.Rows(0)
            If addCommentList IsNot Nothing Then
                For Each comment As POSTypeClass.Data_CommentForOrder In addCommentList
                    InsertCommentLine(transDetail, orderDetail.iOrderID, comment, If(comment.fAddAmount <> 0, comment.fAddAmount, CDec(owner("Amount"))), _
                                      owner("SaleMode"), owner("OrderTableID"), owner("PrinterID"))
                Next
            End If
            If Not String.IsNullOrEmpty(commentText) Then
                StubSql.Execute(_conn, "Update OrderDetailFront Set Comment = @p3 Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID, commentText)
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>Adds each comment of the list as a comment line of the whole bill, then reloads the bill.</summary>
        Public Function AddTransactionComment(ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder),
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            If addCommentList IsNot Nothing Then
                For Each comment As POSTypeClass.Data_CommentForOrder In addCommentList
                    InsertCommentLine(transDetail, 0, comment, If(comment.fAddAmount <> 0, comment.fAddAmount, 1D), transDetail.SaleMode, transDetail.TableID, DBNull.Value)
                Next
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>The comments (not void or cancelled) on the order.</summary>
        Public Function GetCurrentCommentOrderList(ByVal orderID As Integer, ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                   ByRef orderCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            orderCommentList = ListCommentLines(transDetail, orderID)
            resultText = ""
            Return True
        End Function

        ''' <summary>The comments (not void or cancelled) on the whole bill.</summary>
        Public Function GetCurrentCommentTransactionList(ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                         ByRef transactionCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef resultText As String) As Boolean
            transactionCommentList = ListCommentLines(transDetail, 0)
            resultText = ""
            Return True
        End Function

        ''' <summary>Writes one comment line (next OrderDetailID of the bill) and its link to the order it is for.</summary>
        Private Sub InsertCommentLine(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal forOrderID As Integer,
                                      ByVal comment As POSTypeClass.Data_CommentForOrder, ByVal amount As Decimal,
                                      ByVal saleMode As Object, ByVal tableID As Object, ByVal printerID As Object)
            Dim newOrderID As Integer = CInt(StubSql.Query(_conn, "Select Coalesce(Max(OrderDetailID), 0) + 1 From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                           transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            ' A new comment is not yet sent (status 2) unless the caller gives its status.
            Dim orderStatus As Integer = If(comment.iOrderStatus <> 0, comment.iOrderStatus, 2)
            StubSql.Execute(_conn, "Insert Into OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductSetType, Amount, Price, RetailPrice, " & _
                            "OrderStatusID, SaleMode, OrderTableID, PrinterID, OrderStaffID, OrderComputerID) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p6, @p7, @p8, @p9, @p10, @p11, @p12)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, comment.iProductID, comment.iProductSetType, amount, comment.fCommentPrice, _
                            orderStatus, saleMode, tableID, printerID, FrontUtil.clsUtilData.POSStaffData.iStaffID, FrontUtil.clsUtilData.POSComputerID)
            StubSql.Execute(_conn, "Insert Into OrderCommentLinkFront(OrderDetailID, TransactionID, ComputerID, CommentForOrderID, Amount, ProductCode, ProductID, ProductSetType, ShopID) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, (Select ProductCode From Products Where ProductID = @p7), @p7, @p5, @p6)", _
                            newOrderID, transDetail.TransactionID, transDetail.ComputerID, forOrderID, amount, comment.iProductSetType, _
                            FrontUtil.clsUtilData.POSShopID, comment.iProductID)
        End Sub

        Private Function ListCommentLines(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal forOrderID As Integer) As List(Of POSTypeClass.Data_CommentForOrder)
            Dim result As New List(Of POSTypeClass.Data_CommentForOrder)
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.ProductID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, od.Amount, od.Price, " & _
                                                "od.ProductSetType, od.OrderStatusID, Coalesce(p.RequireAddAmountForProduct, 0) As RequireAddAmountForProduct " & _
                                                "From OrderCommentLinkFront oc Join OrderDetailFront od On od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID " & _
                                                "AND od.OrderDetailID = oc.OrderDetailID Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where oc.TransactionID = @p0 AND oc.ComputerID = @p1 AND oc.CommentForOrderID = @p2 AND od.OrderStatusID Not In (@p3, @p4) " & _
                                                "Order By od.OrderDetailID", transDetail.TransactionID, transDetail.ComputerID, forOrderID, _
                                                CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            For Each row As DataRow In dt.Rows
                ' The comment type is not kept with the line, so it is left 0.
                result.Add(POSTypeClass.Data_CommentForOrder.NewCommentForOrderProduct(CInt(row("ProductID")), row("ProductName").ToString(), CDec(row("Amount")), _
                                                                                      CDec(row("Price")), CInt(row("ProductSetType")), 0, CInt(row("OrderStatusID")), _
                                                                                      CInt(row("RequireAddAmountForProduct"))))
            Next
            Return result
        End Function

#End Region

#Region "Totals, discounts and promotions"

        Public Sub RefreshTransactionDiscountDetailAndSummary(ByVal isRefreshOrder As Boolean, ByVal isRecalculateDiscount As Boolean,
                                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            ' No discount engine here: the bill's orders and totals are reloaded.
            RefreshTransactionOrderAndDiscountDetail(transDetail)
        End Sub

        Public Sub RefreshTransactionOrderAndDiscountDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            ' Reloads the bill's order rows and totals them; void and cancelled rows are listed but not counted.
            transDetail.OrderList = New List(Of POSTypeClass.Data_OrderDetail)()
            transDetail.TransactionSummary = New POSTypeClass.Data_TransactionSummary()
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, od.ProductSetType, od.Amount, od.Price, " & _
                                                "od.RetailPrice, od.Comment, p.ProductCode, p.ProductName From OrderDetailFront od " & _
                                                "Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 Order By od.OrderDetailID", _
                                                transDetail.TransactionID, transDetail.ComputerID)
            For Each row As DataRow In dt.Rows
                Dim order As New POSTypeClass.Data_OrderDetail()
                order.iOrderID = CInt(row("OrderDetailID"))
                order.iProductID = CInt(row("ProductID"))
                order.szProductCode = row("ProductCode").ToString()
                order.szProductName = row("ProductName").ToString()
                order.iOrderStatus = CInt(row("OrderStatusID"))
                order.iProductSetType = CInt(row("ProductSetType"))
                order.fAmount = CDec(row("Amount"))
                order.fPricePerUnit = CDec(row("Price"))
                order.fRetailPricePerUnit = CDec(row("RetailPrice"))
                order.fTotalPrice = order.fAmount * order.fPricePerUnit
                order.szOrderComment = row("Comment").ToString()
                transDetail.OrderList.Add(order)
                If order.iOrderStatus <> POSTypeClass.OrderStatus.Void And order.iOrderStatus <> POSTypeClass.OrderStatus.Cancel Then
                    transDetail.TransactionSummary.fTotalProductAmount += order.fAmount
                    transDetail.TransactionSummary.fSubTotalPrice += order.fTotalPrice
                End If
            Next
            transDetail.TransactionSummary.fGrandTotalPrice = transDetail.TransactionSummary.fSubTotalPrice
            LoadOtherIncome(transDetail)
            ' The bill's member discount: its member and the member's price group, as the bill row keeps them.
            Dim bill As DataTable = StubSql.Query(_conn, "Select IfNull(MemberDiscountID, 0), IfNull(MemberPriceGroupID, 0) From OrderTransactionFront " & _
                                                  "Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
            If bill.Rows.Count > 0 Then
                transDetail.TransactionDiscountDetail.MemberDiscountID = CInt(bill.Rows(0)(0))
                transDetail.TransactionDiscountDetail.MemberPriceGroupID = CInt(bill.Rows(0)(1))
            End If
        End Sub

        Public Function RefreshDepositTransactionOrder(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal splitNo As Integer,
                                                       ByRef orderList As List(Of POSTypeClass.Data_OrderDetail)) As Boolean
            ' The deposit's lines (DepositOrderDetail); a line without a product keeps its own name.
            orderList = New List(Of POSTypeClass.Data_OrderDetail)()
            Dim dt As DataTable = StubSql.Query(_conn, "Select od.*, p.ProductCode, p.ProductName From DepositOrderDetail od " & _
                                                "Left Join Products p On p.ProductID = od.ProductID " & _
                                                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 Order By od.DepositOrderID", transactionID, computerID)
            For Each row As DataRow In dt.Rows
                Dim order As New POSTypeClass.Data_OrderDetail()
                order.iOrderID = CInt(row("DepositOrderID"))
                order.iProductID = CInt(row("ProductID"))
                order.szProductCode = row("ProductCode").ToString()
                order.szProductName = If(IsDBNull(row("ProductName")), row("OtherProductName").ToString(), row("ProductName").ToString())
                order.iProductSetType = CInt(row("ProductSetType"))
                order.fAmount = CDec(row("Amount"))
                order.fPricePerUnit = CDec(row("Price"))
                order.fRetailPricePerUnit = If(order.fAmount = 0, 0D, CDec(row("TotalRetailPrice")) / order.fAmount)
                order.fTotalPrice = CDec(row("TotalPrice"))
                orderList.Add(order)
            Next
            Return True
        End Function

        Public Function GetDisplaySummaryPriceList(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal isFullList As Boolean) As List(Of POSTypeClass.Data_DisplayColumnAndValue)
            ' The bill's price lines from its totals (RefreshTransactionOrderAndDiscountDetail); the short list leaves out zero lines.
            Dim summary As POSTypeClass.Data_TransactionSummary = transDetail.TransactionSummary
            Dim result As New List(Of POSTypeClass.Data_DisplayColumnAndValue)
            For Each line As Tuple(Of String, Decimal) In {Tuple.Create("Sub Total", summary.fSubTotalPrice), Tuple.Create("Discount", summary.fDiscount_Summary),
                    Tuple.Create("Service Charge", summary.ServiceCharge.fServiceChargeWithoutVAT), Tuple.Create("Other Income", summary.fOtherIncomeSummary),
                    Tuple.Create("Grand Total", summary.fGrandTotalPrice)}
                If isFullList OrElse line.Item2 <> 0 Then result.Add(New POSTypeClass.Data_DisplayColumnAndValue With {.ColumnName = line.Item1, .Value = line.Item2})
            Next
            Return result
        End Function

        Public Sub CheckAndReCreateOrderDetailPriceCalculateTemp(ByVal transDetail As POSTypeClass.Data_TransactionDetail)
            ' Rebuilt when an order the bill counts has no price row or one of another amount or price, or a row has no such order.
            Dim stale As Integer = CInt(StubSql.Query(_conn, "Select (Select Count(*) From OrderDetailFront od Left Join OrderDetailPriceCalculateTemp t " & _
                "On t.OrderID = od.OrderDetailID AND t.TransactionID = od.TransactionID AND t.ComputerID = od.ComputerID " & _
                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID Not In (@p2, @p3) AND " & _
                "(t.OrderID Is Null Or t.FoodAmount <> od.Amount Or t.FoodTotalPrice <> od.Amount * od.Price)) + " & _
                "(Select Count(*) From OrderDetailPriceCalculateTemp t Left Join OrderDetailFront od On t.OrderID = od.OrderDetailID AND " & _
                "t.TransactionID = od.TransactionID AND t.ComputerID = od.ComputerID AND od.OrderStatusID Not In (@p2, @p3) " & _
                "Where t.TransactionID = @p0 AND t.ComputerID = @p1 AND od.OrderDetailID Is Null)", transDetail.TransactionID, transDetail.ComputerID, _
                CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel)).Rows(0)(0))
            If stale > 0 Then ReCreateOrderDetailPriceCalculateTemp(transDetail.TransactionID, transDetail.ComputerID)
        End Sub

        Public Sub ReCreateOrderDetailPriceCalculateTemp(ByVal transactionID As Integer, ByVal computerID As Integer)
            ' One price row for each order the bill counts; with no discount engine the sale price is the order total.
            StubSql.Execute(_conn, "Delete From OrderDetailPriceCalculateTemp Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
            StubSql.Execute(_conn, "Insert Into OrderDetailPriceCalculateTemp(OrderID, TransactionID, ComputerID, FoodAmount, FoodRetailPrice, FoodTotalPrice, CalculatePrice) " & _
                            "Select OrderDetailID, TransactionID, ComputerID, Amount, Amount * RetailPrice, Amount * Price, Amount * Price From OrderDetailFront " & _
                            "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID Not In (@p2, @p3)", transactionID, computerID, _
                            CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
        End Sub

        Public Sub CheckAndReInsertMissingOrderDiscountDetailData()
            ' Discount rows can only go missing when orders are added after payment (buffet mode).
            If FrontUtil.clsUtilData.POSBuffet_AddOrderAfterPaidTransaction = 0 Then Return
            ' Each order that a paid bill of the shop still in the front tables counts and that has no discount-detail row gets
            ' one, as POSPayment.InsertOrderDiscountDetailForPaidTransaction writes them at payment.
            StubSql.Execute(_conn, "Insert Into OrderDiscountDetailFront(TransactionID, ComputerID, OrderDetailID) Select od.TransactionID, od.ComputerID, od.OrderDetailID " & _
                "From OrderDetailFront od Join OrderTransactionFront ot On ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID " & _
                "Left Join OrderDiscountDetailFront dd On dd.TransactionID = od.TransactionID AND dd.ComputerID = od.ComputerID AND dd.OrderDetailID = od.OrderDetailID " & _
                "Where ot.ShopID = @p0 AND ot.TransactionStatusID In (@p1, @p2) AND od.OrderStatusID Not In (@p3, @p4) AND dd.OrderDetailID Is Null", _
                FrontUtil.clsUtilData.POSShopID, CInt(POSTypeClass.TransactionStatus.PaySuccess), CInt(POSTypeClass.TransactionStatus.OtherReceiptPaidSuccess), _
                CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
        End Sub

        Public Sub ReCheckBonusProductListInOrderDetail(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal saleDate As Date)
            ' Bonus products come from the promotion engine, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.ReCheckBonusProductListInOrderDetail", "TransactionID=" & transactionID, "ComputerID=" & computerID)
        End Sub

        Public Function Discount_ConvertNPromotionOrderToBonusProduct(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal isConvert As Boolean) As Boolean
            ' Promotion orders and bonus products are the promotion engine's, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.Discount_ConvertNPromotionOrderToBonusProduct", "TransactionID=" & transDetail.TransactionID, _
                             "ComputerID=" & transDetail.ComputerID, "IsConvert=" & isConvert)
            Return True
        End Function

        Public Function InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' Price promotions and bonus products come from the promotion engine, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.InsertPricePromotionAndBonusProductIntoOrderPromotionDetail", "TransactionID=" & transDetail.TransactionID, "ComputerID=" & transDetail.ComputerID)
            resultText = ""
            Return True
        End Function

        Public Sub SCDDiscount_CheckTransactionForSCDDetail(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            ' The senior-citizen discount is the discount engine's, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.SCDDiscount_CheckTransactionForSCDDetail", "TransactionID=" & transDetail.TransactionID, "ComputerID=" & transDetail.ComputerID)
        End Sub

        Public Function DiscountDialog(ByVal discountType As POSTypeClass.DiscountType, ByVal priceGroupID As Integer,
                                       ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            StandInLog.Write("POSManageOrderModule.DiscountDialog", "DiscountType=" & discountType.ToString(), "PriceGroupID=" & priceGroupID, "TransactionID=" & transDetail.TransactionID)
            resultText = ""
            Return True
        End Function

        Public Function FastDiscountDialog(ByVal priceGroupID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            StandInLog.Write("POSManageOrderModule.FastDiscountDialog", "PriceGroupID=" & priceGroupID, "TransactionID=" & transDetail.TransactionID)
            resultText = ""
            Return True
        End Function

        Public Function ManageTransactionDiscount(ByVal priceGroupID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            StandInLog.Write("POSManageOrderModule.ManageTransactionDiscount", "PriceGroupID=" & priceGroupID, "TransactionID=" & transDetail.TransactionID)
            resultText = ""
            Return True
        End Function

        Public Function GetFastDiscountButtonAndAppliedPromotionForWebService(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                              ByRef discountButtonList As List(Of POSTypeClass.Data_DiscountButtonForMobilePOS),
                                                                              ByRef resultText As String) As Boolean
            ' The promotion engine is a stand-in: it offers no buttons.
            StandInLog.Write("POSManageOrder.GetFastDiscountButtonAndAppliedPromotionForWebService", "TransactionID=" & transactionID, "ComputerID=" & computerID)
            discountButtonList = New List(Of POSTypeClass.Data_DiscountButtonForMobilePOS)
            Return True
        End Function

        Public Function AppliedDiscountForTransactionSummaryForWebService(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal promotionID() As Integer,
                                                                          ByVal referenceNo() As String, ByVal isClearPromotionAfterApplied As Boolean,
                                                                          ByRef resultText As String) As Boolean
            StandInLog.Write("POSManageOrder.AppliedDiscountForTransactionSummaryForWebService", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "PromotionID=" & String.Join(",", promotionID), "ReferenceNo=" & String.Join(",", referenceNo), "Clear=" & isClearPromotionAfterApplied)
            Return True
        End Function

        Public Function GetMemberPromotionPriceGroupID(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberGroupID As Integer, ByVal saleDate As Date) As Integer
            Return GetMemberPromotionPriceGroupID(Date.Now, memberGroupID, saleDate)
        End Function

        Public Function GetMemberPromotionPriceGroupID(ByVal currentDateTime As Date, ByVal memberGroupID As Integer, ByVal saleDate As Date) As Integer
            ' The price group of the member group's promotion on the sale date; 0 when it has none.
            Dim dt As DataTable = StubSql.Query(_conn, "Select PriceGroupID From MemberGroupPromotion Where MemberGroupID = @p0 AND @p1 Between FromDate AND ToDate " & _
                                                "Order By FromDate Desc Limit 1", memberGroupID, saleDate.Date)
            Return If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)(0)))
        End Function

        Public Function ListCurrentMemberPromotion(ByVal memberGroupID As Integer, ByRef memberPromoList As List(Of POSTypeClass.Data_PromotionInfo), ByRef resultText As String) As Boolean
            ' The member group's promotions running on the current sale date.
            memberPromoList = New List(Of POSTypeClass.Data_PromotionInfo)
            For Each r As DataRow In StubSql.Query(_conn, "Select PriceGroupID, FromDate, ToDate From MemberGroupPromotion Where MemberGroupID = @p0 AND @p1 Between FromDate AND ToDate " & _
                                                   "Order By FromDate", memberGroupID, FrontUtil.clsUtilData.POSCurrentDate.Date).Rows
                memberPromoList.Add(New POSTypeClass.Data_PromotionInfo With {.PriceGroupID = CInt(r("PriceGroupID")), .FromDate = CDate(r("FromDate")), .ToDate = CDate(r("ToDate"))})
            Next
            resultText = ""
            Return True
        End Function

        Public Sub ResetMemberDiscount(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            ' Taking the member's discount off the orders belongs to the discount engine, a plain stand-in; the caller clears
            ' the bill's member and reloads its discount detail.
            StandInLog.Write("POSManageOrderModule.ResetMemberDiscount", "TransactionID=" & transDetail.TransactionID, "ComputerID=" & transDetail.ComputerID, _
                             "MemberDiscountID=" & transDetail.TransactionDiscountDetail.MemberDiscountID)
        End Sub

        Public Sub CheckAndResetPromotionPackageCurrentMemberAndReCalculateDiscount(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberID As Integer)
            ' Promotion packages are the promotion engine's, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.CheckAndResetPromotionPackageCurrentMemberAndReCalculateDiscount", "TransactionID=" & transDetail.TransactionID, _
                             "ComputerID=" & transDetail.ComputerID, "MemberID=" & memberID)
        End Sub

#End Region

#Region "Other income and other receipt"

        Public Function OtherIncome_AddOtherIncomeForPayment(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' The bill's other incomes not saved yet (IncomeID -1) are saved with their name and amount.
            Dim newIncomes As New List(Of POSTypeClass.Data_AddEditOtherIncome)
            For Each income As POSTypeClass.Data_OtherIncome In transDetail.OtherIncomeList
                If income.IncomeID = -1 Then newIncomes.Add(New POSTypeClass.Data_AddEditOtherIncome With {.IncomeName = income.IncomeName, .IncomeAmount = income.IncomeAmount})
            Next
            transDetail.OtherIncomeList.RemoveAll(Function(o) o.IncomeID = -1)
            Return OtherIncome_AddOrUpdateOtherIncomeFromList(transDetail, newIncomes, resultText)
        End Function

        ''' <summary>
        ''' The bill's own other incomes (OtherIncomeDetailFront rows) in frmOtherIncome, where a new one or the
        ''' selected one is saved by name and amount; the bill's OtherIncome is then their sum. hasUpdateData
        ''' tells whether one was saved.
        ''' </summary>
        Public Function OtherIncome_AddEditManualOtherIncome(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef hasUpdateData As Boolean, ByRef resultText As String) As Boolean
            Using dlg As New frmOtherIncome(Me, transDetail)
                dlg.ShowDialog()
                hasUpdateData = dlg.HasSaved
            End Using
            If hasUpdateData Then
                StubSql.Execute(_conn, "Update OrderTransactionFront Set OtherIncome = (Select Coalesce(Sum(IncomeAmount), 0) From OtherIncomeDetailFront " & _
                                "Where TransactionID = @p0 AND ComputerID = @p1) Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
            End If
            LoadOtherIncome(transDetail)
            resultText = ""
            Return True
        End Function

        Friend Function ListOtherIncome(ByVal transDetail As POSTypeClass.Data_TransactionDetail) As DataTable
            Return StubSql.Query(_conn, "Select IncomeID, IncomeName, IncomeAmount From OtherIncomeDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                 "Order By IncomeID", transDetail.TransactionID, transDetail.ComputerID)
        End Function

        ''' <summary>Adds the other income (incomeID 0) or changes the one of incomeID.</summary>
        Friend Sub SaveOtherIncome(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal incomeID As Integer, ByVal incomeName As String, ByVal amount As Decimal)
            If incomeID = 0 Then
                StubSql.Execute(_conn, "Insert Into OtherIncomeDetailFront(TransactionID, ComputerID, IncomeName, IncomeAmount, StaffID, UpdateDate) Values(@p0, @p1, @p2, @p3, @p4, Now())", _
                                transDetail.TransactionID, transDetail.ComputerID, incomeName, amount, FrontUtil.clsUtilData.POSStaffData.iStaffID)
            Else
                StubSql.Execute(_conn, "Update OtherIncomeDetailFront Set IncomeName = @p1, IncomeAmount = @p2, StaffID = @p3, UpdateDate = Now() Where IncomeID = @p0", _
                                incomeID, incomeName, amount, FrontUtil.clsUtilData.POSStaffData.iStaffID)
            End If
        End Sub

        Private Sub LoadOtherIncome(ByVal transDetail As POSTypeClass.Data_TransactionDetail)
            ' Other incomes the front end added and payment has not saved yet (IncomeID -1) stay on the bill.
            Dim unsaved As List(Of POSTypeClass.Data_OtherIncome) = If(transDetail.OtherIncomeList, New List(Of POSTypeClass.Data_OtherIncome)).FindAll(Function(o) o.IncomeID = -1)
            transDetail.OtherIncomeList = New List(Of POSTypeClass.Data_OtherIncome)()
            transDetail.TransactionSummary.fOtherIncomeSummary = 0
            For Each row As DataRow In ListOtherIncome(transDetail).Rows
                transDetail.OtherIncomeList.Add(New POSTypeClass.Data_OtherIncome With {.IncomeID = CInt(row("IncomeID")), .IncomeName = row("IncomeName").ToString(), .IncomeAmount = CDec(row("IncomeAmount"))})
                transDetail.TransactionSummary.fOtherIncomeSummary += CDec(row("IncomeAmount"))
            Next
            transDetail.OtherIncomeList.AddRange(unsaved)
        End Sub

        Public Function OtherIncome_AddOrUpdateOtherIncomeFromList(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                                   ByVal addOtherIncomeList As List(Of POSTypeClass.Data_AddEditOtherIncome),
                                                                   ByRef resultText As String) As Boolean
            ' Each item adds (IncomeID 0) or changes one other income; the bill's OtherIncome is then their sum.
            For Each item As POSTypeClass.Data_AddEditOtherIncome In addOtherIncomeList
                SaveOtherIncome(transDetail, item.IncomeID, item.IncomeName, item.IncomeAmount)
            Next
            StubSql.Execute(_conn, "Update OrderTransactionFront Set OtherIncome = (Select Coalesce(Sum(IncomeAmount), 0) From OtherIncomeDetailFront " & _
                            "Where TransactionID = @p0 AND ComputerID = @p1) Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
            LoadOtherIncome(transDetail)
            resultText = ""
            Return True
        End Function

        Public Function OtherReceipt_ResetExcludeVATAndServiceCharge(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal skipCalculate As Integer, ByRef resultText As String) As Boolean
            ' The bill's VAT and service charge are worked out by the price and discount engine, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.OtherReceipt_ResetExcludeVATAndServiceCharge", "TransactionID=" & transDetail.TransactionID, _
                             "ComputerID=" & transDetail.ComputerID, "SkipCalculate=" & skipCalculate)
            resultText = ""
            Return True
        End Function

#End Region

#Region "Buffet"

        Public Function Buffet_SetEndTimeAndCalculateExtentFee(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal buffetTime As Integer, ByRef resultText As String) As Boolean
            ' The end is buffetTime minutes after the begin (kept even when already past).
            transDetail.EndTime = transDetail.BeginTime.AddMinutes(buffetTime)
            StubSql.Execute(_conn, "Update OrderTransactionFront Set EndTime = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID, transDetail.EndTime)
            resultText = ""
            Return True
        End Function

        Public Sub Buffet_ManageOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            ' How orders added to a paid buffet bill are priced and linked is the promotion and discount engine's, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.Buffet_ManageOrderDataAfterPaidTransaction", "TransactionID=" & transactionID, "ComputerID=" & computerID)
            resultText = ""
        End Sub

        Public Sub Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            StandInLog.Write("POSManageOrderModule.Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction", "TransactionID=" & transactionID, "ComputerID=" & computerID)
            resultText = ""
        End Sub

        Public Function Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay(ByRef resultText As String) As Boolean
            ' The links of orders added to paid buffet bills are the promotion and discount engine's, a plain stand-in; their
            ' discount-detail rows were checked before the day ended (CheckAndReInsertMissingOrderDiscountDetailData).
            StandInLog.Write("POSManageOrderModule.Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay", "ShopID=" & FrontUtil.clsUtilData.POSShopID)
            resultText = ""
            Return True
        End Function

        Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByVal transactionID As Integer, ByVal computerID As Integer)
            ' The bill's guests are the amount of its live (status 1, 5) buffet product lines; a bill without them keeps its count.
            Dim buffetAmount As Decimal = CDec(StubSql.Query(_conn, "Select IfNull(Sum(od.Amount), 0) From OrderDetailFront od Join ProductBuffetSetting p On p.ProductBuffetID = od.ProductID " & _
                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID IN (1, 5)", transactionID, computerID).Rows(0)(0))
            If buffetAmount > 0 Then
                StubSql.Execute(_conn, "Update OrderTransactionFront Set NoCustomer = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID, CInt(buffetAmount))
            End If
        End Sub

        Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByRef transDetail As POSTypeClass.Data_TransactionDetail)
            SetNoCustomerByBuffetProductForBuffetShop(transDetail.TransactionID, transDetail.ComputerID)
            transDetail.NoCustomer = CInt(StubSql.Query(_conn, "Select IfNull(NoCustomer, 0) From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
        End Sub

#End Region

#Region "Submit, print and kitchen"

        ''' <summary>
        ''' Sends the bill's lines not yet sent (OrderStatusID 2 and 7, the unsubmitted statuses the
        ''' table list counts) to the kitchen: they become status 1 with the server time as
        ''' SubmitOrderDateTime, and, when printOrder is True, go to the kitchen printers (plain
        ''' stand-in: one log line). A bill with nothing to send is left as it is. Then reloads the bill.
        ''' </summary>
        Public Function SubmitAndPrintProduct(ByVal printOrder As Boolean, ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal isFromFinalize As Boolean,
                                              ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select OrderDetailID, PrinterID From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                                "AND OrderStatusID In (2, 7) Order By OrderDetailID", transDetail.TransactionID, transDetail.ComputerID)
            If dt.Rows.Count > 0 Then
                Dim submitTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(_dbUtil, _conn)
                Dim ids As New List(Of String)
                For Each row As DataRow In dt.Rows
                    StubSql.Execute(_conn, "Update OrderDetailFront Set OrderStatusID = @p3, SubmitOrderDateTime = @p4 " & _
                                    "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                    transDetail.TransactionID, transDetail.ComputerID, row("OrderDetailID"), CInt(POSTypeClass.OrderStatus.SendToKitchen), submitTime)
                    ids.Add(row("OrderDetailID").ToString())
                Next
                If printOrder Then
                    StandInLog.Write("POSManageOrderModule.SubmitAndPrintProduct (kitchen print)", "TransactionID=" & transDetail.TransactionID, _
                                     "ComputerID=" & transDetail.ComputerID, "OrderDetailIDs=" & String.Join(",", ids), _
                                     "StaffID=" & If(staffData Is Nothing, 0, staffData.iStaffID))
                End If
            End If
            RefreshTransactionOrderAndDiscountDetail(transDetail)
            resultText = ""
            Return True
        End Function

        ''' <summary>Prints the bill's sent lines (status 1) to the kitchen again: plain stand-in, one log line.</summary>
        Public Sub ReprintOrder(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal reasonText As String, ByVal authorizeStaffID As Integer)
            Dim dt As DataTable = StubSql.Query(_conn, "Select OrderDetailID From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                                "AND OrderStatusID = @p2 Order By OrderDetailID", transDetail.TransactionID, transDetail.ComputerID, _
                                                CInt(POSTypeClass.OrderStatus.SendToKitchen))
            Dim ids As New List(Of String)
            For Each row As DataRow In dt.Rows
                ids.Add(row("OrderDetailID").ToString())
            Next
            StandInLog.Write("POSManageOrderModule.ReprintOrder (kitchen print)", "TransactionID=" & transDetail.TransactionID, _
                             "ComputerID=" & transDetail.ComputerID, "OrderDetailIDs=" & String.Join(",", ids), _
                             "AuthorizeStaffID=" & authorizeStaffID, "Reason=" & reasonText)
        End Sub

        Public Sub PrintChangeOrder(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer,
                                    ByVal functionID As Integer, ByVal orderIDList As String, ByVal staffID As Integer, ByVal staffCode As String,
                                    ByVal staffFirstName As String, ByVal staffLastName As String, ByVal reasonText As String, ByRef resultText As String)
            StandInLog.Write("POSManageOrderModule.PrintChangeOrder (kitchen print)", "TransactionID=" & transactionID, "ComputerID=" & computerID, _
                             "FromTableID=" & fromTableID, "ToTableID=" & toTableID, "OrderDetailIDs=" & orderIDList, "StaffID=" & staffID, "Reason=" & reasonText)
        End Sub

        Public Function GetNumberOfPrintNoInPrintJobOrder(ByVal groupOfOrderFromComputerID As String) As Integer
            ' Print jobs wait in the print manager, a stand-in that keeps none.
            StandInLog.Write("POSManageOrderModule.GetNumberOfPrintNoInPrintJobOrder (print manager)", "FromComputerIDs=" & groupOfOrderFromComputerID)
            Return 0
        End Function

        Public Function RedirectPrinter_SetKDSToTemporaryPrinter(ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean
            ' The shop's kitchen display jobs go to the printer from now on (one open KDS_RedirectPrinterHistory row).
            RedirectPrinter_ClearKDSTemporaryPrinter(resultText)
            StubSql.Execute(_conn, "Insert Into KDS_RedirectPrinterHistory(ShopID, ToPrinterID, RedirectStaffID, RedirectDateTime) Values(@p0, @p1, @p2, Now())", _
                            FrontUtil.clsUtilData.POSShopID, toPrinterID, FrontUtil.clsUtilData.POSStaffData.iStaffID)
            Return True
        End Function

        Public Function RedirectPrinter_ClearKDSTemporaryPrinter(ByRef resultText As String) As Boolean
            StubSql.Execute(_conn, "Update KDS_RedirectPrinterHistory Set ClearStaffID = @p1, ClearDateTime = Now() Where ShopID = @p0 AND ClearDateTime Is Null", _
                            FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSStaffData.iStaffID)
            resultText = ""
            Return True
        End Function

        Public Function RedirectPrinter_IsKDSRedirectToPrinter(ByRef redirectToPrinter As POSTypeClass.Data_RedirectPrinterTo) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select h.ToPrinterID, p.PrinterName From KDS_RedirectPrinterHistory h Left Join Printers p On p.PrinterID = h.ToPrinterID " & _
                                                "Where h.ShopID = @p0 AND h.ClearDateTime Is Null", FrontUtil.clsUtilData.POSShopID)
            redirectToPrinter = New POSTypeClass.Data_RedirectPrinterTo()
            If dt.Rows.Count = 0 Then Return False
            redirectToPrinter.PrinterID = CInt(dt.Rows(0)("ToPrinterID"))
            redirectToPrinter.PrinterName = If(IsDBNull(dt.Rows(0)("PrinterName")), "", CStr(dt.Rows(0)("PrinterName")))
            Return True
        End Function

        Public Function RedirectPrinter_GetLastKDSRedirectToPrinterID() As Integer
            ' The printer of the shop's latest redirect, cleared or not; 0 when there was none.
            Dim dt As DataTable = StubSql.Query(_conn, "Select ToPrinterID From KDS_RedirectPrinterHistory Where ShopID = @p0 Order By RedirectID Desc Limit 1", FrontUtil.clsUtilData.POSShopID)
            Return If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)(0)))
        End Function

        Public Sub InsertKDSRefreshDataForDisplayQueueAndSendMessage(ByVal transactionID As Integer, ByVal computerID As Integer)
            ' Telling the kitchen and queue display screens to refresh: devices, a plain stand-in.
            StandInLog.Write("POSManageOrderModule.InsertKDSRefreshDataForDisplayQueueAndSendMessage", "TransactionID=" & transactionID, "ComputerID=" & computerID)
        End Sub

        Public Function GetTransactionOrderAndProcessList(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal isInFrontTable As Boolean,
                                                          ByVal tableID As Integer, ByVal isListAllProcessDataInThisTable As Boolean,
                                                          ByRef orderAndProcessList As List(Of POSTypeClass.Data_OrderAndProcessDetail)) As Boolean
            ' The callers pass True when the bill is still in the front tables (see GetLastTransactionFromTableID).
            Dim suffix As String = If(isInFrontTable, "Front", "")
            Dim sql As String = "Select od.ProductID, od.Amount, od.SeatID, IfNull(op.ProcessStatus, 0) As ProcessStatus From OrderDetail" & suffix & " od " &
                "Left Join OrderProcessDetailFront op On op.TransactionID = od.TransactionID AND op.ComputerID = od.ComputerID AND op.OrderDetailID = od.OrderDetailID " &
                "Where (od.TransactionID = @p0 AND od.ComputerID = @p1) OR (@p2 = 1 AND op.TableID = @p3) Order By od.OrderDetailID"
            orderAndProcessList = New List(Of POSTypeClass.Data_OrderAndProcessDetail)
            For Each row As DataRow In StubSql.Query(_conn, sql, transactionID, computerID, If(isListAllProcessDataInThisTable, 1, 0), tableID).Rows
                orderAndProcessList.Add(New POSTypeClass.Data_OrderAndProcessDetail With {.iProductID = CInt(row("ProductID")), .fAmount = CDec(row("Amount")),
                                        .iSeatID = CInt(row("SeatID")), .iProcessStatus = CInt(row("ProcessStatus"))})
            Next
            Return True
        End Function

        Public Function GetCurrentNoProcessOrderForTableBarCodeID(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                  ByVal tableBarCodeID As Integer, ByVal isOnlyNotProcess As Boolean) As Integer
            ' Orders of a table barcode carry its ID as their seat.
            Dim orders As New List(Of POSTypeClass.Data_OrderAndProcessDetail)
            GetTransactionOrderAndProcessList(transactionID, computerID, True, 0, False, orders)
            Return CInt(orders.Where(Function(o) o.iSeatID = tableBarCodeID AndAlso (Not isOnlyNotProcess OrElse o.iProcessStatus = 0)).Sum(Function(o) o.fAmount))
        End Function

#End Region

#Region "Product search"

        Public Function SearchProductBarCode(ByVal searchBarCode As String, ByVal saleMode As Integer, ByVal displayPrice As Boolean,
                                             ByRef searchProductList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
            ' The product whose bar code is the one read; its price is shown only when asked for.
            Return SearchProducts("p.ProductBarCode = @p0", searchBarCode.Trim(), saleMode, displayPrice, searchProductList, resultText)
        End Function

        Private Function SearchProducts(ByVal condition As String, ByVal word As String, ByVal saleMode As Integer, ByVal displayPrice As Boolean,
                                        ByRef searchProductList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
            ' Products not deleted, with their main price for the sale mode on the sale date.
            Dim dt As DataTable = StubSql.Query(_conn, "Select p.ProductID, p.ProductCode, p.ProductName, pp.ProductPrice From Products p " & _
                "Left Join ProductPrice pp On pp.ProductID = p.ProductID AND pp.SaleMode = @p1 AND pp.MainPrice = 1 AND pp.FromDate <= @p2 AND pp.ToDate >= @p2 " & _
                "Where p.Deleted = 0 AND " & condition & " Order By p.ProductCode", word, saleMode, FrontUtil.clsUtilData.POSCurrentDate.Date)
            searchProductList = New List(Of POSTypeClass.Data_SearchProductDetail)
            For Each row As DataRow In dt.Rows
                searchProductList.Add(New POSTypeClass.Data_SearchProductDetail With {.ProductID = CInt(row("ProductID")), .ProductCode = row("ProductCode").ToString(),
                    .ProductName = row("ProductName").ToString(), .ProductPrice = If(displayPrice AndAlso Not IsDBNull(row("ProductPrice")), CDec(row("ProductPrice")), 0D)})
            Next
            resultText = If(dt.Rows.Count = 0, "ไม่พบสินค้า " & word, "")
            Return dt.Rows.Count > 0
        End Function

        Public Function SearchProductFromCodeAndName(ByVal searchWord As String, ByVal saleMode As Integer,
                                                     ByRef searchProductList As List(Of POSTypeClass.Data_SearchProductDetail), ByRef resultText As String) As Boolean
            ' Products whose code or name holds the word, with their prices.
            Return SearchProducts("(p.ProductCode Like Concat('%', @p0, '%') OR p.ProductName Like Concat('%', @p0, '%'))", searchWord.Trim(), saleMode, True, searchProductList, resultText)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The other-income dialog of a bill: its other incomes (lstIncome; choosing one puts it in the boxes), the
    ''' name (txtIncomeName) and amount (txtAmount, above 0) saved by btnSave as the chosen one or a new one, and btnClose.
    ''' </summary>
    Friend Class frmOtherIncome
        Inherits Form

        Friend WithEvents lstIncome As ListBox
        Friend WithEvents txtIncomeName As TextBox
        Friend WithEvents txtAmount As TextBox
        Friend WithEvents btnSave As Button
        Friend WithEvents btnClose As Button
        Private ReadOnly _orders As POSManageOrderModule
        Private ReadOnly _transDetail As POSTypeClass.Data_TransactionDetail
        Private _incomes As DataTable
        Public HasSaved As Boolean

        Public Sub New(ByVal orders As POSManageOrderModule, ByVal transDetail As POSTypeClass.Data_TransactionDetail)
            _orders = orders
            _transDetail = transDetail
            Me.Name = "frmOtherIncome"
            Me.Text = "Other income"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 300)
            lstIncome = New ListBox() With {.Name = "lstIncome", .Location = New Point(12, 12), .Size = New Size(396, 180)}
            txtIncomeName = New TextBox() With {.Name = "txtIncomeName", .Location = New Point(12, 204), .Size = New Size(266, 24)}
            txtAmount = New TextBox() With {.Name = "txtAmount", .Location = New Point(288, 204), .Size = New Size(120, 24)}
            btnSave = New Button() With {.Name = "btnSave", .Text = "Save", .Location = New Point(222, 256), .Size = New Size(90, 32)}
            btnClose = New Button() With {.Name = "btnClose", .Text = "Close", .DialogResult = DialogResult.OK, .Location = New Point(318, 256), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {lstIncome, txtIncomeName, txtAmount, btnSave, btnClose})
            Me.CancelButton = btnClose
            ShowIncomes()
        End Sub

        Private Sub ShowIncomes()
            _incomes = _orders.ListOtherIncome(_transDetail)
            lstIncome.Items.Clear()
            For Each row As DataRow In _incomes.Rows
                lstIncome.Items.Add(row("IncomeName").ToString() & "  " & CDec(row("IncomeAmount")).ToString("#,##0.00"))
            Next
        End Sub

        Private Sub lstIncome_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstIncome.SelectedIndexChanged
            If lstIncome.SelectedIndex < 0 Then Return
            txtIncomeName.Text = _incomes.Rows(lstIncome.SelectedIndex)("IncomeName").ToString()
            txtAmount.Text = CDec(_incomes.Rows(lstIncome.SelectedIndex)("IncomeAmount")).ToString("0.##")
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Dim amount As Decimal
            If txtIncomeName.Text.Trim() = "" OrElse Not Decimal.TryParse(txtAmount.Text, amount) OrElse amount <= 0 Then Return
            Dim incomeID As Integer = If(lstIncome.SelectedIndex < 0, 0, CInt(_incomes.Rows(lstIncome.SelectedIndex)("IncomeID")))
            _orders.SaveOtherIncome(_transDetail, incomeID, txtIncomeName.Text.Trim(), amount)
            HasSaved = True
            txtIncomeName.Text = ""
            txtAmount.Text = ""
            ShowIncomes()
        End Sub

    End Class

    ''' <summary>
    ''' The return dialog of ReturnProduct: the returnable lines (lstOrder), the amount to return
    ''' (nudAmount, up to what is left of the chosen line), btnOK and btnCancel.
    ''' </summary>
    Friend Class frmReturnProduct
        Inherits Form

        Friend WithEvents lstOrder As ListBox
        Friend WithEvents nudAmount As NumericUpDown
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _orders As DataTable

        Public Sub New(ByVal returnableOrders As DataTable)
            _orders = returnableOrders
            Me.Name = "frmReturnProduct"
            Me.Text = "Return product"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 300)
            lstOrder = New ListBox() With {.Name = "lstOrder", .Location = New Point(12, 12), .Size = New Size(396, 200)}
            For Each row As DataRow In _orders.Rows
                lstOrder.Items.Add(row("ProductName").ToString() & " x " & CDec(row("ReturnableAmount")).ToString("0.##"))
            Next
            nudAmount = New NumericUpDown() With {.Name = "nudAmount", .Location = New Point(12, 222), .Size = New Size(120, 24), .DecimalPlaces = 2, .Minimum = 0, .Maximum = 0}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(222, 256), .Size = New Size(90, 32)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(318, 256), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {lstOrder, nudAmount, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Private Sub lstOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstOrder.SelectedIndexChanged
            nudAmount.Maximum = If(lstOrder.SelectedIndex < 0, 0D, CDec(_orders.Rows(lstOrder.SelectedIndex)("ReturnableAmount")))
            nudAmount.Value = nudAmount.Maximum
        End Sub

        Public ReadOnly Property SelectedOrderID As Integer
            Get
                Return If(lstOrder.SelectedIndex < 0, 0, CInt(_orders.Rows(lstOrder.SelectedIndex)("OrderDetailID")))
            End Get
        End Property

        Public ReadOnly Property ReturnAmount As Decimal
            Get
                Return If(lstOrder.SelectedIndex < 0, 0D, nudAmount.Value)
            End Get
        End Property

    End Class

End Namespace
