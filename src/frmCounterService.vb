' Looks up a counter-service invoice by number through a web-service call, shows its header and
' order lines, and then settles it as a POS sale. Search fills the shared currentInvoiceDetail
' field, and the pay step reads it; pay will not run until a search has filled InvoiceNo. Payment
' creates a POS transaction and adds one order line that carries the invoice's net price. It then
' records the invoice and its lines inside a database transaction, and finally pays, prints and
' completes the sale. The failure branches that follow creation of the POS transaction call
' DeleteAllFastFoodAndRetailOrder to remove the orders already added.
Imports POSCAsianFeature.POSCACFeature
Imports POSCAsianFeature
Imports POSTypeClass
Imports FrontUtil

Friend Class frmCounterService
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Global context received in the constructor; every database call, the POS connection and the
    ''' order manager come from it.
    ''' </summary>
    Dim clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Base form size, scaled to the current screen resolution in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 900
    Private Const FORM_HEIGHT As Integer = 554

    ''' <summary>
    ''' Sub-item indexes of the invoice list view. Index 0 is the item's own text, which is left
    ''' empty under the chdOrderNo column, so the data columns start at 1.
    ''' </summary>
    Const POSITION_SERVICETYPE As Integer = 1
    Const POSITION_DETAIL As Integer = 2
    Const POSITION_AMOUNT As Integer = 3
    Const POSITION_PRICEPERUNIT As Integer = 4
    Const POSITION_DISCOUNT As Integer = 5
    Const POSITION_TOTALPRICE As Integer = 6

    ''' <summary>
    ''' POS transaction being built for the payment. It is created in Load, filled by
    ''' CreateNewTransactionForFastFood, and then passed through the add, pay, print and complete
    ''' steps.
    ''' </summary>
    Dim transDetail As Data_TransactionDetail
    ''' <summary>
    ''' Invoice last loaded by search or by the JSON test. It is Nothing after a failed search or a
    ''' finished payment, which makes the pay guard refuse.
    ''' </summary>
    Dim currentInvoiceDetail As GARLARIA_InvoiceDetail

    ''' <summary>
    ''' The captions are set before sizing. The group box gets its own adjustment call besides the
    ''' call for the whole form.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        InitializeComponent()
        clsVariable = clsGlobalVariable

        ' Set Form Control Property
        SetControlPropertyInForm()

        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))

        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(grbAddOtherIncome)
    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub

    Private Sub SetTextInControl()
        lblInvoiceNo.Text = "Invoice No."
        lblCustomerName.Text = "ชื่อ"
        lblBusinessPlace.Text = "Business Place"
        lblTaxID.Text = "Tax ID"
        lblTelephone.Text = "Telephone"
        lblInvoiceDate.Text = "วันที่ Invoice"
        lblTotalPrice.Text = "จำนวนเงินทั้งหมด :"
        lblInvoiceDetail.Text = "รายละเอียด"

        chdOrderNo.Text = ""
        chdServiceType.Text = "Service Type"
        chdOrderDetail.Text = "รายละเอียด"
        chdAmount.Text = "จำนวน"
        chdPricePerUnit.Text = "ราคาต่อหน่วย"
        chdDiscount.Text = "ส่วนลด"
        chdTotalPrice.Text = "ราคารวม"

        xcmdSearchInvoice.Text = "ค้นหา"
        xcmdPayInvoice.Text = "จ่ายเงิน"
        cmdClose.Text = "Close"
        lblHeader.Text = "Counter Service"
        Me.Text = "Counter Service - จ่ายเงิน Invoice "
    End Sub

    ''' <summary>
    ''' Builds one row from an invoice order line. A new ListViewItem already holds sub-item 0, so
    ''' the six values added here land at indexes 1 to 6, matching the POSITION_ constants.
    ''' </summary>
    Private Sub InsertInvoiceOrderDetailIntoTableListview(ByVal serviceType As String, ByVal orderDetail As String, ByVal amount As Decimal, ByVal pricePerUnit As Decimal, ByVal discount As Decimal, ByVal totalPrice As Decimal)
        Dim lvi As New ListViewItem
        lvi.SubItems.Add(serviceType)
        lvi.SubItems.Add(orderDetail)
        lvi.SubItems.Add(Format(amount, clsUtilData.StringFormat_Amount))
        lvi.SubItems.Add(Format(pricePerUnit, clsUtilData.StringFormat_Price))
        lvi.SubItems.Add(Format(discount, clsUtilData.StringFormat_Price))
        lvi.SubItems.Add(Format(totalPrice, clsUtilData.StringFormat_Price))

        lvwInvoiceOrderDetail.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' Resets only the on-screen fields and list. currentInvoiceDetail is left as it is, so callers
    ''' decide whether the loaded invoice is dropped.
    ''' </summary>
    Private Sub ClearAllDataInTextBox()
        txtInvoiceNo.Text = ""
        txtCustomerName.Text = ""
        txtBusinessPlace.Text = ""
        txtTelephone.Text = ""
        txtTaxID.Text = ""
        txtInvoiceDate.Text = ""
        txtTotalPrice.Text = ""

        lvwInvoiceOrderDetail.Items.Clear()
        txtInvoiceNo.Select()
    End Sub

    ''' <summary>
    ''' Fetches the invoice from the web service into a fresh currentInvoiceDetail. On failure it
    ''' shows and logs the error; on success it replaces the header fields and the list.
    ''' </summary>
    Private Sub SearchInvoicDetail()
        If txtInvoiceNo.Text = "" Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่หมายเลข Invoice No. ก่อน", "Invalid Data", MessageBoxIcon.Exclamation)
            txtInvoiceNo.Select()
            Exit Sub
        End If

        currentInvoiceDetail = New GARLARIA_InvoiceDetail
        Dim ErrMsg As String = ""
        ' The number is trimmed for the lookup only. The untrimmed text is what appears in the
        ' logged message.
        If GetCounterServiceInvoiceDetailFromWebService(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(txtInvoiceNo.Text), currentInvoiceDetail, ErrMsg) = False Then
            ' Clearing the field here blocks payment. The header fields and rows from an earlier
            ' search stay on screen but cannot be paid.
            currentInvoiceDetail = Nothing
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrMsg, "Invalid Data", MessageBoxIcon.Exclamation)
            txtInvoiceNo.Select()
            ' The prefix is added after the dialog, so the user sees the service's raw message
            ' while the error log gets the invoice number.
            ErrMsg = "Error When Search Invoice Detail For '" & txtInvoiceNo.Text & "' :" & ErrMsg
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, ErrMsg)
        Else
            ' The box takes the invoice number as returned by the service rather than as typed.
            txtInvoiceNo.Text = currentInvoiceDetail.InvoiceNo
            txtCustomerName.Text = currentInvoiceDetail.CustomerName
            txtBusinessPlace.Text = currentInvoiceDetail.BusinessPlace
            txtTelephone.Text = currentInvoiceDetail.ContactTelephone
            txtTaxID.Text = currentInvoiceDetail.TaxID
            txtInvoiceDate.Text = Format(currentInvoiceDetail.InvoiceDate, clsUtilData.StringFormat_Date)
            txtTotalPrice.Text = Format(currentInvoiceDetail.NetPrice, clsUtilData.StringFormat_Price)

            ' The list is cleared before refilling so lines from a previous invoice do not pile
            ' up.
            lvwInvoiceOrderDetail.Items.Clear()
            Dim iOrder As Integer
            For iOrder = 0 To currentInvoiceDetail.InvoiceOrderList.Count - 1
                Dim objOrder As GARLARIA_InvoiceOrderDetail = currentInvoiceDetail.InvoiceOrderList(iOrder)
                InsertInvoiceOrderDetailIntoTableListview(objOrder.ServiceType, objOrder.PaymentDetail, objOrder.Amount, objOrder.PricePerUnit, objOrder.Discount, objOrder.TotalPrice)
            Next
        End If
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub xcmdSearchInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSearchInvoice.Click
        SearchInvoicDetail()
    End Sub

    ''' <summary>
    ''' InvoiceID is set to -1 until payment assigns a real ID. No InvoiceNo is set here, so paying
    ''' before a search is refused.
    ''' </summary>
    Private Sub frmCounterService_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        transDetail = New Data_TransactionDetail
        currentInvoiceDetail = New GARLARIA_InvoiceDetail
        currentInvoiceDetail.InvoiceID = -1

        ClearAllDataInTextBox()
        txtInvoiceNo.Select()
    End Sub

    ''' <summary>
    ''' The order of steps matters. The POS transaction must exist before the invoice order line is
    ''' added, the invoice rows are saved before payment, and the saved rows are deleted again if
    ''' payment fails.
    ''' </summary>
    Private Sub PaymentInvoiceProcess()
        If currentInvoiceDetail Is Nothing OrElse String.IsNullOrEmpty(currentInvoiceDetail.InvoiceNo) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("กรุณาค้นหา Invoice ก่อน", "Invalid Data", MessageBoxIcon.Exclamation)
            txtInvoiceNo.Select()
            Exit Sub
        End If
        ' Only the first mapping row is used; it gives the POS product that stands for any
        ' invoice.
        Dim dtMapping As DataTable = CACSQL.GetMappingInvoiceProduct(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' Stops before any transaction is created, so nothing needs undoing here.
        If dtMapping.Rows.Count = 0 Then POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("ไม่พบการตั้งค่าสินค้าของระบบ POS กับ Invoice Detail กรุณาตรวจสอบข้อมูลก่อน", "Invalid Data", MessageBoxIcon.Exclamation) : Exit Sub

        Dim ErrMsg As String = ""
        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("GARLARIA Counter Service - Add New Transaction", "")
        If TransactionModule.CreateNewTransactionForFastFood(clsVariable, 1, currentInvoiceDetail.CustomerName, 0, 1, transDetail, ErrMsg) = False Then POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrMsg, "Invalid Data", MessageBoxIcon.Exclamation) : Exit Sub
        transDetail.TransactionAddtionalType = 1
        ' The database update runs only when the order transaction table has that column; the
        ' in-memory field is set either way.
        If pRoMiSeUtil.pRoMiSeUtil.HasFieldInDataTable(clsUtilData.dtOrderTransactionField, "TransactionAdditionalType") = True Then POSTransactionSQL.UpdateTransactionAdditionalType(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 1)
        ' Fills the empty alternate name with the main product name so the add call below gets a
        ' value instead of DBNull.
        If IsDBNull(dtMapping.Rows(0).Item("ProductName1")) = True Then dtMapping.Rows(0).Item("ProductName1") = dtMapping.Rows(0).Item("ProductName")
        Dim clsProductExpire As ProductEnableExpireForAdd_Data = ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(dtMapping.Rows(0))

        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("GARLARIA Counter Service - Add Invoice Order Into Transaction", "")

        ' The whole invoice becomes a single line with quantity 1 priced at NetPrice. For example,
        ' an invoice of three services netting 1,500.00 adds one line of 1 x 1,500.00 for the
        ' mapped product.
        If clsVariable.clsManageOrder.GARLARIA_AddInvoiceOrder(dtMapping.Rows(0).Item("ProductID"), dtMapping.Rows(0).Item("ProductCode"), dtMapping.Rows(0).Item("ProductName"), dtMapping.Rows(0).Item("ProductName1"), dtMapping.Rows(0).Item("VATType"), New Decimal(1), currentInvoiceDetail.NetPrice, transDetail, ErrMsg) = False Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrMsg, "Invalid Data", MessageBoxIcon.Exclamation)
            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, transDetail, ErrMsg)
            Exit Sub
        End If

        Dim clsPaidStaff As Data_PaymentResult = New Data_PaymentResult
        ' Table information is read before the transaction begins and is handed to every order-row
        ' insert.
        Dim dtInvoiceDetail As DataTable = POSDBSQLFront.POSUtilSQL.GetTableInfo(clsVariable.POSDBUtil, clsVariable.POSConn, "GARLARIA_CounterService_InvoiceOrderDetail")
        ' The server's time is read once so that the stored pay date and the date given to
        ' CompleteTransaction are the same.
        Dim InvoicePayDateForMySQL As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        ' Generating the invoice ID and inserting the header and its lines share this transaction,
        ' so they are committed or rolled back together.
        Dim clsMySQLTransaction As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            currentInvoiceDetail.InvoiceProductLevelID = clsUtilData.POSShopID
            ' The shop ID serves as the product level, and the new invoice ID is drawn within that
            ' level.
            currentInvoiceDetail.InvoiceID = CACSQL.GetNewCounterServiceID(clsVariable.POSDBUtil, clsVariable.POSConn, clsMySQLTransaction, currentInvoiceDetail.InvoiceProductLevelID)

            CACSQL.AddCounterServiceInvoiceDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsMySQLTransaction,
                   currentInvoiceDetail.InvoiceID, currentInvoiceDetail.InvoiceProductLevelID,
                   transDetail.TransactionID, transDetail.ComputerID, clsUtilData.POSCurrentSessionID, clsUtilData.POSComputerID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate),
                   currentInvoiceDetail.InvoiceNo, currentInvoiceDetail.CustomerName, currentInvoiceDetail.BusinessPlace, currentInvoiceDetail.TaxID, currentInvoiceDetail.ContactEMail, currentInvoiceDetail.ContactTelephone,
           pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(currentInvoiceDetail.InvoiceDate), currentInvoiceDetail.NetPrice, clsUtilData.POSStaffData.iStaffID, InvoicePayDateForMySQL)

            Dim iOrder As GARLARIA_InvoiceOrderDetail
            ' One detail row is written for each invoice order line, all under the same InvoiceID
            ' and level.
            For Each iOrder In currentInvoiceDetail.InvoiceOrderList
                CACSQL.AddCounterServiceInvoiceOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsMySQLTransaction, dtInvoiceDetail,
                                                           currentInvoiceDetail.InvoiceID, currentInvoiceDetail.InvoiceProductLevelID, iOrder.OrderID,
                                                           iOrder.ServiceType, iOrder.PaymentDetail, iOrder.Amount, iOrder.PricePerUnit,
                                                           iOrder.SubTotal, iOrder.Discount, iOrder.TotalPrice, iOrder.IsPrintInReceipt)
            Next
            clsMySQLTransaction.Commit()
        Catch ex As Exception
            ' After rolling back, the POS orders added earlier are deleted too, so the transaction
            ' does not keep a line for an invoice that was never stored.
            clsMySQLTransaction.Rollback()
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Invalid Data", MessageBoxIcon.Exclamation)
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error When Add GARLARIA Counter Service : " & ex.ToString)
            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, transDetail, ErrMsg)
            Exit Sub
        End Try

        Dim bIsDetailPayment As Boolean
        ' The committed invoice rows are already saved at this point, so a failed payment has to
        ' remove them explicitly.
        If TransactionModule.PayTransactionProcess(clsVariable, True, 0, New PaymentDetail_Data, transDetail, clsPaidStaff, bIsDetailPayment, ErrMsg) = False Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrMsg, "Invalid Data", MessageBoxIcon.Exclamation)
            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, transDetail, ErrMsg)
            ' This delete runs outside the database transaction, because that transaction was
            ' already committed.
            CACSQL.DeleteCounterServiceInvoiceDetail(clsVariable.POSDBUtil, clsVariable.POSConn, currentInvoiceDetail.InvoiceID, currentInvoiceDetail.InvoiceProductLevelID)
        Else
            ' A print failure only shows a message; the transaction is still completed.
            If TransactionModule.PrintReceiptAfterFinalizeTransaction(clsVariable, transDetail, clsPaidStaff, True, ErrMsg) = False Then POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrMsg, "Invalid Data", MessageBoxIcon.Exclamation)
            TransactionModule.CompleteTransaction(clsVariable, transDetail, InvoicePayDateForMySQL)
            ' Dropping the invoice makes a second click on Pay hit the guard instead of paying
            ' twice.
            currentInvoiceDetail = Nothing
            ClearAllDataInTextBox()
        End If
    End Sub

    Private Sub xcmdPayInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdPayInvoice.Click
        PaymentInvoiceProcess()
    End Sub

    Private Sub txtInvoiceNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInvoiceNo.KeyPress
        Select Case e.KeyChar
            ' Enter (character 13) in the invoice box runs the same search as the button.
            Case ChrW(13)
                SearchInvoicDetail()
        End Select
    End Sub

    ''' <summary>
    ''' Builds the invoice from the two test text boxes instead of the web service, then fills the
    ''' screen the same way a successful search does. It runs only when the order text is not blank.
    ''' </summary>
    Private Sub cmdTestJSon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestJSon.Click
        If Trim(txtTestJsonInvoiceOrder.Text) = "" Then Exit Sub

        currentInvoiceDetail = New GARLARIA_InvoiceDetail
        POSCACFeature.SendCounterServiceTextToJSon(txtTestJSonInvoice.Text, txtTestJsonInvoiceOrder.Text, currentInvoiceDetail)
        Dim ErrMsg As String = ""

        txtInvoiceNo.Text = currentInvoiceDetail.InvoiceNo
        txtCustomerName.Text = currentInvoiceDetail.CustomerName
        txtBusinessPlace.Text = currentInvoiceDetail.BusinessPlace
        txtTelephone.Text = currentInvoiceDetail.ContactTelephone
        txtTaxID.Text = currentInvoiceDetail.TaxID
        txtInvoiceDate.Text = Format(currentInvoiceDetail.InvoiceDate, clsUtilData.StringFormat_Date)
        txtTotalPrice.Text = Format(currentInvoiceDetail.NetPrice, clsUtilData.StringFormat_Price)

        lvwInvoiceOrderDetail.Items.Clear()
        Dim iOrder As Integer
        For iOrder = 0 To currentInvoiceDetail.InvoiceOrderList.Count - 1
            Dim objOrder As GARLARIA_InvoiceOrderDetail = currentInvoiceDetail.InvoiceOrderList(iOrder)
            InsertInvoiceOrderDetailIntoTableListview(objOrder.ServiceType, objOrder.PaymentDetail, objOrder.Amount, objOrder.PricePerUnit, objOrder.Discount, objOrder.TotalPrice)
        Next
    End Sub
End Class
