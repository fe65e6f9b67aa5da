' Stand-in for the maker's POSPaymentModule library: records the payment of what a transaction
' owes and closes it (payment dialog, fast and specific pay types, prepaid, finalize), rebuilt
' from its callers in src/. Only the members src/ calls are declared.
Namespace POSPaymentModule

    ''' <summary>
    ''' Payment service held by ClassGlobalVariable.clsPayment; built on the caller's CDBUtil and
    ''' open connection.
    ''' </summary>
    Public Class POSPayment

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _isFromWebService As Boolean

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
            _dbUtil = dbUtil
            _conn = conn
            _isFromWebService = isFromWebService
        End Sub

        ''' <summary>Payment dialog. Fills the payment list, the paying staff, and the receipt
        ''' options that FinalizeBill takes next (print receipt, number of internet-account slips).</summary>
        Public Function PayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                       ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                       ByRef paidStaffID As Integer, ByRef isPrintReceipt As Boolean,
                                       ByRef noPrintInternetAccount As Integer, ByRef payComplete As Boolean,
                                       ByRef resultText As String) As Boolean
            Return PayByDialog(transDetail, False, paymentDetailList, paidStaffID, isPrintReceipt, noPrintInternetAccount, payComplete, resultText)
        End Function

        Public Function StockOnlyPayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail,
                                                ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                ByRef paidStaffID As Integer, ByRef isPrintReceipt As Boolean,
                                                ByRef noPrintInternetAccount As Integer, ByRef payComplete As Boolean,
                                                ByRef resultText As String) As Boolean
            Return PayByDialog(transDetail, True, paymentDetailList, paidStaffID, isPrintReceipt, noPrintInternetAccount, payComplete, resultText)
        End Function

        Public Function FastPaymentBySpecificPayment(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal payTypeID As Integer,
                                                     ByVal payTypeData As POSTypeClass.PaymentDetail_Data,
                                                     ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                     ByRef isPrintReceipt As Boolean, ByRef noPrintInternetAccount As Integer,
                                                     ByRef resultText As String) As Boolean
            ' Pays all that is due with the caller's pay type, carrying its note and card details.
            Dim due As Decimal
            If Not AmountDue(transDetail, due, resultText) Then Return False
            Dim payType As DataTable = FrontUtil.clsUtilData.ListSpecificPaymentDataTable(_dbUtil, _conn, CStr(payTypeID))
            If payType.Rows.Count = 0 Then
                resultText = "Payment Not Found"
                Return False
            End If
            Dim pay As POSTypeClass.PaymentDetail_Data = If(payTypeData, New POSTypeClass.PaymentDetail_Data())
            SetPayment(pay, payTypeID, due, due)
            paymentDetailList = New List(Of POSTypeClass.PaymentDetail_Data) From {pay}
            isPrintReceipt = True
            noPrintInternetAccount = 0
            resultText = ""
            Return True
        End Function

        Public Function FastPayTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal cashPaymentAmount As Decimal,
                                           ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                           ByRef isPrintReceipt As Boolean, ByRef noPrintInternetAccount As Integer,
                                           ByRef resultText As String) As Boolean
            ' Cash for all that is due; the cash given (-1: none given) must cover it and its excess is the change.
            Dim due As Decimal
            If Not AmountDue(transDetail, due, resultText) Then Return False
            Dim received As Decimal = If(cashPaymentAmount < 0, due, cashPaymentAmount)
            If received < due Then
                resultText = "The cash given is less than the amount due."
                Return False
            End If
            Dim pay As New POSTypeClass.PaymentDetail_Data()
            SetPayment(pay, CashPayTypeID, due, received)
            paymentDetailList = New List(Of POSTypeClass.PaymentDetail_Data) From {pay}
            isPrintReceipt = True
            noPrintInternetAccount = 0
            resultText = ""
            Return True
        End Function

        Public Function PayByPreapaidTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByVal memberID As Integer,
                                                 ByVal payOption As Boolean, ByRef prepaidPreviousAmount As Decimal,
                                                 ByRef prepaidCurrentAmount As Decimal,
                                                 ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                 ByRef resultText As String) As Boolean
            ' Pays all that is due with the prepaid pay type (PayType.IsPrepaid) out of the member's balance (MemberPrepaid).
            Dim due As Decimal
            If Not AmountDue(transDetail, due, resultText) Then Return False
            Dim payType As DataTable = StubSql.Query(_conn, "Select PayTypeID From PayType Where IsPrepaid = 1 Order By PayTypeID")
            If payType.Rows.Count = 0 Then
                resultText = "Payment Not Found"
                Return False
            End If
            Dim balance As DataTable = StubSql.Query(_conn, "Select Balance From MemberPrepaid Where MemberID = @p0", memberID)
            prepaidPreviousAmount = If(balance.Rows.Count = 0, 0D, CDec(balance.Rows(0)(0)))
            If StubSql.Execute(_conn, "Update MemberPrepaid Set Balance = Balance - @p1 Where MemberID = @p0 AND Balance >= @p1", memberID, due) = 0 Then
                prepaidCurrentAmount = prepaidPreviousAmount
                resultText = "The prepaid balance is less than the amount due."
                Return False
            End If
            prepaidCurrentAmount = CDec(StubSql.Query(_conn, "Select Balance From MemberPrepaid Where MemberID = @p0", memberID).Rows(0)(0))
            Dim pay As New POSTypeClass.PaymentDetail_Data()
            SetPayment(pay, CInt(payType.Rows(0)(0)), due, due)
            paymentDetailList = New List(Of POSTypeClass.PaymentDetail_Data) From {pay}
            resultText = ""
            Return True
        End Function

        Public Function FinalizeTransaction(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal closeSessionID As Integer,
                                            ByVal cashierComputerID As Integer, ByVal payFromComputerID As Integer, ByVal paidStaffID As Integer,
                                            ByVal paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                            ByRef payResult As POSTypeClass.Data_PaymentResult, ByRef resultText As String) As Boolean
            ' Records the payment rows and closes the bill as paid with the next receipt number of the
            ' cashier computer's sale document (type 8) for the month of the sale date.
            Dim staffID As Integer = If(paidStaffID <> 0, paidStaffID, FrontUtil.clsUtilData.POSStaffData.iStaffID)
            Dim saleDate As Date = CDate(StubSql.Query(_conn, "Select SaleDate From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                       transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            Dim receiptID As Integer = CInt(StubSql.Query(_conn, "Select Coalesce(Max(ReceiptID), 0) + 1 From (Select ReceiptID, CloseComputerID, DocType, ReceiptYear, ReceiptMonth " & _
                "From OrderTransactionFront Union All Select ReceiptID, CloseComputerID, DocType, ReceiptYear, ReceiptMonth From OrderTransaction) r " & _
                "Where CloseComputerID = @p0 AND DocType = @p1 AND ReceiptYear = @p2 AND ReceiptMonth = @p3", cashierComputerID, SaleDocType, saleDate.Year, saleDate.Month).Rows(0)(0))
            Dim sqlTrans As MySqlTransaction = _conn.BeginTransaction()
            Try
                StubSql.Execute(_conn, "Delete From PayDetailFront Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID)
                For i As Integer = 0 To paymentDetailList.Count - 1
                    Dim pay As POSTypeClass.PaymentDetail_Data = paymentDetailList(i)
                    StubSql.Execute(_conn, "Insert Into PayDetailFront(TransactionID, ComputerID, PayDetailID, PayTypeID, PayPrice, CashChange, PaidBy) " & _
                                    "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6)", transDetail.TransactionID, transDetail.ComputerID, i + 1, pay.PayTypeID, _
                                    pay.PayPrice, pay.CashChange, pay.PaidBy)
                Next
                StubSql.Execute(_conn, "Update OrderTransactionFront Set TransactionStatusID = @p2, DocType = @p3, ReceiptYear = @p4, ReceiptMonth = @p5, " & _
                                "ReceiptID = @p6, CloseComputerID = @p7, PaidTime = @p8, PaidStaffID = @p9, SessionID = @p10, ReceiptTotalAmount = @p11, " & _
                                "ReceiptPayPrice = @p12 Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID, _
                                If(transDetail.IsOtherReceipt, 11, 2), SaleDocType, saleDate.Year, saleDate.Month, receiptID, cashierComputerID, _
                                POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(_dbUtil, _conn), staffID, closeSessionID, _
                                transDetail.TransactionSummary.fTotalProductAmount, transDetail.TransactionSummary.fGrandTotalPrice)
                InsertOrderDiscountDetailForPaidTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
                sqlTrans.Commit()
            Catch ex As Exception
                sqlTrans.Rollback()
                resultText = ex.ToString()
                Return False
            End Try
            Dim header As DataTable = StubSql.Query(_conn, "Select DocumentTypeHeader From DocumentType Where DocumentTypeID = @p0 AND LangID = 1 AND ShopID = 0 " & _
                                                    "AND ComputerID In (@p1, 0) Order By ComputerID Desc", SaleDocType, cashierComputerID)
            payResult.szReceiptNo = pRoMiSeUtil.pRoMiSeUtil.GetReceiptHeader(If(header.Rows.Count = 0, "", header.Rows(0)(0).ToString()), saleDate.Year, saleDate.Month, CStr(receiptID))
            payResult.iPaidStaffID = staffID
            resultText = ""
            Return True
        End Function

        Public Sub InsertOrderDiscountDetailForPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            ' One discount-detail row for each order the paid bill counts (not void or cancelled).
            StubSql.Execute(_conn, "Delete From OrderDiscountDetailFront Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
            StubSql.Execute(_conn, "Insert Into OrderDiscountDetailFront(TransactionID, ComputerID, OrderDetailID) Select TransactionID, ComputerID, OrderDetailID " & _
                            "From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID Not In (@p2, @p3)", transactionID, computerID, _
                            CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            resultText = ""
        End Sub

        Public Function OrderWebAPI_CalculateAllDataForCloseTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
            ' A web order paid on the web: its receipt totals and discount-detail rows as FinalizeTransaction writes them;
            ' the payment is complete when its payment rows cover the grand total.
            Dim due As Decimal
            If Not AmountDue(transDetail, due, resultText) Then Return False
            Dim paid As Decimal = CDec(StubSql.Query(_conn, "Select Coalesce(Sum(PayPrice), 0) From PayDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                     transDetail.TransactionID, transDetail.ComputerID).Rows(0)(0))
            StubSql.Execute(_conn, "Update OrderTransactionFront Set ReceiptTotalAmount = @p2, ReceiptPayPrice = @p3 Where TransactionID = @p0 AND ComputerID = @p1", _
                            transDetail.TransactionID, transDetail.ComputerID, transDetail.TransactionSummary.fTotalProductAmount, due)
            InsertOrderDiscountDetailForPaidTransaction(transDetail.TransactionID, transDetail.ComputerID, resultText)
            transDetail.IsPaymentComplete = (paid >= due)
            Return True
        End Function

        Private Const CashPayTypeID As Integer = 1
        ' Sale receipt document type (the one end of day falls back to).
        Private Const SaleDocType As Integer = 8

        ''' <summary>What the bill owes; False when the bill is not in the front tables.</summary>
        Private Function AmountDue(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByRef due As Decimal, ByRef resultText As String) As Boolean
            Dim dt As DataTable = StubSql.Query(_conn, "Select TransactionStatusID From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                                transDetail.TransactionID, transDetail.ComputerID)
            If dt.Rows.Count = 0 Then
                resultText = "This bill is not found."
                Return False
            End If
            due = transDetail.TransactionSummary.fGrandTotalPrice
            Return True
        End Function

        ''' <summary>A payment of all that is due; cash opens the drawer and gives change from what was received.</summary>
        Private Shared Sub SetPayment(ByVal pay As POSTypeClass.PaymentDetail_Data, ByVal payTypeID As Integer, ByVal due As Decimal, ByVal received As Decimal)
            pay.PayTypeID = payTypeID
            pay.PayPrice = due
            If payTypeID = CashPayTypeID Then
                pay.CashChange = received - due
                pay.IsOpenDrawer = True
                pay.IsDisplayCashChange = True
            End If
        End Sub

        ''' <summary>frmPOSPayment over the pay types of the normal or the stock-only payment (PayType.IsStockOnly).</summary>
        Private Function PayByDialog(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal isStockOnly As Boolean,
                                     ByRef paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data), ByRef paidStaffID As Integer,
                                     ByRef isPrintReceipt As Boolean, ByRef noPrintInternetAccount As Integer, ByRef payComplete As Boolean,
                                     ByRef resultText As String) As Boolean
            Dim due As Decimal
            If Not AmountDue(transDetail, due, resultText) Then Return False
            Dim payTypes As DataTable = StubSql.Query(_conn, "Select PayTypeID, PayTypeName From PayType Where IsStockOnly = @p0 Order By PayTypeID", If(isStockOnly, 1, 0))
            Using dlg As New frmPOSPayment(due, payTypes)
                payComplete = (dlg.ShowDialog() = DialogResult.OK)
                If payComplete Then
                    Dim pay As New POSTypeClass.PaymentDetail_Data()
                    SetPayment(pay, CInt(payTypes.Rows(dlg.cboPayType.SelectedIndex)("PayTypeID")), due, dlg.Received)
                    paymentDetailList = New List(Of POSTypeClass.PaymentDetail_Data) From {pay}
                    paidStaffID = FrontUtil.clsUtilData.POSStaffData.iStaffID
                    isPrintReceipt = dlg.chkPrintReceipt.Checked
                    noPrintInternetAccount = 0
                End If
            End Using
            resultText = ""
            Return True
        End Function

    End Class

    ''' <summary>
    ''' The pay dialog: the amount due (lblDue), the pay type (cboPayType), the amount received (txtReceived,
    ''' the amount due to start with; it must cover what is due), chkPrintReceipt, btnPay and btnCancel.
    ''' </summary>
    Friend Class frmPOSPayment
        Inherits Form

        Friend WithEvents lblDue As Label
        Friend WithEvents lblMessage As Label
        Friend WithEvents cboPayType As ComboBox
        Friend WithEvents txtReceived As TextBox
        Friend WithEvents chkPrintReceipt As CheckBox
        Friend WithEvents btnPay As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _due As Decimal
        Friend Received As Decimal

        Public Sub New(ByVal due As Decimal, ByVal payTypes As DataTable)
            _due = due
            Me.Text = "Payment"
            Me.Name = "frmPOSPayment"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(420, 250)
            Me.Font = New Font("Tahoma", 11.25!, FontStyle.Regular, GraphicsUnit.Point)
            lblDue = New Label() With {.Name = "lblDue", .Text = "Amount due " & due.ToString("#,##0.00"), .Location = New Point(16, 12), .Size = New Size(388, 26)}
            cboPayType = New ComboBox() With {.Name = "cboPayType", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(140, 48), .Size = New Size(264, 26)}
            For Each row As DataRow In payTypes.Rows
                cboPayType.Items.Add(row("PayTypeName").ToString())
            Next
            If cboPayType.Items.Count > 0 Then cboPayType.SelectedIndex = 0
            txtReceived = New TextBox() With {.Name = "txtReceived", .Text = due.ToString("0.00"), .Location = New Point(140, 86), .Size = New Size(264, 26)}
            chkPrintReceipt = New CheckBox() With {.Name = "chkPrintReceipt", .Text = "Print receipt", .Checked = True, .Location = New Point(140, 122), .Size = New Size(264, 26)}
            lblMessage = New Label() With {.Name = "lblMessage", .Location = New Point(16, 154), .Size = New Size(388, 26)}
            btnPay = New Button() With {.Name = "btnPay", .Text = "Pay", .Location = New Point(110, 196), .Size = New Size(90, 36)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(220, 196), .Size = New Size(90, 36)}
            Me.Controls.Add(New Label() With {.Text = "Pay type", .Location = New Point(16, 50), .Size = New Size(120, 26)})
            Me.Controls.Add(New Label() With {.Text = "Received", .Location = New Point(16, 88), .Size = New Size(120, 26)})
            Me.Controls.AddRange(New Control() {lblDue, cboPayType, txtReceived, chkPrintReceipt, lblMessage, btnPay, btnCancel})
            Me.AcceptButton = btnPay
            Me.CancelButton = btnCancel
        End Sub

        Private Sub btnPay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPay.Click
            ' Stays open until a pay type is chosen and what is received covers what is due.
            If cboPayType.SelectedIndex < 0 OrElse Not Decimal.TryParse(txtReceived.Text, Received) OrElse Received < _due Then
                lblMessage.Text = "Choose a pay type and receive at least the amount due."
                Return
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class Payment
    End Class

End Namespace
