' Stand-in for the maker's POSTypeClass library: the data classes, enums and constants that the
' transaction library passes around, rebuilt from their callers in src/. Enum values come from the
' SQL strings and comments in src/ where they show them (see the notes on each enum); the rest are
' numbered in order.

Namespace POSTypeClass

#Region "Enums"

    ' TableNo.Status in the database: 0 free, 1 in use, 2 reserved, 3 paid but not yet cleared
    ' (POSTransactionSQL.UpdateTableStatus maps OPEN/OCCUPIED/RESERVED/CAPACITY_FULL to 0/1/2/3 and
    ' writes nothing for any other member, so every member that callers pass to UpdateTableStatus is
    ' an alias of one of those four). GetTableStatus returns TABLE_NOT_BE_USED for 0, one of the three
    ' in-use values for 1 (no order / order / bill printed), TABLE_NEED_TO_CHECK for 2 and TABLE_DIRTY
    ' for 3; the other spellings used by the callers of GetTableStatus alias those values.
    ' ManageTableModule.ReturnTableList gives the display states: 0 available, 1 with an open order
    ' (order on hold), 2 reserved, 3 paid, and distinct values for empty-order, unpaid (bill printed)
    ' and waiting-for-check-bill tables.
    Public Enum TableStatus
        ' DB status 0: free table
        OPEN = 0
        Available = 0
        Free = 0
        NoOpen = 0
        ClosedTable = 0
        emptytable_or_available = 0
        TABLE_NOT_BE_USED = 0
        Status_Inactive = 0
        ' DB status 1: in use (GetTableStatus: with orders, no bill printed)
        OCCUPIED = 1
        InUse = 1
        OrderSent = 1
        AssignTable = 1
        orderonhold_table = 1
        TABLE_READY_TO_USE = 1
        Status_NoOrder = 1
        ' DB status 2: reserved
        RESERVED = 2
        Reserve = 2
        ReserveTable = 2
        TableReserved = 2
        TABLE_NEED_TO_CHECK = 2
        Status_HasOrder = 2
        ' DB status 3: paid, table not cleared yet
        CAPACITY_FULL = 3
        finishpaid_table = 3
        PayButNoConfirmTable = 3
        ServedClosed = 3
        InProcess = 3
        TABLE_DIRTY = 3
        Status_CheckBill = 3
        ' In-use sub states (no DB value of their own): bill printed, no order yet, waiting for check bill
        TABLE_BUSY = 5
        PrintBillDetail = 5
        PayFirst = 5
        Unpaid_table = 5
        emptyorder_table = 6
        TABLE_READY_TO_USE_BUT_NO_TRANSACTION_SHOW = 6
        NoPrintBillDetail = 6
        OpenBill = 6
        waitfor_pos_checkbill = 7
    End Enum

    ' OrderTransactionFront.TransactionStatusID: 1 open (with TableNo.Status 1), 2 paid (with
    ' TableNo.Status 3; "2, 11" are the paid statuses with a receipt), 9 held ("1, 9" are the open
    ' ones), 7 closed by a move/combine, 15 split bill, 16 cancelled, 99 closed at end of day.
    Public Enum TransStatus
        Open = 1
        Reserve = 2
        BookButNotSit = 3
        Submitted = 4
        ReserveHold = 9
    End Enum

    ' Open_Web_API is also passed as the transaction additional type of web-API orders (10).
    Public Enum Enum_TransactionStatus
        Open_FastFood_OpenOrder = 1
        Pending_FastFood_PayHalf = 2
        RefundTransaction = 5
        Hold_FastFood_HoldOrder = 9
        Open_Web_API = 10
        Hold_Web_API = 14
    End Enum

    ' OrderDetailFront.OrderStatusID: 1 submitted, 2 not yet submitted (2 and 7 are the unsubmitted
    ' lines), 3 void and 4 cancelled (not movable; cancelling all orders sets 4), 5 bill printed
    ' (locked with 1 after printing), 6 counts as an order with 1, 2 and 5. KDS statuses reuse
    ' Active / Void / Pickup / Cancel (see Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus).
    ' AuthorizePermission and CancelFromKitchen are the two statuses whose lines always accept a
    ' comment (AddCommentToOrder); the web-service path accepts statuses 2 and 6 there, so they are 6 and 2.
    Public Enum OrderStatus
        Active = 1
        SendToKitchen = 1
        Void = 3
        Cancel = 4
        CreatePrintBill = 5
        AuthorizePermission = 6
        CancelFromKitchen = 2
        Pickup = 8
    End Enum

    ' ReserveDetail.ReserveStatusID: 3 reserved, 10 confirmed, 4 cancelled, 14 expired (auto
    ' cancelled), 1 customer came (checked in).
    Public Enum ReserveStatus
        CustomerIsComing = 1
        CancelReserve = 4
    End Enum

    ' QueueCustomerFront.QueueStatusID (check-in writes 2).
    Public Enum QueueStatus
        Cancel = 3
    End Enum

    Public Enum YesNoStatus
        No = 0
        Yes = 1
    End Enum

    ' Sale modes: 1 dine-in, 2 take away, 3 delivery, 4 deposit (FinalizeBill, DeliverySQL).
    Public Enum Enum_SaleMode
        FastFood = 1
        TakeAway = 2
        RetailSale = 5
        DriveThru = 6
    End Enum

    Public Enum EnumSaleMode
        FastFood = 1
        HoldBill = 99
    End Enum

    Public Enum FrontSaleMode
        k_SaleMode_SyreBexSpecial = 3
        k_SaleMode_Deposit = 4
    End Enum

    Public Enum ProductPOSTypeID
        k_RestaurantProduct = 1
    End Enum

    ''' <summary>Order status IDs of lines a move lists on the change slip (OrderDetail.OrderStatusID).</summary>
    Public Enum OrderNewOwn
        NewOrder = 1
        ChildOfProductSet = 2
    End Enum

    Public Enum DiscountType
        Member_Discount = 0
        Staff_Discount = 1
        Coupon_Discount = 2
        Voucher_Discount = 3
        Discount_VoucherCoupon = 4
        OtherDiscount = 5
    End Enum

    Public Enum ProductSetType
        CommentProduct = 14
        DetailRelatedFree = 15
        ComboGroupProduct = 16
        FlexibleProduct = -1
        FlexibleProductGroup = -3
        k_ProductSet_Flexible = -6
        k_ProductSet_Flexible_WithCommentPrice = -7
        Set_Price_Depend_On_The_Product_Price = 2
        Product_Set_Mix_And_Match = 3
    End Enum

    ' 0 (the default) is none of these; 5 is the company whose orders get GP figures (TransactionModule.SessionAndEndDay.vb
    ' recalculates missing GP when POSMainSystemCompany = 5, FinalizeBill calculates them for GP).
    Public Enum MainSystemForCompany
        TORREVIK = 1
        SyreBexT_1 = 2
        SyreBex_Indo = 3
        SYREBEXINDONESIA = 3
        VALRALOR = 4
        GP = 5
        TelvoNex = 6
        SyteVik = 7
        COMPANY_B = 8
    End Enum

    Public Enum ShopType
        Restaurant = 1
        FastFood = 2
        HomeDelivery = 3
        Spa = 4
        OutOfStock = 5
    End Enum

    Public Enum ExportDataToOtherSystemType
        Aot = 1
        AOT_Export = 1
        AOT_EXPORT_SYSTEM = 1
        TRCloud = 2
        TRCLOUD_POS = 2
        BuzzeBee = 3
    End Enum

    ' OrderTransactionFront.TransactionAdditionalType: 0 normal, 1 split, 2 service-counter split
    ' (WebServiceFastPaymentProcess handles 1 and 2 the way TransactionModule handles these members),
    ' 10 order from web API.
    Public Enum ManualTransactionAddtionalType
        k_FullTransaction = 0
        k_SplitTransaction = 1
        k_ServiceCounterSplitTransaction = 2
    End Enum

    ' SplitTransaction status: a new split bill is recorded with status 1.
    Public Enum SplitTransactionStatusID
        k_Split_NewOrder = 1
        k_Split_ChangeTable = 2
        k_Split_PayBeforeCheckBill = 3
        k_Split_PayAfterCheckBill = 4
    End Enum

    Public Enum CloneTransactionType
        Copy = 0
        Clone_As_EditVoidTransaction = 1
    End Enum

    Public Enum POSMemberActionType
        Insert = 0
        Update = 1
        Activate = 2
        Delivery = 3
        UPdate_Delivery = 4
        UpdateInfo_From_Member = 5
    End Enum

    Public Enum POSMemberSyncDataType
        Member = 0
        Member_ForUpdateToServerOnly = 1
    End Enum

    ' Product main categories; TransactionModule lists "1, Product, Topping, FastFood".
    Public Enum POSMainCategory
        Product = 2
        Topping = 3
        FastFood = 4
    End Enum

    Public Enum POSProgramPropertyType
        Using_Airport_PMS = 0
    End Enum

    Public Enum POSIsMainORDocumentProgramProperty
        IsMainCategory = 0
    End Enum

    Public Enum ReceiptAccountType
        _4_SEND_SALE_TO_2ND_DB = 4
    End Enum

    Public Enum ManageOrderOperation
        AddComment
        AddDiscountAllTransaction
        AddDiscountAtPayment
        AddDiscountLastBill
        AddNewProductOrModifier
        AddOtherProduct
        AddProduct
        AddTransactionComment
        BackToHome
        ChangeOrderDetailChoice
        ChangeOrderSaleMode
        ChangeTable
        CheckPrintBill
        Clear_Member
        CombineOrderDetail
        CombineTable
        CompleteTransaction
        CreateFolio
        CreateNewTransaction
        DeleteChoiceDetail
        DeleteChoiceInModeDetail
        DeleteOrderInTransaction
        DeleteOrderTransaction
        DeleteProduct
        Discount
        EditChoiceDetailMode
        EditCusomterOrderTransaction
        EditCustomerOrderDetail
        EditKitchenNoteDetail
        EditOpenItemReason
        EditOrDeleteComboDetail
        EditProduct
        EditProductAmountInOrderDetail
        EditTransactionDate
        ManageOtherIncome
        MergeTable
        PayByCash
        PayCash
        PrintBillDetail
        ' The print path passes this spelling; CanUseThisFunction checks the other.
        PRINT_BILL_DETAIL = PrintBillDetail
        Refund
        ReprintOrder
        ReturnProduct
        Set_Member
        SplitMoveTable
        SplitOrderDetail
        SplitTransaction
        Submit
        SubmitAndPayPrepaid
        ViewOrderSummary
        Void
        k_FastPayTransaction
        k_PayForStockOnly
        k_PayTransaction
    End Enum

    Public Enum DepositCashFor
        DepositCash
        DEPOSIT_FOR_SESSION
        time_is_reached
        force_to_close
    End Enum

    Public Enum PaymentTypePay
        ChequePayment = 2
    End Enum

    ' Deposit status: 1 not picked up (voiding the pickup sale writes 1 back), 2 full tax
    ' invoice issued, 3 picked up / used (DepositTransactionModule).
    Public Enum DepositTransactionStatus
        Finish = 3
    End Enum

    Public Enum EnumDepositStatus
        NotPickup = 1
    End Enum

    ' Passed as the sale mode of ListHoldTransaction: the deposit sale mode (4).
    Public Enum EnumHoldType
        DepositTransaction = 4
    End Enum

    ' Passed as the transaction additional type to leave out of ListHoldTransaction.
    Public Enum EnumOrderType
        DepositOrder = 3
    End Enum

    Public Enum EnumCRMMemberConfigType
        ActivateMember = 1
        AddNewMember = 2
        RenewMember = 3
    End Enum

    Public Enum EnumBuffetSaveNoCustomerByBuffetProduct
        NotSave = 0
    End Enum

    ''' <summary>OrderTransactionDeliveryDetailFront.SourceID: 1 sent out to another shop, 2 received from one (DeliveryModule, GetDeliveryTransactionDetail).</summary>
    Public Enum Enum_DeliveryTransactionType
        Delivery = 0
        TransferOut = 1
        TransferIn = 2
    End Enum

    Public Enum ProductType
        NormalProduct = 0
    End Enum

    ' Passed as the accessComID argument of POSTransactionSQL.UpdateTableStatus (0 = no computer).
    Public Enum TableSetTransaction
        NoAction = 0
    End Enum

    ' Reason group passed to POSFrontAuthorizeAndMessage.AuthorizeReason.
    Public Enum ReasonType
        MoveTable_MoveOrder_VoidBill_LogoutWithoutCheckBill = 0
    End Enum

    ' Print-bill function of a move recorded in the move history (MoveOrderModule).
    Public Enum PrintBillDetailID
        NoPrintBillDetail = 0
        NoPrintBillDetail_MoveAllOrderFromLineItem = 1
        NoPrintBillDetail_MoveOrderBetweenTransaction = 2
        PrintBillDetail_MoveOrderBetweenTransaction = 3
    End Enum

    ' Program property IDs read through pRoMiSeProgramProperty.GetProgramPropertyValue.
    Public Enum SystemProperty_Code
        AlwaysCreateNewTransactionForNewCreditCardData = 0
    End Enum

    Public Enum POSTypeProgramProperty
        Auto_Send_Order_When_Hold_Transaction = 0
        Comment_Product_Type = 1
        Check_And_Create_EJournal_From_Receipt_When_End_Day = 2
        Recreate_EJournal_When_End_Day_By_FBR_Open_Or_Not = 3
    End Enum

    Public Class POSTypeAutoSendOrderWhenHoldTransaction
        Public Enum OptionCode
            YES = 1
        End Enum
    End Class

    ''' <summary>
    ''' POSTransactionSQL.OrderTransactionFront.vb imports POSTypeClass.POSType; as a module its enums are also reached by
    ''' files that import only POSTypeClass (MoveOrderModule, POSMainManageTransaction).
    ''' </summary>
    Public Module POSType
        ' Same numbers as TransStatus: 1 open, 2 paid, 9 held, 11 other-receipt paid.
        Public Enum TransactionStatus
            Open = 1
            Active = 1
            PaySuccess = 2
            ' Paid to a bill that is not settled yet: a state of its own, apart from PaySuccess (end of day refuses it).
            Billed = 6
            HoldOrder = 9
            OtherReceiptPaidSuccess = 11
            WaitingForSettlePayment = 12
            LinkBillAccount = 13
        End Enum

        Public Enum SaleMode
            Normal = 1
        End Enum

        Public Enum OrderStatusByPrinter
            VoidItemByStaff = 3
            VoidItemByCustomer = 4
        End Enum

        Public Enum TransactionAdditionalType
            SkipCheckingEndDay = 99
        End Enum
    End Module

    ''' <summary>Constants imported by POSMainManageTransaction.FastFoodAndDelivery.vb.</summary>
    Public Module POSTypeConstants
        Public Enum Enum_ProcessStatus
            ' Transaction status written when a sale is voided before transfer (5 and 8 are the
            ' voided statuses DepositTransactionModule skips).
            Rollback = 8
        End Enum
    End Module

#End Region

#Region "Data classes"

    Public Class Data_StaffDetail
        Public iStaffID As Integer
        Public szStaffCode As String = ""
        Public szStaffFirstName As String = ""
        Public szStaffLastName As String = ""
    End Class

    Public Class Data_CustomerDetail
        Public iMemberID As Integer
        Public szMemberCode As String = ""
        Public szCustomerFirstName As String = ""
        Public szCustomerLastName As String = ""
        Public szCustomerFullName As String = ""
    End Class

    Public Class Data_CustomerAddressDetail
        Public szCustomerAddress1 As String = ""
        Public szCustomerAddress2 As String = ""
        Public szCustomerCity As String = ""
        Public iCustomerProvinceID As Integer
        Public szCustomerProvince As String = ""
        Public szCustomerZipCode As String = ""
        Public szCustomerTelephone As String = ""
        Public szCustomerMobile As String = ""
        Public szCustomerNote As String = ""
    End Class

    Public Class Data_ServiceChargeSummary
        Public fServiceChargeWithoutVAT As Decimal
        Public fServiceChargeExcludeVAT As Decimal
    End Class

    Public Class Data_VATSummary
        Public fPriceExcludeVAT As Decimal
    End Class

    Public Class Data_TransactionSummary
        Public fTotalProductAmount As Decimal
        Public fSubTotalPrice As Decimal
        Public fGrandTotalPrice As Decimal
        Public fDiscount_Summary As Decimal
        Public fDiscount_Member As Decimal
        Public fDiscount_Staff As Decimal
        Public fDiscount_OtherAmount As Decimal
        Public fDiscount_OtherSummary As Decimal
        Public fOtherIncomeSummary As Decimal
        Public fOtherIncomeSummaryVAT As Decimal
        Public bHasUnFinishOrder As Boolean
        Public ServiceCharge As New Data_ServiceChargeSummary
        Public TransactionProductVAT As New Data_VATSummary
    End Class

    Public Class CouponDetail_Data
        Public CouponID As Integer
        Public CouponTypeID As Integer
        Public PriceGroupID As Integer
        Public UseAmount As Decimal
        Public CouponPrintReceiptCopy As Integer
    End Class

    Public Class VoucherDetail_Data
        Public VoucherID As Integer
        Public VoucherTypeID As Integer
        Public PriceGroupID As Integer
        Public UseAmount As Decimal
        Public VoucherPrintReceiptCopy As Integer
    End Class

    Public Class Data_TransactionDiscountDetail
        Public MemberDiscountID As Integer
        Public MemberPriceGroupID As Integer
        Public MemberPrintReceiptCopy As Integer
        Public StaffDiscountID As Integer
        Public StaffPriceGroupID As Integer
        Public StaffPrintReceiptCopy As Integer
        Public OtherPercentDiscount As Decimal
        Public OtherAmountDiscount As Decimal
        Public IsCalculateServiceCharge As Boolean
        Public CouponDetailList As New List(Of CouponDetail_Data)
        Public VoucherDetailList As New List(Of VoucherDetail_Data)
    End Class

    ''' <summary>An other income of the bill; IncomeID -1 for one the front end added that is not saved yet.</summary>
    Public Class Data_OtherIncome
        Public IncomeID As Integer
        Public IncomeName As String = ""
        Public IncomeAmount As Decimal
    End Class

    Public Class Data_OrderDetail
        Public iOrderID As Integer
        Public iProductID As Integer
        Public szProductCode As String = ""
        Public szProductName As String = ""
        Public iOrderStatus As Integer
        Public iProductSetType As Integer
        Public fAmount As Decimal
        Public fPricePerUnit As Decimal
        Public fRetailPricePerUnit As Decimal
        Public fTotalPrice As Decimal
        Public szOrderComment As String = ""
        Public bIsProductInSetWithPrice As Boolean
    End Class

    Public Class Data_TransactionDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public TableID As Integer
        Public TransacionName As String = ""
        Public QueueName As String = ""
        Public ReferenceNo As String = ""
        Public BillDetailReferenceNo As Integer
        Public SaleDate As Date
        Public SaleMode As Integer
        Public TransactionStatus As Integer
        Public TransactionAddtionalType As Integer
        Public NoCustomer As Integer
        Public NoCustomerWhenOpen As Integer
        Public NoPrintBillDetail As Integer
        Public CallForCheckBill As Integer
        Public HasOrder As Boolean
        Public OpenTime As Date
        Public BeginTime As Date
        Public EndTime As Date
        Public PrintWarningTime As Date
        Public IsFromOtherTransaction As Integer
        Public IsOtherReceipt As Boolean
        Public IsPaymentComplete As Boolean
        Public IsSplitTransaction As Boolean
        Public SplitNo As Integer
        Public SplitName As String = ""
        Public SplitFromTransactionID As Integer
        Public SplitFromComputerID As Integer
        Public FromDepositTransactionID As Integer
        Public FromDepositComputerID As Integer
        Public DeliverySourceID As Integer
        Public CustomerDetail As New Data_CustomerDetail
        Public TransactionDiscountDetail As New Data_TransactionDiscountDetail
        Public TransactionSummary As New Data_TransactionSummary
        Public OrderList As New List(Of Data_OrderDetail)
        Public OtherIncomeList As New List(Of Data_OtherIncome)
    End Class

    Public Class Data_TableDetail
        Public iTableID As Integer
        Public iZoneID As Integer
        Public TableStatus As TableStatus
        Public szTableName As String = ""
        Public iCapacity As Integer
        Public szCurrentTransName As String = ""
        Public iMemberID As Integer
        Public iNoCustomer As Integer
        Public iNoCustomerWhenOpen As Integer
        Public bHasOrder As Boolean
        Public iNumberPrintBill As Integer
        Public dtOpenTime As Date
        Public bIsCombineTable As Boolean
        Public szMemoTableName As String = ""
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public dtBeginTime As Date
        Public dtEndTime As Date
        Public dtPrintWarningTime As Date
        Public iPrintBeginTime As Integer
        Public iCallForCheckBill As Integer
        Public iCurrentAccessComputer As Integer
        Public szUserLockName As String = ""
        Public bIsDummy As Boolean
        Public bIsSplitTransaction As Boolean
        Public iNoUnSubmitOrder As Integer

        Public Shared Function NewTableData(ByVal tableID As Integer, ByVal zoneID As Integer, ByVal status As TableStatus, _
                                            ByVal tableName As String, ByVal capacity As Integer, ByVal currentTransName As String, _
                                            ByVal memberID As Integer, ByVal noCustomer As Integer, ByVal noCustomerWhenOpen As Integer, _
                                            ByVal hasOrder As Boolean, ByVal numberPrintBill As Integer, ByVal openTime As Date, _
                                            ByVal isCombineTable As Boolean, ByVal memoTableName As String, _
                                            ByVal transactionID As Integer, ByVal computerID As Integer, _
                                            ByVal beginTime As Date, ByVal endTime As Date, ByVal printWarningTime As Date, _
                                            ByVal printBeginTime As Integer, ByVal callForCheckBill As Integer, _
                                            ByVal currentAccessComputer As Integer, ByVal userLockName As String, _
                                            ByVal isDummy As Boolean, ByVal isSplitTransaction As Boolean, _
                                            ByVal noUnSubmitOrder As Integer) As Data_TableDetail
            Dim d As New Data_TableDetail
            d.iTableID = tableID
            d.iZoneID = zoneID
            d.TableStatus = status
            d.szTableName = tableName
            d.iCapacity = capacity
            d.szCurrentTransName = currentTransName
            d.iMemberID = memberID
            d.iNoCustomer = noCustomer
            d.iNoCustomerWhenOpen = noCustomerWhenOpen
            d.bHasOrder = hasOrder
            d.iNumberPrintBill = numberPrintBill
            d.dtOpenTime = openTime
            d.bIsCombineTable = isCombineTable
            d.szMemoTableName = memoTableName
            d.iTransactionID = transactionID
            d.iComputerID = computerID
            d.dtBeginTime = beginTime
            d.dtEndTime = endTime
            d.dtPrintWarningTime = printWarningTime
            d.iPrintBeginTime = printBeginTime
            d.iCallForCheckBill = callForCheckBill
            d.iCurrentAccessComputer = currentAccessComputer
            d.szUserLockName = userLockName
            d.bIsDummy = isDummy
            d.bIsSplitTransaction = isSplitTransaction
            d.iNoUnSubmitOrder = noUnSubmitOrder
            Return d
        End Function
    End Class

    Public Class Data_POSAuthorize
        Public AuthorizeStaffID As Integer
        Public ReasonID As Integer() = New Integer() {}
        Public ReasonText As String = ""
        Public AllReasonText As String = ""
    End Class

    Public Class PaymentDetail_Data
        Public PayTypeID As Integer
        Public PayPrice As Decimal
        Public CashChange As Decimal
        Public PaidBy As String = ""
        Public ChequeDate As Date
        Public CreditCardNumber As String = ""
        Public CreditCardTypeID As Integer
        Public CreditCardBankID As Integer
        Public CreditCardExpireMonth As Integer
        Public CreditCardExpireYear As Integer
        Public CreditCardHolderName As String = ""
        Public CreditCardApprovalCode As String = ""
        Public IsDisplayCashChange As Boolean
        Public IsOpenDrawer As Boolean
        Public IsOtherReceipt As Boolean
        Public IsPrintOtherReceipt As Boolean
        Public IsPMSPayment As Boolean
        Public IsVAT As Boolean
        Public OtherReceiptHasCashInProductID As Integer
        Public OtherReceiptSkipCalculateExcludeVATAndServicecharge As Integer
        Public PayTypePrintReceiptCopy As Integer
    End Class

    Public Class Data_PaymentResult
        Public arrayTransactionPayment As New List(Of PaymentDetail_Data)
        Public bIsPrintReceipt As Boolean
        Public bIsPrintWirelessAccount As Boolean
        Public iNoPrintWirelessAccount As Integer
        Public iPaidStaffID As Integer
        Public szReceiptNo As String = ""
    End Class

    Public Class Data_OrderAndAmount
        Public iOrderID As Integer
        Public fAddAmount As Decimal
    End Class

    Public Class Data_OrderAndProcessDetail
        Public iProductID As Integer
        Public fAmount As Decimal
        Public iProcessStatus As Integer
        Public iSeatID As Integer
    End Class

    ''' <summary>The amount of a product (0: all products) still waiting to be processed, against its maximum.</summary>
    Public Class Data_NoProcessForProduct
        Public iProductID As Integer
        Public fNoProcessAmount As Decimal
        Public iMaximumNoOfProcessOrder As Integer
        Public Shared Sub UpdateNoProcessForProductInList(ByRef noProcessList As List(Of Data_NoProcessForProduct), ByVal productID As Integer, _
                                                          ByVal amount As Decimal, ByVal maximumNoOfProcessOrder As Integer)
            Dim item As Data_NoProcessForProduct = noProcessList.Find(Function(p) p.iProductID = productID)
            If item Is Nothing Then
                item = New Data_NoProcessForProduct With {.iProductID = productID, .iMaximumNoOfProcessOrder = maximumNoOfProcessOrder}
                noProcessList.Add(item)
            End If
            item.fNoProcessAmount += amount
        End Sub
    End Class

    Public Class Data_TableBarCodeAndTransactionOrderDetail
        Public iTableBarCodeID As Integer
        Public szTableBarCode As String = ""
        Public iTableID As Integer
        Public szTableName As String = ""
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public szTransacionName As String = ""
        Public dSaleDate As Date
        Public iMaximumNoOfProcessOrder As Integer
        Public iMaximumNoProcessOrderType As Integer
        Public OrderAndProcessList As New List(Of Data_OrderAndProcessDetail)
        Public NumberProcessForOrderList As New List(Of Data_NoProcessForProduct)
    End Class

    Public Class Data_KDSOrderDetail
        Public iOrderID As Integer
        Public iProductID As Integer
        Public szProductCode As String = ""
        Public szProductName As String = ""
        Public fAmount As Decimal
        Public szComment As String = ""
        Public iOrderStatus As Integer
        Public iIsParent As Integer
        Public iIsComment As Integer
        Public iOrderLinkID As Integer
        Public iSaleMode As Integer

        Public Shared Function NewKDSOrderDetail(ByVal orderID As Integer, ByVal productID As Integer, ByVal productCode As String, _
                                                 ByVal productName As String, ByVal amount As Decimal, ByVal comment As String, _
                                                 ByVal orderStatus As Integer, ByVal isParent As Integer, ByVal isComment As Integer, _
                                                 ByVal orderLinkID As Integer, ByVal saleMode As Integer) As Data_KDSOrderDetail
            Dim d As New Data_KDSOrderDetail
            d.iOrderID = orderID
            d.iProductID = productID
            d.szProductCode = productCode
            d.szProductName = productName
            d.fAmount = amount
            d.szComment = comment
            d.iOrderStatus = orderStatus
            d.iIsParent = isParent
            d.iIsComment = isComment
            d.iOrderLinkID = orderLinkID
            d.iSaleMode = saleMode
            Return d
        End Function
    End Class

    Public Class Data_KDSTransactionDetail
        ' KDSTransactionDetailFront.KDSStatus; the same numbers as OrderStatus Active / Void /
        ' Pickup / Cancel, which POSMainManageTransaction passes to KDS_ChangeKDSStatusProcess.
        Public Enum DataKitchenDisplayTransactionStatus
            InComplete = 1
            FinishOrder = 3
            CancelOrder = 4
            PickupOrder = 8
        End Enum

        Public TransactionID As Integer
        Public ComputerID As Integer
        Public TableID As Integer
        Public NoCustomer As Integer
        Public SaleMode As Integer
        Public SaleDate As Date
        Public ShopID As Integer
        Public KDSStatus As Integer
        Public KDSTransactionName As String = ""
        Public StartDateTime As Date
        Public FinishDateTime As Date
        Public PickupDateTime As Date
        Public CancelDateTime As Date
        Public CustomerDetail As New Data_CustomerDetail
        Public KDSOrderList As New List(Of Data_KDSOrderDetail)
    End Class

    Public Class Data_KDSDetailForWebService
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public SaleDate As Date
        Public ShopID As Integer
        Public QueueNo As Integer
        Public ReferenceNo As String = ""
        Public MemberID As Integer
        Public MemberFirstName As String = ""
        Public MemberLastName As String = ""
        Public PreviousPrepaidAmount As Decimal
        Public CurrentPrepaidAmount As Decimal
    End Class

    Public Class Data_TransactionFromWebAPIDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public ReceiptNo As String = ""
        Public ShopID As Integer
        Public SaleMode As Integer
        Public APISaleType As Integer
        Public SaleDate As Date
        Public OrderAPIStatus As Integer
        Public CustomerName As String = ""
        Public CustomerTelephone As String = ""
        Public CustomerMobile As String = ""
        Public CustomerEMail As String = ""
        Public OrderDateTime As Date
        Public PickupTime As Date
        Public AcknowledgeTime As Date
        Public CancelDateTime As Date
        Public TransactionDetail As New Data_TransactionDetail
        Public DisplayPaymentDetailList As New List(Of Data_PaidOrderDetail)
    End Class

    Public Class Data_WebAPI_OrderinCodeForQROrdering
        Public iTableID As Integer
        Public iZoneID As Integer
        Public szZoneName As String = ""
        Public szTableName As String = ""
        Public dRequestTime As Date
        Public szOrderingCode As String = ""

        Public Shared Function NewOrderingCodeForQROrdering(ByVal tableID As Integer, ByVal zoneID As Integer, ByVal zoneName As String, _
                                                            ByVal tableName As String, ByVal requestTime As Date, _
                                                            ByVal orderingCode As String) As Data_WebAPI_OrderinCodeForQROrdering
            Dim d As New Data_WebAPI_OrderinCodeForQROrdering
            d.iTableID = tableID
            d.iZoneID = zoneID
            d.szZoneName = zoneName
            d.szTableName = tableName
            d.dRequestTime = requestTime
            d.szOrderingCode = orderingCode
            Return d
        End Function
    End Class

    Public Class Data_AddCommentCodeToTransaction
        Public szCommentCode As String = ""
        Public iAddAmount As Integer
    End Class

    Public Class Data_AddProductCodeToTransaction
        Public szProductCode As String = ""
        Public fAddAmount As Decimal
        Public CommentList As New List(Of Data_AddCommentCodeToTransaction)
    End Class

    Public Class Data_AddProductInTransaction
        Public iProductID As Integer
        Public fAddAmount As Decimal
    End Class

    Public Class Data_CommentForOrder
        Public iProductID As Integer
        Public szProductName As String = ""
        Public fAddAmount As Decimal
        Public fCommentPrice As Decimal
        Public iProductSetType As Integer
        Public iCommentType As Integer
        Public iOrderStatus As Integer
        Public iRequireAddAmountForProduct As Integer

        Public Shared Function NewCommentForOrderProduct(ByVal productID As Integer, ByVal productName As String, ByVal addAmount As Decimal, _
                                                         ByVal commentPrice As Decimal, ByVal productSetType As Integer, _
                                                         ByVal commentType As Integer, ByVal orderStatus As Integer, _
                                                         ByVal requireAddAmountForProduct As Integer) As Data_CommentForOrder
            Dim d As New Data_CommentForOrder
            d.iProductID = productID
            d.szProductName = productName
            d.fAddAmount = addAmount
            d.fCommentPrice = commentPrice
            d.iProductSetType = productSetType
            d.iCommentType = commentType
            d.iOrderStatus = orderStatus
            d.iRequireAddAmountForProduct = requireAddAmountForProduct
            Return d
        End Function
    End Class

    Public Class Data_CommentProduct
        Public iProductID As Integer
        Public iProductDeptID As Integer
        Public szProductCode As String = ""
        Public szProductName As String = ""
        Public iProductSetType As Integer
        Public fAmount As Decimal
        Public iRequireAddAmountForProduct As Integer

        Public Shared Function NewCommentProduct(ByVal productID As Integer, ByVal productDeptID As Integer, ByVal productCode As String, _
                                                 ByVal productName As String, ByVal productSetType As Integer, ByVal amount As Decimal, _
                                                 ByVal requireAddAmountForProduct As Integer) As Data_CommentProduct
            Dim d As New Data_CommentProduct
            d.iProductID = productID
            d.iProductDeptID = productDeptID
            d.szProductCode = productCode
            d.szProductName = productName
            d.iProductSetType = productSetType
            d.fAmount = amount
            d.iRequireAddAmountForProduct = requireAddAmountForProduct
            Return d
        End Function
    End Class

    Public Class Data_DeliveryTransferDetail
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public iSourceID As Integer
        Public szTransferOutName As String = ""
        Public szTransferOutTelephone As String = ""
        Public szTransferOutMobile As String = ""
        Public szTransferOutNote As String = ""
        Public iFromShopID As Integer
        Public szFromShopName As String = ""
        Public iToShopID As Integer
        Public szToShopName As String = ""
        Public iSendToStatus As Integer
        Public dtSendTime As Date

        Public Shared Function NewDeliveryTransferData(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal sourceID As Integer, _
                                                       ByVal transferOutName As String, ByVal transferOutTelephone As String, _
                                                       ByVal transferOutMobile As String, ByVal transferOutNote As String, _
                                                       ByVal fromShopID As Integer, ByVal fromShopName As String, _
                                                       ByVal toShopID As Integer, ByVal toShopName As String, _
                                                       ByVal sendToStatus As Integer, ByVal sendTime As Date) As Data_DeliveryTransferDetail
            Dim d As New Data_DeliveryTransferDetail
            d.iTransactionID = transactionID
            d.iComputerID = computerID
            d.iSourceID = sourceID
            d.szTransferOutName = transferOutName
            d.szTransferOutTelephone = transferOutTelephone
            d.szTransferOutMobile = transferOutMobile
            d.szTransferOutNote = transferOutNote
            d.iFromShopID = fromShopID
            d.szFromShopName = fromShopName
            d.iToShopID = toShopID
            d.szToShopName = toShopName
            d.iSendToStatus = sendToStatus
            d.dtSendTime = sendTime
            Return d
        End Function
    End Class

    Public Class Data_DeliveryTransaction
        ' Quote time (minutes) used when the delivery row has none.
        Public Const DEFAULT_QUOTETIME As Integer = 30

        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public szTransactionName As String = ""
        Public szQueueName As String = ""
        Public iMemberDiscountID As Integer
        Public iMemberID As Integer
        Public szMemberCode As String = ""
        Public szMemberFirstName As String = ""
        Public szMemberLastName As String = ""
        Public szDeliveryAddress1 As String = ""
        Public szDeliveryAddress2 As String = ""
        Public szDeliveryAddressName As String = ""
        Public szDeliveryAddressArea As String = ""
        Public szDeliveryDistrict As String = ""
        Public szDeliveryCity As String = ""
        Public iDeliveryProvince As Integer
        Public szProvinceName As String = ""
        Public szDeliveryZipCode As String = ""
        Public szDeliveryNote As String = ""
        Public szDeliveryTelephone As String = ""
        Public szDeliveryMobile As String = ""
        Public iDeliveryStatus As Integer
        Public dtOrderDateTime As Date
        Public iDeliveryQuoteTime As Integer
        Public iDispatchID As Integer
        Public szDispatchStaffCode As String = ""
        Public szDispatchFirstName As String = ""
        Public szDispatchLastName As String = ""
        Public dtDispatchTime As Date
        Public dtToCustomerTime As Date
        Public dtCompleteTime As Date
        Public fReceiptTotalAmount As Decimal
        Public fReceiptPayPrice As Decimal
        Public szComputerName As String = ""
        Public iSourceID As Integer
        Public DeliveryTransferDetail As Data_DeliveryTransferDetail

        Public Shared Function NewDeliveryTransactionData(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                          ByVal transactionName As String, ByVal queueName As String, _
                                                          ByVal memberDiscountID As Integer, ByVal memberID As Integer, _
                                                          ByVal memberCode As String, ByVal memberFirstName As String, ByVal memberLastName As String, _
                                                          ByVal deliveryAddress1 As String, ByVal deliveryAddress2 As String, _
                                                          ByVal deliveryAddressName As String, ByVal deliveryAddressArea As String, _
                                                          ByVal deliveryDistrict As String, ByVal deliveryCity As String, _
                                                          ByVal deliveryProvince As Integer, ByVal provinceName As String, _
                                                          ByVal deliveryZipCode As String, ByVal deliveryNote As String, _
                                                          ByVal deliveryTelephone As String, ByVal deliveryMobile As String, _
                                                          ByVal deliveryStatus As Integer, ByVal orderDateTime As Date, _
                                                          ByVal deliveryQuoteTime As Integer, ByVal dispatchID As Integer, _
                                                          ByVal dispatchStaffCode As String, ByVal dispatchFirstName As String, _
                                                          ByVal dispatchLastName As String, ByVal dispatchTime As Date, _
                                                          ByVal toCustomerTime As Date, ByVal completeTime As Date, _
                                                          ByVal receiptTotalAmount As Decimal, ByVal receiptPayPrice As Decimal, _
                                                          ByVal computerName As String, ByVal sourceID As Integer) As Data_DeliveryTransaction
            Dim d As New Data_DeliveryTransaction
            d.iTransactionID = transactionID
            d.iComputerID = computerID
            d.szTransactionName = transactionName
            d.szQueueName = queueName
            d.iMemberDiscountID = memberDiscountID
            d.iMemberID = memberID
            d.szMemberCode = memberCode
            d.szMemberFirstName = memberFirstName
            d.szMemberLastName = memberLastName
            d.szDeliveryAddress1 = deliveryAddress1
            d.szDeliveryAddress2 = deliveryAddress2
            d.szDeliveryAddressName = deliveryAddressName
            d.szDeliveryAddressArea = deliveryAddressArea
            d.szDeliveryDistrict = deliveryDistrict
            d.szDeliveryCity = deliveryCity
            d.iDeliveryProvince = deliveryProvince
            d.szProvinceName = provinceName
            d.szDeliveryZipCode = deliveryZipCode
            d.szDeliveryNote = deliveryNote
            d.szDeliveryTelephone = deliveryTelephone
            d.szDeliveryMobile = deliveryMobile
            d.iDeliveryStatus = deliveryStatus
            d.dtOrderDateTime = orderDateTime
            d.iDeliveryQuoteTime = deliveryQuoteTime
            d.iDispatchID = dispatchID
            d.szDispatchStaffCode = dispatchStaffCode
            d.szDispatchFirstName = dispatchFirstName
            d.szDispatchLastName = dispatchLastName
            d.dtDispatchTime = dispatchTime
            d.dtToCustomerTime = toCustomerTime
            d.dtCompleteTime = completeTime
            d.fReceiptTotalAmount = receiptTotalAmount
            d.fReceiptPayPrice = receiptPayPrice
            d.szComputerName = computerName
            d.iSourceID = sourceID
            Return d
        End Function
    End Class

    Public Class Data_DepositProductDetailByDate
        Public dViewDate As Date
        Public bViewByPickupDate As Boolean
        Public iProductID As Integer
        Public iProductSetType As Integer
        Public szProductCode As String = ""
        Public szProductName As String = ""
        Public fAmount As Decimal
    End Class

    Public Class Data_DepositTransactionDetail
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public iPickupTransactionID As Integer
        Public iPickupComputerID As Integer
        Public dPickUpDate As Date
        Public dtPickupDateTime As Date
        Public dDepositDate As Date
        Public dtDepositDateTime As Date
        Public fDepositPrice As Decimal
        Public fTotalPrice As Decimal
        Public iDepositStatus As Integer
        Public iPaidStaffID As Integer
        Public szPaidStaffCode As String = ""
        Public szPaidStaffName As String = ""
        Public szDepositNote As String = ""
        Public szDepositName As String = ""
        Public bPickupCanDiscount As Boolean
        Public iMemberID As Integer
        Public szReceiptNo As String = ""
        Public CustomerAddressDetail As New Data_CustomerAddressDetail
    End Class

    Public Class DepositSaleModeSetting_Data
        Public Enum ApplyDiscountWhenPickupType
            CanNotDiscount = 0
            CanDiscount = 1
            CustomApplyCheckPayment = 2
        End Enum

        Public DepositProductID As Integer
        Public DepositToProductID As Integer
        Public ApplyDiscountPickUp As Integer
        Public CheckPickupDepositWhenEndDay As Boolean
    End Class

    Public Class Data_HoldTransaction
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public szTransactionName As String = ""
        Public szQueueName As String = ""
        Public szReferenceNo As String = ""
        Public iNoCustomer As Integer
        Public iMemberID As Integer
        Public iTransactionStatus As Integer
        Public dtOpenTime As Date
        Public dtReserveTime As Date
        Public fHoldAmount As Decimal
        Public fHoldPrice As Decimal
        Public szComputerName As String = ""
        Public bIsForTransactionFromDeposit As Boolean
        Public fDepositAmount As Decimal
        Public fDepositPrice As Decimal
        Public iTransactionAdditionalType As Integer
        Public iOrderAPIStatus As Integer

        Public Shared Function NewHoldTransactionData(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                      ByVal transactionName As String, ByVal queueName As String, ByVal referenceNo As String, _
                                                      ByVal noCustomer As Integer, ByVal memberID As Integer, ByVal transactionStatus As Integer, _
                                                      ByVal openTime As Date, ByVal reserveTime As Date, _
                                                      ByVal holdAmount As Decimal, ByVal holdPrice As Decimal, ByVal computerName As String, _
                                                      ByVal isForTransactionFromDeposit As Boolean, ByVal depositAmount As Decimal, _
                                                      ByVal depositPrice As Decimal, ByVal transactionAdditionalType As Integer, _
                                                      ByVal orderAPIStatus As Integer) As Data_HoldTransaction
            Dim d As New Data_HoldTransaction
            d.iTransactionID = transactionID
            d.iComputerID = computerID
            d.szTransactionName = transactionName
            d.szQueueName = queueName
            d.szReferenceNo = referenceNo
            d.iNoCustomer = noCustomer
            d.iMemberID = memberID
            d.iTransactionStatus = transactionStatus
            d.dtOpenTime = openTime
            d.dtReserveTime = reserveTime
            d.fHoldAmount = holdAmount
            d.fHoldPrice = holdPrice
            d.szComputerName = computerName
            d.bIsForTransactionFromDeposit = isForTransactionFromDeposit
            d.fDepositAmount = depositAmount
            d.fDepositPrice = depositPrice
            d.iTransactionAdditionalType = transactionAdditionalType
            d.iOrderAPIStatus = orderAPIStatus
            Return d
        End Function
    End Class

    Public Class Data_SearchProductInOrderResult
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public iOrderDetailID As Integer
        Public szTransactionName As String = ""
        Public iSaleMode As Integer
        Public szQueueName As String = ""
        Public iProductID As Integer
        Public szProductName As String = ""
        Public fAmount As Decimal
        Public fPrice As Decimal
        Public dtOrderDateTime As Date
        Public iOrderStatus As Integer
        Public iNoPrintBill As Integer
        Public iOrderStaffID As Integer
        Public szStaffCode As String = ""
        Public szStaffFirstName As String = ""
        Public szStaffLastName As String = ""
        Public iOrderComputerID As Integer
        Public szComputerName As String = ""
        Public iTableID As Integer
        Public szTableName As String = ""

        Public Shared Function NewSearchProductResult(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal orderDetailID As Integer, _
                                                      ByVal transactionName As String, ByVal saleMode As Integer, ByVal queueName As String, _
                                                      ByVal productID As Integer, ByVal productName As String, ByVal amount As Decimal, _
                                                      ByVal price As Decimal, ByVal orderDateTime As Date, ByVal orderStatus As Integer, _
                                                      ByVal noPrintBill As Integer, ByVal orderStaffID As Integer, ByVal staffCode As String, _
                                                      ByVal staffFirstName As String, ByVal staffLastName As String, _
                                                      ByVal orderComputerID As Integer, ByVal computerName As String, _
                                                      ByVal tableID As Integer, ByVal tableName As String) As Data_SearchProductInOrderResult
            Dim d As New Data_SearchProductInOrderResult
            d.iTransactionID = transactionID
            d.iComputerID = computerID
            d.iOrderDetailID = orderDetailID
            d.szTransactionName = transactionName
            d.iSaleMode = saleMode
            d.szQueueName = queueName
            d.iProductID = productID
            d.szProductName = productName
            d.fAmount = amount
            d.fPrice = price
            d.dtOrderDateTime = orderDateTime
            d.iOrderStatus = orderStatus
            d.iNoPrintBill = noPrintBill
            d.iOrderStaffID = orderStaffID
            d.szStaffCode = staffCode
            d.szStaffFirstName = staffFirstName
            d.szStaffLastName = staffLastName
            d.iOrderComputerID = orderComputerID
            d.szComputerName = computerName
            d.iTableID = tableID
            d.szTableName = tableName
            Return d
        End Function
    End Class

    Public Class Data_ReserveDetail
        ' ReserveDetail.ReserveStatusID (POSRestaurantReserveSQL, frmDisplayReserveList).
        Public Enum ReserveDetailStatus
            CheckIn = 1
            Reserved = 3
            Cancel = 4
            ConfirmReserve = 10
            Expired = 14
        End Enum

        ' The list dialog's choices are aliases of the cases ReserveTableModule handles.
        Public Enum ReserveViewStatus
            All = 0
            CurrentReserve = 1
            ConfirmAndCheckIn = 1
            Reserved = 2
            ConfirmReserve = 2
            Cancel = 3
            Expired = 4
            AutoCancelReserve = 4
            NoShow = 5
            CheckIn = 5
        End Enum

        Public Enum ReserveViewOrderBy
            ReserveTime = 0
            ReserveDateTime = 0
            MemberName = 1
            ReserveFirstName = 1
            Table = 2
            TableName = 2
            Status = 3
            ReserveStatus = 3
        End Enum

        Public ReserveID As Integer
        Public ReserveProductLevelID As Integer
        Public ReserveDate As Date
        Public ReserveTime As Date
        Public ReserveTimeTableID As Integer
        Public ReserveTimeTableName As String = ""
        Public ReserveMemberID As Integer
        Public ReserveFirstName As String = ""
        Public ReserveLastName As String = ""
        Public ReserveNote As String = ""
        Public ReserveTelephone As String = ""
        Public ReserveStatus As Integer
        Public TableID As Integer
        Public TableName As String = ""
        Public NoOfCustomer As Integer
        Public LinkToTransactionID As Integer
        Public LinkToComputerID As Integer
        Public TotalPreOrderPrice As Decimal
        Public PreOrderDeposit As Decimal
        Public InsertDateTime As Date
        Public InsertStaffID As Integer
        Public InsertStaffCode As String = ""
        Public InsertStaffFirstName As String = ""
        Public InsertStaffLastName As String = ""
        Public UpdateDateTime As Date
        Public UpdateStaffID As Integer
        Public UpdateStaffCode As String = ""
        Public UpdateStaffFirstName As String = ""
        Public UpdateStaffLastName As String = ""
        Public CancelDateTime As Date
        Public CancelStaffID As Integer
        Public CancelStaffCode As String = ""
        Public CancelStaffFirstName As String = ""
        Public CancelStaffLastName As String = ""
        Public CancelNote As String = ""

        Public Shared Function NewReserveDetail(ByVal reserveID As Integer, ByVal productLevelID As Integer, ByVal reserveDate As Date, _
                                                ByVal reserveTime As Date, ByVal timeTableID As Integer, ByVal timeTableName As String, _
                                                ByVal reserveMemberID As Integer, ByVal reserveFirstName As String, ByVal reserveLastName As String, _
                                                ByVal reserveNote As String, ByVal reserveTelephone As String, ByVal reserveStatus As Integer, _
                                                ByVal tableID As Integer, ByVal tableName As String, ByVal noOfCustomer As Integer, _
                                                ByVal linkToTransactionID As Integer, ByVal linkToComputerID As Integer, _
                                                ByVal totalPreOrderPrice As Decimal, ByVal preOrderDeposit As Decimal) As Data_ReserveDetail
            Dim d As New Data_ReserveDetail
            d.ReserveID = reserveID
            d.ReserveProductLevelID = productLevelID
            d.ReserveDate = reserveDate
            d.ReserveTime = reserveTime
            d.ReserveTimeTableID = timeTableID
            d.ReserveTimeTableName = timeTableName
            d.ReserveMemberID = reserveMemberID
            d.ReserveFirstName = reserveFirstName
            d.ReserveLastName = reserveLastName
            d.ReserveNote = reserveNote
            d.ReserveTelephone = reserveTelephone
            d.ReserveStatus = reserveStatus
            d.TableID = tableID
            d.TableName = tableName
            d.NoOfCustomer = noOfCustomer
            d.LinkToTransactionID = linkToTransactionID
            d.LinkToComputerID = linkToComputerID
            d.TotalPreOrderPrice = totalPreOrderPrice
            d.PreOrderDeposit = preOrderDeposit
            Return d
        End Function

        Public Shared Sub SetInputStaffDetail(ByVal detail As Data_ReserveDetail, ByVal insertDateTime As Date, ByVal staffID As Integer, _
                                              ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String)
            detail.InsertDateTime = insertDateTime
            detail.InsertStaffID = staffID
            detail.InsertStaffCode = staffCode
            detail.InsertStaffFirstName = staffFirstName
            detail.InsertStaffLastName = staffLastName
        End Sub

        Public Shared Sub SetUpdateStaffDetail(ByVal detail As Data_ReserveDetail, ByVal updateDateTime As Date, ByVal staffID As Integer, _
                                               ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String)
            detail.UpdateDateTime = updateDateTime
            detail.UpdateStaffID = staffID
            detail.UpdateStaffCode = staffCode
            detail.UpdateStaffFirstName = staffFirstName
            detail.UpdateStaffLastName = staffLastName
        End Sub

        Public Shared Sub SetCancelStaffDetail(ByVal detail As Data_ReserveDetail, ByVal cancelDateTime As Date, ByVal staffID As Integer, _
                                               ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String, _
                                               ByVal cancelNote As String)
            detail.CancelDateTime = cancelDateTime
            detail.CancelStaffID = staffID
            detail.CancelStaffCode = staffCode
            detail.CancelStaffFirstName = staffFirstName
            detail.CancelStaffLastName = staffLastName
            detail.CancelNote = cancelNote
        End Sub
    End Class

    Public Class Data_ReserveTimeTableDetail
        Public TimeTableID As Integer
        Public ProductLevelID As Integer
        Public TimeTableName As String = ""
        Public StartTime As Date
        Public EndTime As Date

        Public Shared Function NewTimeTableDetail(ByVal timeTableID As Integer, ByVal productLevelID As Integer, ByVal timeTableName As String, _
                                                  ByVal startTime As Date, ByVal endTime As Date) As Data_ReserveTimeTableDetail
            Dim d As New Data_ReserveTimeTableDetail
            d.TimeTableID = timeTableID
            d.ProductLevelID = productLevelID
            d.TimeTableName = timeTableName
            d.StartTime = startTime
            d.EndTime = endTime
            Return d
        End Function
    End Class

    Public Class Data_MemberActivateRenewSetting
        Public MemberExpireDateType As Integer
        Public NumberOfExpireDate As Integer
        Public IsAtEndOfMonthYear As Integer

        ' Reads the setting row at rowIndex; a column the table lacks, or a null, leaves 0.
        Public Shared Function NewMemberActivateRenewSetting(ByVal configData As DataTable, ByVal rowIndex As Integer) As Data_MemberActivateRenewSetting
            Dim d As New Data_MemberActivateRenewSetting
            If configData Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= configData.Rows.Count Then Return d
            Dim row As DataRow = configData.Rows(rowIndex)
            If configData.Columns.Contains("MemberExpireDateType") AndAlso Not IsDBNull(row("MemberExpireDateType")) Then d.MemberExpireDateType = CInt(row("MemberExpireDateType"))
            If configData.Columns.Contains("NumberOfExpireDate") AndAlso Not IsDBNull(row("NumberOfExpireDate")) Then d.NumberOfExpireDate = CInt(row("NumberOfExpireDate"))
            If configData.Columns.Contains("IsAtEndOfMonthYear") AndAlso Not IsDBNull(row("IsAtEndOfMonthYear")) Then d.IsAtEndOfMonthYear = CInt(row("IsAtEndOfMonthYear"))
            Return d
        End Function
    End Class

    ''' <summary>
    ''' Enable/expire window of a product being added. Callers only pass it on to
    ''' POSManageOrderModule.AddNewProductProcess.
    ''' </summary>
    Public Class ProductEnableExpireForAdd_Data
        Public EnableDateTime As Object
        Public ExpireDateTime As Object
        Public ExpireText As String = ""

        ' From a product row: takes the EnableDateTime / ExpireDateTime / ExpireText columns when the
        ' row has them, otherwise leaves the fields empty (no window).
        Public Shared Function NewProductEnableExpireTime(ByVal productRow As DataRow) As ProductEnableExpireForAdd_Data
            Dim d As New ProductEnableExpireForAdd_Data
            If productRow Is Nothing Then Return d
            Dim cols As DataColumnCollection = productRow.Table.Columns
            If cols.Contains("EnableDateTime") AndAlso Not IsDBNull(productRow("EnableDateTime")) Then d.EnableDateTime = productRow("EnableDateTime")
            If cols.Contains("ExpireDateTime") AndAlso Not IsDBNull(productRow("ExpireDateTime")) Then d.ExpireDateTime = productRow("ExpireDateTime")
            If cols.Contains("ExpireText") AndAlso Not IsDBNull(productRow("ExpireText")) Then d.ExpireText = CStr(productRow("ExpireText"))
            Return d
        End Function

        Public Shared Function NewProductEnableExpireTime(ByVal enableDateTime As Object, ByVal expireDateTime As Object, ByVal expireText As String) As ProductEnableExpireForAdd_Data
            Dim d As New ProductEnableExpireForAdd_Data
            d.EnableDateTime = enableDateTime
            d.ExpireDateTime = expireDateTime
            d.ExpireText = expireText
            Return d
        End Function
    End Class

    Public Class ReceiptPrinterDetail_Data
        Public PrinterName As String = ""
    End Class

    ' Used only as parameter / list element types by src/.
    Public Class CRMActivateMember_Data
    End Class
    ''' <summary>One other income to add (IncomeID 0) or change, as sent by the web service.</summary>
    Public Class Data_AddEditOtherIncome
        Public IncomeID As Integer
        Public IncomeName As String = ""
        Public IncomeAmount As Decimal
    End Class
    Public Class Data_DiscountButtonForMobilePOS
    End Class
    ''' <summary>One line of a displayed list: its caption and its value.</summary>
    Public Class Data_DisplayColumnAndValue
        Public ColumnName As String = ""
        Public Value As Decimal
    End Class
    ''' <summary>One line of a paid bill as shown: an order (product, amount, total price) or, with bIsPayment, a payment.</summary>
    Public Class Data_PaidOrderDetail
        Public bIsPayment As Boolean
        Public iOrderDetailID As Integer
        Public iProductID As Integer
        Public szProductName As String = ""
        Public fAmount As Decimal
        Public fTotalPrice As Decimal
        Public iPayTypeID As Integer
        Public fPayPrice As Decimal
    End Class
    ''' <summary>One paid bill (OrderTransaction) as listed for a customer.</summary>
    Public Class Data_PaidTransactionDetail
        Public iTransactionID As Integer
        Public iComputerID As Integer
        Public dtSaleDate As Date
        Public iReceiptID As Integer
        Public szTransactionName As String = ""
        Public fReceiptPayPrice As Decimal
        Public dtPaidTime As Date
    End Class
    ''' <summary>A member group's promotion (MemberGroupPromotion row).</summary>
    Public Class Data_PromotionInfo
        Public PriceGroupID As Integer
        Public FromDate As Date
        Public ToDate As Date
    End Class
    ''' <summary>The printer the kitchen display's jobs are redirected to.</summary>
    Public Class Data_RedirectPrinterTo
        Public PrinterID As Integer
        Public PrinterName As String = ""
    End Class
    Public Class Data_SearchProductDetail
        Public ProductID As Integer
        Public ProductCode As String = ""
        Public ProductName As String = ""
        Public ProductPrice As Decimal
    End Class
    ''' <summary>One SessionBankAccount row: the takings of a closed session.</summary>
    Public Class Data_SessionAccountInfo
        Public AccountID As Integer
        Public AccountShopID As Integer
        Public SessionID As Integer
        Public ComputerID As Integer
        Public SessionDate As Date
        Public OpenSessionAmount As Decimal
        Public TotalSaleAmount As Decimal
        Public AccountStatus As String
    End Class
    Public Class PrintDataListToPrinter_Data
    End Class
    Public Class PrintReceiptOrder_Data
    End Class

#End Region

End Namespace

Namespace POSTypeClass.Common
    ''' <summary>Imported by POSMainManageTransaction.TableMoveAndList.vb.</summary>
    Public Module CommonTranslate
        Public Enum AuthorizeType
            MoveOrder = 0
            ReprintReceipt = 1
        End Enum

        Public Enum MoveTransactionType
            CombineTransaction = 0
            CombineOrderTransaction = 1
        End Enum
    End Module
End Namespace
