' Stand-in for the maker's POSReprintAndVoidModule library: reprint and void of paid
' transactions and deposits, cloning a closed receipt into a new sale, and the paid-order
' listings, rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace POSReprintAndVoidModule

    ''' <summary>
    ''' Reprint/void service; src/ creates one per call on the shared CDBUtil and connection.
    ''' </summary>
    Public Class POSReprintAndVoid

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        ' OrderTransaction.TransactionStatusID: 2 and 11 are the paid receipts; a voided receipt gets 5
        ' (with 8, the statuses of sales that no longer stand, which DepositTransactionModule skips).
        Private Shared ReadOnly PaidStatus As Integer() = {2, 11}
        Private Const VoidedStatus As Integer = 5

        ''' <summary>Lets staff pick a paid receipt (frmSelectReceipt) and prints it again, recorded as a
        ''' receipt print (HistoryOfPrintBillDetail, function 4) under the authorizing staff.</summary>
        Public Sub ReprintTransaction(ByVal authorizeData As POSTypeClass.Data_POSAuthorize)
            Dim bill As DataRow = PickTransaction("Reprint receipt", PaidStatus, "Only a paid receipt can be reprinted.")
            If bill Is Nothing Then Return
            StandInLog.Write("POSReprintAndVoid.ReprintTransaction", "TransactionID=" & bill("TransactionID"), "ComputerID=" & bill("ComputerID"),
                             "AuthorizeStaffID=" & authorizeData.AuthorizeStaffID)
            POSDBSQLFront.POSManageTransactionHistory.InsertPrintBillHistory(_dbUtil, _conn, CInt(bill("TransactionID")), CInt(bill("ComputerID")), authorizeData.AuthorizeStaffID,
                FrontUtil.clsUtilData.POSComputerID, POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(_dbUtil, _conn), POSMySQL.POSControl.FrontFunctionEnum.PrintReceipt, authorizeData.AllReasonText)
        End Sub

        ''' <summary>Lets staff pick a paid receipt and voids it (status 5, void staff, time and reason, to be
        ''' exported again), in the real table and in the front copy it may still have; prints the void slip.</summary>
        Public Sub VoidTransaction(ByVal authorizeData As POSTypeClass.Data_POSAuthorize)
            Dim bill As DataRow = PickTransaction("Void receipt", PaidStatus, "Only a paid receipt can be voided.")
            If bill Is Nothing Then Return
            For Each table As String In {"OrderTransaction", "OrderTransactionFront"}
                StubSql.Execute(_conn, "Update " & table & " Set TransactionStatusID = @p2, VoidStaffID = @p3, VoidTime = Now(), UpdateDate = Now(), VoidReason = @p4, " &
                                "AlreadyExportToHQ = 0 Where TransactionID = @p0 AND ComputerID = @p1", bill("TransactionID"), bill("ComputerID"), VoidedStatus,
                                authorizeData.AuthorizeStaffID, authorizeData.AllReasonText)
            Next
            StandInLog.Write("POSReprintAndVoid.PrintVoidReceipt", "TransactionID=" & bill("TransactionID"), "ComputerID=" & bill("ComputerID"),
                             "AuthorizeStaffID=" & authorizeData.AuthorizeStaffID)
        End Sub

        ''' <summary>Voids a deposit: its receipt gets status 5 (void staff and time, to be exported again) and the
        ''' deposit status 4 (voided), under the current staff; prints the void slip.</summary>
        Public Sub VoidDepositTransaction(ByVal voidDeposit As POSTypeClass.Data_DepositTransactionDetail)
            Dim staffID As Integer = FrontUtil.clsUtilData.POSStaffData.iStaffID
            StubSql.Execute(_conn, "Update OrderTransaction Set TransactionStatusID = @p2, VoidStaffID = @p3, VoidTime = Now(), UpdateDate = Now(), AlreadyExportToHQ = 0 " &
                            "Where TransactionID = @p0 AND ComputerID = @p1", voidDeposit.iTransactionID, voidDeposit.iComputerID, VoidedStatus, staffID)
            StubSql.Execute(_conn, "Update DepositTransaction Set DepositStatus = 4, UpdateStaffID = @p2, UpdateDate = Now() Where TransactionID = @p0 AND ComputerID = @p1",
                            voidDeposit.iTransactionID, voidDeposit.iComputerID, staffID)
            StandInLog.Write("POSReprintAndVoid.PrintVoidDepositReceipt", "TransactionID=" & voidDeposit.iTransactionID, "ComputerID=" & voidDeposit.iComputerID)
        End Sub

        ''' <summary>Prints the deposit receipt again, recorded as a receipt print (HistoryOfPrintBillDetail) under the current staff.</summary>
        Public Sub ReprintDepositTransaction(ByVal reprintDeposit As POSTypeClass.Data_DepositTransactionDetail)
            StandInLog.Write("POSReprintAndVoid.ReprintDepositTransaction", "TransactionID=" & reprintDeposit.iTransactionID, "ComputerID=" & reprintDeposit.iComputerID)
            POSDBSQLFront.POSManageTransactionHistory.InsertPrintBillHistory(_dbUtil, _conn, reprintDeposit.iTransactionID, reprintDeposit.iComputerID, FrontUtil.clsUtilData.POSStaffData.iStaffID,
                FrontUtil.clsUtilData.POSComputerID, POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(_dbUtil, _conn), POSMySQL.POSControl.FrontFunctionEnum.PrintReceipt, "")
        End Sub

        ''' <summary>Lets staff pick a voided receipt whose orders the open bill takes (CloneOrderFromOtherTransaction):
        ''' newTransactionID/newComputerID come back as that receipt (0 when nothing was picked), saleOrderList
        ''' as its order IDs, isBackSale True when its sale date is before the current one.</summary>
        Public Sub CloneTransaction(ByVal saleMode As Integer, ByVal staffAuthorize As POSTypeClass.Data_POSAuthorize,
                                    ByRef newTransactionID As Integer, ByRef newComputerID As Integer,
                                    ByRef saleOrderList As String, ByRef isBackSale As Boolean)
            Dim bill As DataRow = PickTransaction("Create from void receipt", {VoidedStatus}, "Only a voided receipt can be copied.")
            If bill Is Nothing Then Return
            newTransactionID = CInt(bill("TransactionID"))
            newComputerID = CInt(bill("ComputerID"))
            saleOrderList = OrderIDs(newTransactionID, newComputerID)
            isBackSale = CDate(bill("SaleDate")) < FrontUtil.clsUtilData.POSCurrentDate
        End Sub

        ''' <summary>Lets staff pick a paid receipt whose products are changed; oldTransactionID comes back 0
        ''' when nothing was picked, orderList as its order IDs.</summary>
        Public Sub ChangeProductFromCloseTransaction(ByVal staffAuthorize As POSTypeClass.Data_POSAuthorize,
                                                     ByRef oldTransactionID As Integer, ByRef oldComputerID As Integer,
                                                     ByRef orderList As String)
            Dim bill As DataRow = PickTransaction("Change product from receipt", PaidStatus, "Only the products of a paid receipt can be changed.")
            If bill Is Nothing Then Return
            oldTransactionID = CInt(bill("TransactionID"))
            oldComputerID = CInt(bill("ComputerID"))
            orderList = OrderIDs(oldTransactionID, oldComputerID)
        End Sub

        ''' <summary>The closed bill (real table) the staff picks in frmSelectReceipt, Nothing on cancel;
        ''' a bill whose status is not one of allowedStatus is refused with refusedText.</summary>
        Private Function PickTransaction(ByVal title As String, ByVal allowedStatus As Integer(), ByVal refusedText As String) As DataRow
            Dim bill As DataRow
            Using dlg As New frmSelectReceipt(title, _conn)
                If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.SelectedBill Is Nothing Then Return Nothing
                bill = dlg.SelectedBill
            End Using
            If Not allowedStatus.Contains(CInt(bill("TransactionStatusID"))) Then Throw New InvalidOperationException(refusedText)
            Return bill
        End Function

        Private Function OrderIDs(ByVal transactionID As Integer, ByVal computerID As Integer) As String
            Return String.Join(", ", StubSql.Query(_conn, "Select OrderDetailID From OrderDetail Where TransactionID = @p0 AND ComputerID = @p1 Order By OrderDetailID",
                                                   transactionID, computerID).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        End Function

        Public Function RetrievePaymentDetailToPaidOrderDetailList(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                   ByVal isIncludePayment As Boolean) As List(Of POSTypeClass.Data_PaidOrderDetail)
            ' The bill's lines as shown once paid, with its payments only when asked for.
            Return DisplayPaidOrderDetailList(transactionID, computerID).FindAll(Function(d) isIncludePayment OrElse Not d.bIsPayment)
        End Function

        ''' <summary>
        ''' The lines of a bill as shown once paid: its orders that were not voided or cancelled, then its
        ''' payments, each a Data_PaidOrderDetail; read from the front tables while the bill is there, else
        ''' from the real ones that payment moves it to.
        ''' </summary>
        Public Function DisplayPaidOrderDetailList(ByVal transactionID As Integer, ByVal computerID As Integer) As List(Of POSTypeClass.Data_PaidOrderDetail)
            Dim result As New List(Of POSTypeClass.Data_PaidOrderDetail)
            Dim front As String = If(StubSql.Query(_conn, "Select TransactionID From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                   transactionID, computerID).Rows.Count > 0, "Front", "")
            Dim orders As DataTable = StubSql.Query(_conn, "Select od.OrderDetailID, od.ProductID, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, od.Amount, od.Price " & _
                                                    "From OrderDetail" & front & " od Left Join Products p On p.ProductID = od.ProductID " & _
                                                    "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID Not In (@p2, @p3) Order By od.OrderDetailID", _
                                                    transactionID, computerID, CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            For Each row As DataRow In orders.Rows
                result.Add(New POSTypeClass.Data_PaidOrderDetail With {.iOrderDetailID = CInt(row("OrderDetailID")), .iProductID = CInt(row("ProductID")), _
                           .szProductName = row("ProductName").ToString(), .fAmount = CDec(row("Amount")), .fTotalPrice = CDec(row("Amount")) * CDec(row("Price"))})
            Next
            Dim payments As DataTable = StubSql.Query(_conn, "Select PayTypeID, PayPrice From PayDetail" & front & " Where TransactionID = @p0 AND ComputerID = @p1 Order By PayDetailID", _
                                                      transactionID, computerID)
            For Each row As DataRow In payments.Rows
                result.Add(New POSTypeClass.Data_PaidOrderDetail With {.bIsPayment = True, .iPayTypeID = CInt(row("PayTypeID")), .fPayPrice = CDec(row("PayPrice"))})
            Next
            Return result
        End Function

        Public Function SearchTransactionListFromCustomerID(ByVal customerID As Integer, ByVal noOfRowForDisplay As Integer) As List(Of POSTypeClass.Data_PaidTransactionDetail)
            ' The customer's paid delivery bills, newest first, at most noOfRowForDisplay (payment stamps the delivery complete).
            Dim bills As DataTable = StubSql.Query(_conn, "Select ot.TransactionID, ot.ComputerID, ot.SaleDate, ot.ReceiptID, ot.TransactionName, ot.ReceiptPayPrice, ot.PaidTime " & _
                "From OrderTransaction ot Join OrderTransactionDeliveryDetail od On od.TransactionID = ot.TransactionID AND od.ComputerID = ot.ComputerID " & _
                "Where od.DeliveryCustomerID = @p0 AND ot.TransactionStatusID In (@p1, @p2) Order By ot.PaidTime DESC Limit @p3", _
                customerID, PaidStatus(0), PaidStatus(1), noOfRowForDisplay)
            Return bills.Rows.Cast(Of DataRow)().Select(Function(r) New POSTypeClass.Data_PaidTransactionDetail With {.iTransactionID = CInt(r("TransactionID")), _
                .iComputerID = CInt(r("ComputerID")), .dtSaleDate = CDate(r("SaleDate")), .iReceiptID = CInt(r("ReceiptID")), .szTransactionName = r("TransactionName").ToString(), _
                .fReceiptPayPrice = CDec(r("ReceiptPayPrice")), .dtPaidTime = If(IsDBNull(r("PaidTime")), Nothing, CDate(r("PaidTime")))}).ToList()
        End Function

    End Class

    ''' <summary>
    ''' The receipt picker: the closed bills of the shop (OrderTransaction) on the sale date chosen in dtpSaleDate
    ''' (the current one at first), in lstReceipt with their receipt number and status; btnOK, btnCancel.
    ''' </summary>
    Friend Class frmSelectReceipt
        Inherits Form

        Friend WithEvents dtpSaleDate As DateTimePicker
        Friend WithEvents lstReceipt As ListBox
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _conn As MySqlConnection
        Private _bills As New DataTable()

        Public Sub New(ByVal title As String, ByVal conn As MySqlConnection)
            _conn = conn
            Me.Name = "frmSelectReceipt"
            Me.Text = title
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 320)
            dtpSaleDate = New DateTimePicker() With {.Name = "dtpSaleDate", .Format = DateTimePickerFormat.Short, .Location = New Point(12, 12), .Size = New Size(150, 24)}
            lstReceipt = New ListBox() With {.Name = "lstReceipt", .Location = New Point(12, 44), .Size = New Size(396, 220)}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(222, 276), .Size = New Size(90, 32)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(318, 276), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {dtpSaleDate, lstReceipt, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            dtpSaleDate.Value = FrontUtil.clsUtilData.POSCurrentDate
            LoadBills()
        End Sub

        Private Sub dtpSaleDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpSaleDate.ValueChanged
            LoadBills()
        End Sub

        Private Sub LoadBills()
            _bills = StubSql.Query(_conn, "Select * From OrderTransaction Where ShopID = @p0 AND SaleDate = @p1 Order By ReceiptID, TransactionID, ComputerID",
                                   FrontUtil.clsUtilData.POSShopID, dtpSaleDate.Value.Date)
            lstReceipt.Items.Clear()
            For Each row As DataRow In _bills.Rows
                lstReceipt.Items.Add("Receipt " & row("ReceiptID").ToString() & "  Bill " & row("TransactionID").ToString() & "/" & row("ComputerID").ToString() &
                                     "  Status " & row("TransactionStatusID").ToString())
            Next
        End Sub

        Public ReadOnly Property SelectedBill As DataRow
            Get
                Return If(lstReceipt.SelectedIndex < 0, Nothing, _bills.Rows(lstReceipt.SelectedIndex))
            End Get
        End Property

    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSReprintVoidFunction
    End Class

    ''' <summary>Imported by src/POSMainManageTransaction.FastFoodAndDelivery.vb; nothing of it is called.</summary>
    Public Class POSReprintAndVoidTransactionModule
    End Class

End Namespace
