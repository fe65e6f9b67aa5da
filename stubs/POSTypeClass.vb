Namespace POSTypeClass
    Public Class CRMActivateMember_Data
    End Class
    Public Class Data_AddEditOtherIncome
    End Class
    Public Class Data_AddProductCodeToTransaction
    End Class
    Public Class Data_AddProductInTransaction
    End Class
    Public Class Data_CommentForOrder
    End Class
    Public Class Data_CommentProduct
    End Class
    Public Class Data_DeliveryTransaction
    End Class
    Public Class Data_DepositProductDetailByDate
    End Class
    Public Class Data_DepositTransactionDetail
    End Class
    Public Class Data_DiscountButtonForMobilePOS
    End Class
    Public Class Data_DisplayColumnAndValue
    End Class
    Public Class Data_HoldTransaction
    End Class
    Public Class Data_KDSDetailForWebService
    End Class
    Public Class Data_KDSTransactionDetail
    End Class
    Public Class Data_MemberActivateRenewSetting
    End Class
    Public Class Data_OrderAndAmount
    End Class
    Public Class Data_OrderAndProcessDetail
    End Class
    Public Class Data_OrderDetail
    End Class
    Public Class Data_POSAuthorize
    End Class
    Public Class Data_PaidOrderDetail
    End Class
    Public Class Data_PaidTransactionDetail
    End Class
    Public Class Data_PaymentResult
    End Class
    Public Class Data_PromotionInfo
    End Class
    Public Class Data_RedirectPrinterTo
    End Class
    Public Class Data_ReserveDetail
        Public Enum ReserveViewOrderBy
            MemberName
            ReserveDateTime
            ReserveFirstName
            ReserveStatus
            ReserveTime
            Status
            Table
            TableName
        End Enum
        Public Enum ReserveViewStatus
            All
            AutoCancelReserve
            Cancel
            CheckIn
            ConfirmAndCheckIn
            ConfirmReserve
            CurrentReserve
            Expired
            NoShow
            Reserved
        End Enum
    End Class
    Public Class Data_ReserveTimeTableDetail
    End Class
    Public Class Data_SearchProductDetail
    End Class
    Public Class Data_SearchProductInOrderResult
    End Class
    Public Class Data_SessionAccountInfo
    End Class
    Public Class Data_TableBarCodeAndTransactionOrderDetail
    End Class
    Public Class Data_TableDetail
    End Class
    Public Class Data_TransactionDetail
    End Class
    Public Class Data_TransactionFromWebAPIDetail
    End Class
    Public Class Data_WebAPI_OrderinCodeForQROrdering
    End Class
    Public Enum DepositCashFor
        DEPOSIT_FOR_SESSION
        DepositCash
        force_to_close
        time_is_reached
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
        PRINT_BILL_DETAIL
        PayByCash
        PayCash
        PrintBillDetail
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
    Public Class PaymentDetail_Data
    End Class
    Public Class PrintDataListToPrinter_Data
    End Class
    Public Class PrintReceiptOrder_Data
    End Class
    Public Enum TableStatus
        AssignTable
        Available
        CAPACITY_FULL
        ClosedTable
        Free
        InProcess
        InUse
        NoOpen
        NoPrintBillDetail
        OCCUPIED
        OPEN
        OpenBill
        OrderSent
        PayButNoConfirmTable
        PayFirst
        PrintBillDetail
        RESERVED
        Reserve
        ReserveTable
        ServedClosed
        Status_CheckBill
        Status_HasOrder
        Status_Inactive
        Status_NoOrder
        TABLE_BUSY
        TABLE_DIRTY
        TABLE_NEED_TO_CHECK
        TABLE_NOT_BE_USED
        TABLE_READY_TO_USE
        TABLE_READY_TO_USE_BUT_NO_TRANSACTION_SHOW
        TableReserved
        Unpaid_table
        emptyorder_table
        emptytable_or_available
        finishpaid_table
        orderonhold_table
        waitfor_pos_checkbill
    End Enum
End Namespace
