' Turns deposit records from the database into in-memory detail objects, and moves a normal sale
' transaction into deposit tables when it is paid as a deposit. It also keeps the
' deposit-to-product order line of a pickup transaction in step with the deposit price, and opens
' a new transaction from an existing deposit. The module keeps no state of its own: shared data
' comes through ClassGlobalVariable (connection, DB helper, order manager) and the clsUtilData
' settings. The payment path marks orders in the database first, then adds the deposit product
' order, then writes the deposit header, then copies the transaction inside a serializable
' transaction. Each failing step undoes the order-status and product-set marks before returning
' False.
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSDBSQLFront
Imports TransferTransAndGenSaleDoc

Module DepositTransactionModule

    ''' <summary>
    ''' Builds a fresh list with one detail object per row, in row order; an empty table gives an
    ''' empty list and True.
    ''' </summary>
    Friend Function Deposit_InsertDataIntoDepositList(ByVal clsVariable As ClassGlobalVariable, ByVal dtDepositData As DataTable, ByRef depositTransactionList As List(Of Data_DepositTransactionDetail), ByRef resultText As String) As Boolean
        ' This instance is only a placeholder, because the called function assigns a new object to
        ' its ByRef argument on every row, so each list entry is a separate object.
        Dim depositData As Data_DepositTransactionDetail = New Data_DepositTransactionDetail()
        depositTransactionList = New List(Of Data_DepositTransactionDetail)
        For index As Integer = 0 To dtDepositData.Rows.Count - 1
            ' If a row fails, the list keeps the rows converted so far and resultText keeps the
            ' callee's message.
            If Deposit_InsertDataIntoDepositTransaction(clsVariable, dtDepositData.Rows(index), depositData, resultText) = False Then
                Return False
            End If
            depositTransactionList.Add(depositData)
        Next
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Copies one deposit row into a new detail object. The shown body always returns True, so a
    ''' bad row ends in a conversion exception rather than False. Columns read without an IsDBNull
    ''' check (IDs, prices, DepositStatus, PaidStaffID, MemberDiscountID, DeliveryProvince, receipt
    ''' parts) must hold values.
    ''' </summary>
    Friend Function Deposit_InsertDataIntoDepositTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal rDepositData As DataRow, ByRef depositTransactionData As Data_DepositTransactionDetail, ByRef resultText As String) As Boolean

        depositTransactionData = New Data_DepositTransactionDetail()
        depositTransactionData.iTransactionID = rDepositData("TransactionID")
        depositTransactionData.iComputerID = rDepositData("ComputerID")
        depositTransactionData.iPickupTransactionID = rDepositData("DepositToTransactionID")
        depositTransactionData.iPickupComputerID = rDepositData("DepositToComputerID")

        If IsDBNull(rDepositData("PickupDate")) = False Then
            depositTransactionData.dPickUpDate = rDepositData("PickupDate")
        Else
            depositTransactionData.dPickUpDate = Nothing
        End If

        ' When PickupTime is null the full pickup date-time falls back to the pickup date, which
        ' is itself Nothing when PickupDate is null.
        If IsDBNull(rDepositData("PickupTime")) = False Then
            depositTransactionData.dtPickupDateTime = CDate(rDepositData("PickupTime"))
        Else
            depositTransactionData.dtPickupDateTime = depositTransactionData.dPickUpDate
        End If

        If IsDBNull(rDepositData("DepositDate")) = False Then
            depositTransactionData.dDepositDate = rDepositData("DepositDate")
        Else
            depositTransactionData.dDepositDate = Nothing
        End If

        If IsDBNull(rDepositData("PaidTime")) = False Then
            depositTransactionData.dtDepositDateTime = CDate(rDepositData("PaidTime"))
        Else
            depositTransactionData.dtDepositDateTime = Nothing
        End If


        depositTransactionData.fDepositPrice = rDepositData("DepositPrice")
        depositTransactionData.fTotalPrice = rDepositData("SalePrice")
        depositTransactionData.iDepositStatus = rDepositData("DepositStatus")

        depositTransactionData.iPaidStaffID = rDepositData("PaidStaffID")
        If IsDBNull(rDepositData("StaffCode")) = False Then
            depositTransactionData.szPaidStaffCode = rDepositData("StaffCode")
        Else
            depositTransactionData.szPaidStaffCode = ""
        End If
        ' Null name parts are written back into the caller's DataRow as empty strings. This
        ' changes the source table, and it lets the concatenation below produce a string.
        If IsDBNull(rDepositData("StaffFirstName")) Then
            rDepositData("StaffFirstName") = ""
        End If
        If IsDBNull(rDepositData("StaffLastName")) Then
            rDepositData("StaffLastName") = ""
        End If
        ' Trim removes the joining space when a part is empty. For example, first name "Ann" with
        ' a null last name gives "Ann " and then "Ann", and both null give "".
        depositTransactionData.szPaidStaffName = Trim(rDepositData("StaffFirstName") & " " & rDepositData("StaffLastName"))

        If IsDBNull(rDepositData("TransactionNote")) = False Then
            depositTransactionData.szDepositNote = rDepositData("TransactionNote")
        Else
            depositTransactionData.szDepositNote = ""
        End If
        If IsDBNull(rDepositData("TransactionName")) = False Then
            depositTransactionData.szDepositName = rDepositData("TransactionName")
        Else
            depositTransactionData.szDepositName = ""
        End If

        ' Only the value 1 turns the flag on; 0 or any other number leaves pickup discount off.
        If rDepositData("CanDiscountWhenPickup") = 1 Then
            depositTransactionData.bPickupCanDiscount = True
        Else
            depositTransactionData.bPickupCanDiscount = False
        End If

        depositTransactionData.iMemberID = rDepositData("MemberDiscountID")

        ' A null header becomes an empty string in the row before it is combined with the reset
        ' type, year, month and receipt ID into the displayed receipt number.
        If IsDBNull(rDepositData("DocumentTypeHeader")) Then rDepositData("DocumentTypeHeader") = ""
        depositTransactionData.szReceiptNo = pRoMiSeUtil.GetReceiptHeader(rDepositData("DocumentTypeHeader"), clsUtilData.POSResetReceiptType, rDepositData("ReceiptYear"), rDepositData("ReceiptMonth"), rDepositData("ReceiptID"))

        '=======================================================================================================
        If IsDBNull(rDepositData("DeliveryAddress1")) Then rDepositData("DeliveryAddress1") = ""
        ' Each null delivery field is replaced by an empty string in the row itself, so the string
        ' fields of CustomerAddressDetail never receive DBNull. DeliveryProvince is an ID and is
        ' read unchecked.
        If IsDBNull(rDepositData("DeliveryAddress2")) Then rDepositData("DeliveryAddress2") = ""
        If IsDBNull(rDepositData("DeliveryCity")) Then rDepositData("DeliveryCity") = ""
        If IsDBNull(rDepositData("ProvinceName")) Then rDepositData("ProvinceName") = ""
        If IsDBNull(rDepositData("DeliveryZipCode")) Then rDepositData("DeliveryZipCode") = ""
        If IsDBNull(rDepositData("DeliveryTelephone")) Then rDepositData("DeliveryTelephone") = ""
        If IsDBNull(rDepositData("DeliveryMobile")) Then rDepositData("DeliveryMobile") = ""
        If IsDBNull(rDepositData("DeliveryNote")) Then rDepositData("DeliveryNote") = ""
        depositTransactionData.CustomerAddressDetail.szCustomerAddress1 = rDepositData("DeliveryAddress1")
        depositTransactionData.CustomerAddressDetail.szCustomerAddress2 = rDepositData("DeliveryAddress2")
        depositTransactionData.CustomerAddressDetail.szCustomerCity = rDepositData("DeliveryCity")
        depositTransactionData.CustomerAddressDetail.iCustomerProvinceID = rDepositData("DeliveryProvince")
        depositTransactionData.CustomerAddressDetail.szCustomerProvince = rDepositData("ProvinceName")
        depositTransactionData.CustomerAddressDetail.szCustomerZipCode = rDepositData("DeliveryZipCode")
        depositTransactionData.CustomerAddressDetail.szCustomerTelephone = rDepositData("DeliveryTelephone")
        depositTransactionData.CustomerAddressDetail.szCustomerMobile = rDepositData("DeliveryMobile")
        depositTransactionData.CustomerAddressDetail.szCustomerNote = rDepositData("DeliveryNote")

        resultText = ""
        Return True
    End Function


    ''' <summary>
    ''' Converts each product row into a per-date product entry. The same isViewByPickupDate flag is
    ''' stamped on every entry, so the caller knows which date ViewDate holds. No check in the body
    ''' returns False.
    ''' </summary>
    Friend Function Deposit_InsertDataIntoDepositProductList(ByVal clsVariable As ClassGlobalVariable, ByVal dtDepositProductData As DataTable, ByVal isViewByPickupDate As Boolean, ByRef depositProductList As List(Of Data_DepositProductDetailByDate), ByRef resultText As String) As Boolean
        depositProductList = New List(Of Data_DepositProductDetailByDate)
        For index As Integer = 0 To dtDepositProductData.Rows.Count - 1
            Dim tmpData As Data_DepositProductDetailByDate = New Data_DepositProductDetailByDate()
            ' The entry is added before its fields are set. This works because the list holds the
            ' object reference, so later assignments show through it.
            depositProductList.Add(tmpData)
            tmpData.dViewDate = dtDepositProductData.Rows(index).Item("ViewDate")
            tmpData.fAmount = dtDepositProductData.Rows(index).Item("TotalAmount")
            tmpData.iProductID = dtDepositProductData.Rows(index).Item("ProductID")
            tmpData.iProductSetType = dtDepositProductData.Rows(index).Item("ProductSetType")
            tmpData.szProductCode = dtDepositProductData.Rows(index).Item("ProductCode")
            tmpData.szProductName = dtDepositProductData.Rows(index).Item("ProductName")
            tmpData.bViewByPickupDate = isViewByPickupDate
        Next
        resultText = ""
        Return True
    End Function

    Friend Function GetNumberOfCurrentDepositTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal isFromPickupDate As Boolean, ByVal depositStatus As String) As Integer
        ' Counts deposits for the shop on the POS working date (not the server clock), with the
        ' date formatted for MySQL. The flag picks pickup date or deposit date and the status
        ' string is passed through unchanged.
        Return DepositTransactionSQL.NumberOfDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, isFromPickupDate, FormatDateForMySQL(clsUtilData.POSCurrentDate), clsUtilData.POSShopID, depositStatus)
    End Function

    ''' <summary>
    ''' Turns a sale being paid into a deposit. It sets aside the sold orders, adds one deposit
    ''' product order for the non-cheque amount, strips the set-aside orders and type-1004 payments
    ''' from the in-memory lists, writes the deposit header, and then transfers the transaction to
    ''' the deposit tables. It returns False with the database marks undone if the deposit order or
    ''' the transfer fails.
    ''' </summary>
    Friend Function AddDepositTransactionWhenPaymentTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal addStaffID As Integer, ByRef arrayPayment As List(Of PaymentDetail_Data), _
                                                                ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' The totals are captured from the summary before any orders change, so the deposit header
        ' records the sale's original product, service charge, other income and discount figures.
        Dim totallAllProductDepositPrice As Decimal = transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT
        Dim totalServiceChargeForDepositTransaction As Decimal = transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT
        Dim totalServiceChargeExcludeVATForDepositTransaction As Decimal = transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT
        Dim totalOtherIncomeAmountForDepositTransaction As Decimal = transDetail.TransactionSummary.fOtherIncomeSummary
        Dim totalOtherIncomeAmountVATForDepositTransaction As Decimal = transDetail.TransactionSummary.fOtherIncomeSummaryVAT
        Dim totalDiscountAmountForDepositTransaction As Decimal = transDetail.TransactionSummary.fDiscount_Summary
        Dim numberProductSetOrderID As String = ""
        Dim numberProductSetMixAndMatchOrderID As String = ""

        For Each orderDet As Data_OrderDetail In transDetail.OrderList
            ' Each active order except the deposit product itself gets its status negated (status
            ' 2 becomes -2). The negative sign later marks which lines leave the in-memory order
            ' list.
            If orderDet.iOrderStatus > 0 And orderDet.iProductID <> clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID Then
                orderDet.iOrderStatus = orderDet.iOrderStatus * -1
            End If
            Select Case orderDet.iProductSetType
                Case ProductSetType.Set_Price_Depend_On_The_Product_Price
                    If orderDet.fPricePerUnit <> 0 Then
                        ' Set-price lines are collected only when they carry a unit price. For
                        ' example, orders 12 and 15 build "12, 15, ", which is trimmed below to
                        ' "12, 15" for the SQL reset.
                        numberProductSetOrderID = numberProductSetOrderID & orderDet.iOrderID & ", " 'Add OrderID into String for reset ProductSet Status (for next time in case can't create Deposit Product Order and OrderStatus for all other Product is set to 1)
                    End If
                Case ProductSetType.Product_Set_Mix_And_Match
                    numberProductSetMixAndMatchOrderID = numberProductSetMixAndMatchOrderID & orderDet.iOrderID & ", "
            End Select
        Next

        'Set Status OrderDetail for Deposit Transaction
        DepositTransactionSQL.SetOrderStatusInOrderDetailForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID)
        ' Mid keeps all but the trailing ", "; the trimmed string is reused unchanged by the undo
        ' paths further down.
        If numberProductSetOrderID <> "" Then
            numberProductSetOrderID = Mid(numberProductSetOrderID, 1, Len(numberProductSetOrderID) - 2)
            DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetOrderID, 0)
        End If
        If numberProductSetMixAndMatchOrderID <> "" Then
            numberProductSetMixAndMatchOrderID = Mid(numberProductSetMixAndMatchOrderID, 1, Len(numberProductSetMixAndMatchOrderID) - 2)
            DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetMixAndMatchOrderID, 0)
        End If

        Dim szPayBy As String = ""
        Dim totalPayAmountExceptChequePay As Decimal = Decimal.Zero
        Dim totalPayAmountIncludeChequePay As Decimal = Decimal.Zero
        Dim chequeDate As Date = Nothing
        ' Cheque amounts count only toward the including-cheque total. If several cheques are
        ' present, the last one supplies the cheque date and payer name.
        For Each tmpPay As PaymentDetail_Data In arrayPayment
            totalPayAmountIncludeChequePay = Decimal.Add(totalPayAmountIncludeChequePay, tmpPay.PayPrice)
            If tmpPay.PayTypeID = PaymentTypePay.ChequePayment Then
                chequeDate = tmpPay.ChequeDate
                szPayBy = tmpPay.PaidBy
            Else
                totalPayAmountExceptChequePay = Decimal.Add(totalPayAmountExceptChequePay, tmpPay.PayPrice)
            End If
        Next

        'Add Deposit Product Order
        If clsVariable.clsManageOrder.Deposit_AddDepositProductOrder(1, totalPayAmountExceptChequePay, transDetail, resultText) = False Then  'Please Notice If Using Payment Channel Check Payment In Manage Payment Transaction Form
            'Set OrderStatus Order Detail Back to 1
            DepositTransactionSQL.SetOrderStatusInOrderDetailForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, False, clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID)
            ' The undo restores each collected order's original product-set type, the reverse of
            ' the reset to 0 above.
            If numberProductSetOrderID <> "" Then
                DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetOrderID, ProductSetType.Set_Price_Depend_On_The_Product_Price)
            End If
            If numberProductSetMixAndMatchOrderID <> "" Then
                DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetMixAndMatchOrderID, ProductSetType.Product_Set_Mix_And_Match)
            End If
            Return False
        Else
            'Remove Deposit Product Order
            For index As Integer = 0 To transDetail.OrderList.Count - 1
                If index = transDetail.OrderList.Count Then
                    Exit For
                End If
                If transDetail.OrderList(index).iOrderStatus < 0 Then
                    transDetail.OrderList.RemoveAt(index)
                    index = index - 1
                End If
            Next

            'Remove ChequePayment from PaymentDetail
            For index As Integer = 0 To arrayPayment.Count - 1
                If index = arrayPayment.Count Then
                    Exit For
                End If

                ' Payments with PayTypeID 1004 are dropped from the caller's list with the same
                ' shifted-index scan.
                If arrayPayment(index).PayTypeID = 1004 Then
                    arrayPayment.RemoveAt(index)
                    index = index - 1
                End If
            Next

            Dim createPayDate As String
            createPayDate = FormatDateForMySQL(clsUtilData.POSCurrentDate)
            Dim paidDate As String
            Dim paidDateTime As String
            ' chequeDate stays at the default Date when no cheque was seen. In that case the paid
            ' date and time come from the POS working date; otherwise they come from the cheque
            ' date.
            If chequeDate = Nothing Then
                paidDate = FormatDateForMySQL(clsUtilData.POSCurrentDate)
                paidDateTime = FormatDateTimeForMySQL(clsUtilData.POSCurrentDate)
            Else
                paidDate = FormatDateForMySQL(chequeDate)
                paidDateTime = FormatDateTimeForMySQL(chequeDate)
            End If
            ' A blank payer name falls back to the transaction name.
            If Trim(szPayBy) = "" Then
                szPayBy = transDetail.TransacionName
            End If

            Dim canIncludeDiscount As Integer
            Select Case CType(clsUtilData.DepositSaleMode_ConfigSetting.ApplyDiscountPickUp, DepositSaleModeSetting_Data.ApplyDiscountWhenPickupType)
                Case DepositSaleModeSetting_Data.ApplyDiscountWhenPickupType.CanNotDiscount
                    canIncludeDiscount = 0
                Case DepositSaleModeSetting_Data.ApplyDiscountWhenPickupType.CanDiscount
                    canIncludeDiscount = 1
                Case DepositSaleModeSetting_Data.ApplyDiscountWhenPickupType.CustomApplyCheckPayment
                    ' Under the custom rule, discount at pickup is allowed only when the
                    ' non-cheque total is zero and the sale had no discount. For example, 500 all
                    ' by cheque with 0 discount gives 1, and any cash amount gives 0.
                    If totalPayAmountExceptChequePay = Decimal.Zero And totalDiscountAmountForDepositTransaction = Decimal.Zero Then canIncludeDiscount = 1 Else canIncludeDiscount = 0
                Case Else
                    canIncludeDiscount = 0
            End Select
            ' Server time is used for the creation stamp of both the deposit header and the
            ' transfer, so the two records share one timestamp.
            Dim currDate As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

            'Add Main Deposit Transaction Information
            DepositTransactionSQL.InsertNewDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, szPayBy, _
                                                                createPayDate, paidDate, paidDateTime, clsUtilData.POSShopID, totalPayAmountIncludeChequePay, totalPayAmountExceptChequePay, _
                                                                totallAllProductDepositPrice, totalServiceChargeForDepositTransaction, totalServiceChargeExcludeVATForDepositTransaction, _
                                                                totalOtherIncomeAmountForDepositTransaction, totalOtherIncomeAmountVATForDepositTransaction, _
                                                                clsUtilData.POSShopVAT, clsUtilData.POSServiceCharge, _
                                                                transDetail.TransactionDiscountDetail.MemberDiscountID, "", canIncludeDiscount, addStaffID, currDate)

            '='======================================================================================================================
            'Transfer Transaction To Deposit Table
            'Check And Transfer Transaction From Real Table to Deposit Table
            Dim oneTrans As MySql.Data.MySqlClient.MySqlTransaction
            ' The transfer runs in a serializable transaction on the shared connection. The header
            ' insert above runs outside it and is not rolled back when the transfer fails.
            oneTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                POSTransferTransactionAndGenerateSaleDocument.TransferNormalTranactionToDepositTable(clsVariable.POSDBUtil, clsVariable.POSConn, oneTrans, transDetail.TransactionID, transDetail.ComputerID, currDate, resultText)
                oneTrans.Commit()
            Catch ex As Exception
                oneTrans.Rollback()
                ' The prefix is added in front of whatever message the transfer left in
                ' resultText, and the combined text is logged to the error table before the order
                ' marks are undone.
                resultText = "Error When Transfer Order To Deposit OrderDetail (TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ") : " & resultText
                POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                'Set OrderStatus Order Detail Back to 1
                DepositTransactionSQL.SetOrderStatusInOrderDetailForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, False, clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID)
                If numberProductSetOrderID <> "" Then
                    DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetOrderID, ProductSetType.Set_Price_Depend_On_The_Product_Price)
                End If
                If numberProductSetMixAndMatchOrderID <> "" Then
                    DepositTransactionSQL.ResetSetProductSetTypeForDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, numberProductSetMixAndMatchOrderID, ProductSetType.Product_Set_Mix_And_Match)
                End If
                Return False
            End Try
            '='======================================================================================================================

            resultText = ""
            Return True
        End If
    End Function


    '=======================================================================================================================
    'Process To Add or Update Deposit To Product when Changing Order
    Friend Function CheckAndInsertAddDepositToProductInTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        'Chk this transaction from Normal Table have come from DepositTransactionID(D52) and have add deposit to Product or not
        Dim fromDepositDetail As DataTable = POSDBSQLFront.POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID)
        If fromDepositDetail.Rows.Count = 0 Then
            Return True
        End If

        ' Only the first deposit row is used; its DepositPrice sets the credit amount.
        Dim depositPrice As Decimal = CDec(fromDepositDetail.Rows(0)("DepositPrice"))
        Dim addDepositToProductOrderID As Integer
        ' An order ID of 0 tells Deposit_AddOrUpdateDepositToProductOrder to add a new line. A
        ' non-zero ID, together with its list index, selects an existing line to update.
        Dim addDepositToProductOrderIndex As Integer = -1
        addDepositToProductOrderID = 0

        For index As Integer = 0 To transDetail.OrderList.Count - 1
            If transDetail.OrderList.Item(index).iProductID = clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID Then
                Select Case transDetail.OrderList.Item(index).iOrderStatus
                    ' For status 1 or 2, a line already at minus the deposit price needs no
                    ' change, so the function returns at once. For a 300 deposit, a line of -300
                    ' ends the work here.
                    Case 1, 2
                        If transDetail.OrderList.Item(index).fTotalPrice = Decimal.Negate(depositPrice) Then
                            resultText = ""
                            Return True
                        Else
                            addDepositToProductOrderIndex = index
                            addDepositToProductOrderID = transDetail.OrderList.Item(index).iOrderID
                            Exit For
                        End If

                    ' A line with status 3 or 4 is always reused and repriced. Lines with other
                    ' statuses are skipped and the scan goes on.
                    Case 3, 4
                        addDepositToProductOrderIndex = index
                        addDepositToProductOrderID = transDetail.OrderList.Item(index).iOrderID
                        Exit For
                End Select
            End If
        Next

        If clsVariable.clsManageOrder.Deposit_AddOrUpdateDepositToProductOrder(addDepositToProductOrderID, 1, depositPrice, transDetail, resultText) = False Then
            Return False ' If can don't insert Pick up to Product then Stop Process When enter Order List
        Else
            'Update Deposit To Product Pricce To Tab Manage Order
            If addDepositToProductOrderID <> 0 Then
                ' After a successful update, the in-memory line gets the same negated price for
                ' unit, total and retail price. For example, a 300 deposit gives -300 in each
                ' field.
                With transDetail.OrderList.Item(addDepositToProductOrderIndex)
                    .fPricePerUnit = Decimal.Negate(depositPrice)
                    .fTotalPrice = Decimal.Negate(depositPrice)
                    .fRetailPricePerUnit = Decimal.Negate(depositPrice)
                End With
            End If
            resultText = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' Opens a working transaction from a deposit. It refuses cancelled or finished deposits,
    ''' reopens an existing real transaction for status 3, and otherwise creates a new transaction
    ''' from the deposit. It then loads the new transaction into transDetail.
    ''' </summary>
    Public Function CreateNewTransactionFromDeposit(ByVal clsVariable As ClassGlobalVariable, ByVal depositTransactionID As Integer, ByVal depositComputerID As Integer, _
                                                    ByVal toSaleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim dtWaitTrans As DataTable = POSDBSQLFront.POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, depositTransactionID, depositComputerID)
        Dim canIncludeDiscount As Integer
        If dtWaitTrans.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 28, "ไม่พบรายการมัดจำที่ค้นหา กรุณาเลือกรายการที่มัดจำใหม่")
            Return False
        Else
            ' A missing CanDiscountWhenPickup column is treated as 0, so no discount is applied at
            ' pickup.
            If dtWaitTrans.Columns.Contains("CanDiscountWhenPickup") Then
                canIncludeDiscount = CInt(dtWaitTrans.Rows(0)("CanDiscountWhenPickup")) ' ApplyDiscountWhenPickupType for Set Command1.CanIncludeDiscountWhenPickup
            Else
                canIncludeDiscount = 0
            End If

            ' Status 4 and status 2 stop with a translated message. Status 3 is checked against
            ' real transactions, and any other status goes straight on to creation.
            Select Case dtWaitTrans.Rows(0)("DepositStatus")
                Case 4
                    resultText = POSLanguageFunction.GetLanguageText(1, 29, "ไม่สามารถทำรายการนี้ได้ เนื่องจากรายการมัดจำนี้ถูกยกเลิกไปแล้ว")
                    Return False
                Case 2 'Have been Full Tax Invoice Document
                    resultText = POSLanguageFunction.GetLanguageText(1, 30, "ไม่สามารถทำรายการนี้ได้ เนื่องจากรายการมัดจำนี้ทำเสร็จไปเรียบร้อยแล้ว")
                    Return False
                Case 3 'Used or Pickup Transaction to Deposit ToProduct 
                    ' When the first lookup finds a transaction, it is loaded into transDetail and
                    ' its result is returned, so no new transaction is created.
                    Dim dtRealTrans As DataTable = DepositTransactionSQL.GetTransactionFromDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, depositTransactionID, depositComputerID, True)
                    If dtRealTrans.Rows.Count > 0 Then
                        'Get Data and Return To Edit Transaction
                        Return RefreshTransactionDetail(clsVariable, dtRealTrans.Rows(0)("TransactionID"), dtRealTrans.Rows(0)("ComputerID"), transDetail, 0, resultText)
                    Else
                        Dim currDate As String
                        ' If the second lookup finds a transaction whose status is not 5 or 8, the
                        ' deposit is set to Finish, the case is logged and False is returned. With
                        ' no row, or with status 5 or 8, creation goes ahead.
                        dtRealTrans = DepositTransactionSQL.GetTransactionFromDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, depositTransactionID, depositComputerID, False)
                        If dtRealTrans.Rows.Count <> 0 Then
                            Select Case dtRealTrans.Rows(0)("TransactionStatusID")
                                Case 5, 8
                                Case Else
                                    currDate = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

                                    DepositTransactionSQL.SetDepositTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtRealTrans.Rows(0)("TransactionID"), dtRealTrans.Rows(0)("ComputerID"), DepositTransactionStatus.Finish, clsUtilData.POSStaffData.iStaffID, currDate, False)
                                    ' currDate is reused here as the text of the error log entry.
                                    currDate = "Deposit Transaction already has transaction in real table (DepositTransactionID = " & dtRealTrans.Rows(0)("TransactionID") & ", DepositComputerID = " & dtRealTrans.Rows(0)("ComputerID") & ") "
                                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, currDate)
                                    Return False
                            End Select
                        End If
                    End If
            End Select
        End If

        'Create New Transaction and Save to Suspend Table
        Dim showInWaitingDialog As Integer = 1
        Dim createStaffID As Integer = 0
        Dim createComputerID As Integer = 0
        Dim createCurrentDate As DateTime = clsUtilData.POSCurrentDate
        Dim currentServerDateTime As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim createCurrentDateTime As String = FormatDateTimeForMySQL(currentServerDateTime)

        ' createStaffID receives the value from GetNewTransactionID and serves as the new
        ' transaction's ID in every later call, paired with this computer's ID.
        createStaffID = POSDBSQLFront.POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID)
        createComputerID = clsUtilData.POSComputerID
        Dim isSuccessChangeCustomer As Boolean = False

        Dim oneTrans As MySql.Data.MySqlClient.MySqlTransaction
        ' The new transaction is built from the deposit inside a serializable transaction. On any
        ' exception everything is rolled back and the exception text is returned.
        oneTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try

            DepositTransactionSQL.AddNewTransactionFromDepositTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, oneTrans, createStaffID, createComputerID, _
                                                                clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, toSaleMode, _
                                                                createCurrentDate, createCurrentDateTime, _
                                                                depositTransactionID, depositComputerID, canIncludeDiscount, showInWaitingDialog, CInt(clsUtilData.POSComputerProperty("PrintToKitchen")), _
                                                                isSuccessChangeCustomer)

            oneTrans.Commit()
        Catch ex As Exception
            resultText = ex.ToString
            oneTrans.Rollback()
            Return False
        End Try

        Select Case toSaleMode
            ' For sale mode 3 the new transaction is reread. A delivery record is added only when
            ' it has a non-zero member ID, and a failure here returns False after the commit
            ' above.
            Case 3  ' Delivery
                '=============================================================================================================================
                'Get New Transaction Detail After Add Key Information
                dtWaitTrans = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, createStaffID, createComputerID, True)
                If dtWaitTrans.Rows(0)("MemberDiscountID") <> 0 Then
                    If DeliveryModule.AddNewDeliveryTransaction(clsVariable, createStaffID, createComputerID, CInt(dtWaitTrans.Rows(0)("MemberDiscountID")), resultText) = False Then
                        Return False
                    End If
                End If

        End Select

        ' Add Reference NO
        If clsUtilData.POSCreateReferenceNoForTransaction = 1 Then
            ' The reference number result is not checked; a later step overwrites resultText.
            TransactionModule.AutoCreateTransactionReferenceNo(clsVariable, createStaffID, createComputerID, "", resultText)
        End If

        '=============================================================================================================================
        'Get Transaction Detail
        If RefreshTransactionDetail(clsVariable, createStaffID, createComputerID, transDetail, 0, resultText) = False Then
            Return False
        End If

        ' Discount detail and summary are recalculated only when the insert reported a customer
        ' change.
        If isSuccessChangeCustomer Then
            '3.1 Manage Order Transaction - Change Manage Order : Re-calculation amount and UpdateSummaryAndDiscountDetail
            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)
        End If

        '=============================================================================================================================
        'Finished Process
        resultText = ""
        Return True
    End Function

End Module
