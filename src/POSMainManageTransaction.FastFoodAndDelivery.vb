' Handles fast-food, retail and delivery sales on a POS station: voiding a whole sale, starting,
' holding, recalling and completing transactions, counting and listing held or delivery orders,
' saving delivery address and timing data, redirecting kitchen print jobs, and submitting orders.
' Most methods return a Boolean and report failure through a ByRef resultText, which is set to an
' empty string on success. Database access goes through the helper modules with the shared
' clsVariable connection objects. Station, shop, staff and property settings come from
' clsUtilData. Timestamps are read from the database server rather than the local clock. The usual
' flow is a new or recalled transaction, then hold or submit, then complete, with the void path as
' the other way to end a sale.
Imports System.Windows.Forms
Imports POSMySQL.MySQLDB
Imports pRoMiSeProgramProperty
Imports pRoMiSeIDAndCode
Imports pRoMiSeUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSCAsianFeature
Imports FrontCenterObjectLib
Imports FrontCenterObjectLib.FrontCenterObjectUtil
Imports POSTypeClass
Imports POSTypeClass.POSTypeConstants
Imports FrontUtil
Imports FrontUtil.clsUtil
Imports FrontUtil.POSLanguageFunction
Imports POSDBSQLFront
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSTransactionSQL
Imports POSDBSQLFront.POSCashTransactionSQL
Imports POSDBSQLFront.POSVatTransactionSQL
Imports POSDBSQLFront.POSUtilSQL
Imports POSCalculateGPOrderModule
Imports POSAuthorizeAndMessageModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSReprintAndVoidModule.POSReprintAndVoidTransactionModule
Imports TransferTransAndGenSaleDoc
Imports clsAdjustFormAndControl
Imports POSFullTaxInvoice.POSFullTaxInvoice
Imports POSAfterEndDay.POSAfterEndDay
Imports POSFrontReport.POSFrontReport
Imports POSCalculateTransactionTime.POSCalculaterTransactionTime
Imports POSFocusControl.POSFocusControl
Imports POSPickTransSyncData
Partial Public Class POSMainManageTransaction

#Region "Reorder, Void, Update Transaction Detail, Clear transaction (Function)"

    ''' <summary>
    ''' Voids every order in the current sale and closes it as rolled back. The steps run in a fixed
    ''' order: payment check, staff authorization, order deletion, closing the order, transfer to
    ''' the real tables, and deposit reset. A False return at any step stops the later steps. Those
    ''' steps then do not run, but whatever earlier steps already wrote to the database stays
    ''' written.
    ''' </summary>
    Public Function ClearAllOrderInTransaction(ByRef transDetail As Data_TransactionDetail, _
                                      ByRef resultText As String) As Boolean

        'Check payment
        Dim checkPaymentTable As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
        ' An empty detail table skips the payment check, so a transaction with no stored rows can
        ' still be voided.
        If checkPaymentTable.Rows.Count <> 0 Then
            ' Only the first row's ReceiptID is checked. Any non-zero value means a receipt was
            ' already issued, so the void is refused with a localized message and nothing is
            ' changed.
            If checkPaymentTable.Rows(0)("ReceiptID") <> 0 Then

                resultText = GetLanguageText(LanguageGroup.FrontEnd, 114, "ไม่อนุญาตให้ทำการลบรายการได้ เนื่องจากรายการนี้ได้มีการเก็บเงินไปแล้ว")

                Return False
            End If
        End If

        Dim staffAutorize As New POSTypeClass.Data_POSAuthorize

        Dim isVerifyReason As Boolean = False
        ' When the shop property RequiredNoteForVoidTransaction is 1, the authorization dialog
        ' also asks for a reason. Any other value, for example 0, skips the reason prompt.
        If clsUtilData.POSShopProperty("RequiredNoteForVoidTransaction") = 1 Then
            isVerifyReason = True
        Else
            isVerifyReason = False
        End If

        ' Checks whether the logged-in staff member may use the Cancel_Current_Sale function,
        ' possibly prompting another staff member to authorize it. The resulting AuthorizeStaffID
        ' is recorded against the deleted orders.
        staffAutorize = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "Cancel_Current_Sale", _
                       GetLanguageText(LanguageGroup.FrontEnd, 11, "ไม่อนุญาตให้แก้ไขรายการ"), GetLanguageText(LanguageGroup.FrontEnd, 99, "ไม่อนุญาตให้ยกเลิกรายการขายนี้"), False, False, isVerifyReason, 1)

        ' An AuthorizeStaffID of -1 means authorization failed or was cancelled. resultText is
        ' cleared so the caller shows no extra error message.
        If staffAutorize.AuthorizeStaffID = -1 Then
            resultText = ""
            Return False
        End If

        ' Deletes all orders of the transaction. If this fails, resultText carries the reason and
        ' the transaction is left open, because the close and transfer steps below have not run
        ' yet.
        If clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, False, staffAutorize.AuthorizeStaffID, transDetail, resultText) = False Then
            Return False
        End If

        ' A single server timestamp is shared by the close and the transfer, so both records carry
        ' the same update time.
        Dim updateDate As String = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
        ' Marks the order as rolled back before it is transferred. The transfer below therefore
        ' moves a closed, voided transaction rather than an open one. This call's result is not
        ' checked.
        POSTransactionSQL.CloseTransactionOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, Enum_ProcessStatus.Rollback, updateDate)

        ' Copies the voided transaction from the front tables into the real tables, using the
        ' current program, shop and computer properties. A False result returns False, but the
        ' rollback status written above remains.
        If POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, _
                                                                                                  clsUtilData.POSProgramPropertyList, _
                                                                                                  clsUtilData.POSMainProperty, clsUtilData.POSShopProperty, clsUtilData.POSComputerProperty, False, _
                                                                                                  clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, clsUtilData.POSUseLockTableFunction, updateDate) = False Then

            Return False
        End If

        ' A sale opened from a deposit transaction has FromDepositTransactionID set to a non-zero
        ' value. The deposit's status is then set to 1 with its own fresh server timestamp. A
        ' value of 0 means there is no linked deposit.
        If transDetail.FromDepositTransactionID <> 0 Then
            Dim updateDateDeposit As String = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
            DepositTransactionSQL.SetDepositTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID, 1, clsUtilData.POSStaffData.iStaffID, updateDateDeposit, True)
        End If

        ' Clears the in-memory order list so the caller's transDetail matches the now-empty
        ' transaction.
        transDetail.OrderList.Clear()

        resultText = ""

        Return True

    End Function

#Region "Fast Food"

    ''' <summary>
    ''' Loads the latest fast-food transaction for this computer and shop on the given sale date
    ''' into transDetail. When none exists, transDetail is replaced by a new empty instance and
    ''' False is returned. The caller must therefore tell "no transaction" apart from a failed load
    ''' by checking whether transDetail is empty.
    ''' </summary>
    Public Function FastFood_GetExistTransaction(ByRef transDetail As Data_TransactionDetail, ByVal searchSaleDate As DateTime) As Boolean

        ' Only the date part of searchSaleDate is used, because it is formatted with
        ' FormatDateForMySQL.
        Dim dt As DataTable = GetLastestFastFoodTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID, clsUtilData.POSShopID, searchSaleDate.FormatDateForMySQL)

        If dt.Rows.Count = 0 Then
            transDetail = New Data_TransactionDetail

            Return False
        Else
            Dim resultText As String = ""
            ' This returns True when a row exists and its detail loads. Only the latest transaction
            ' for this computer, shop and sale date is loaded.
            If RefreshTransactionDetail(dt.Rows(0)("TransactionID"), dt.Rows(0)("ComputerID"), transDetail, resultText) = False Then
                Return False
            End If

            Return True
        End If

    End Function

    ''' <summary>
    ''' Overload that defaults the sale mode to FastFood.
    ''' </summary>
    Public Function FastFood_NewTransaction(ByVal noOfCustomer As Integer, _
                                            ByVal customerName As String, _
                                            ByVal memberID As Integer, _
                                            ByRef transDetail As Data_TransactionDetail, _
                                            ByRef resultText As String) As Boolean

        Return FastFood_NewTransaction(noOfCustomer, customerName, memberID, Enum_SaleMode.FastFood, transDetail, resultText)

    End Function

    Public Function FastFood_NewTransaction(ByVal noOfCustomer As Integer, _
                                            ByVal customerName As String, _
                                            ByVal memberID As Integer, _
                                            ByVal saleMode As Integer, _
                                            ByRef transDetail As Data_TransactionDetail, _
                                            ByRef resultText As String) As Boolean

        ' Creation is delegated to a shared helper. On success the new transaction is written back
        ' into transDetail through ByRef.
        Return CreateNewTransactionForFastFood(clsVariable, noOfCustomer, customerName, memberID, saleMode, transDetail, resultText)

    End Function

    ''' <summary>
    ''' Returns the transaction's queue name, generating one only when none exists and the sale mode
    ''' allows it. Example: a FastFood sale with an empty QueueName and program property 1021 at its
    ''' default 0 falls through to CreateQueueNameInTransaction, which fills transDetail.QueueName.
    ''' </summary>
    Public Function FastFood_CreateQueueName(ByRef transDetail As Data_TransactionDetail) As String

        ' A queue name that is already set is never regenerated, so repeated calls return the same
        ' value.
        If transDetail.QueueName <> "" Then
            Return transDetail.QueueName
        End If

        Select Case transDetail.SaleMode
            Case Enum_SaleMode.FastFood

                ' With property 1021 equal to 2, a FastFood sale returns its current, empty queue
                ' name and none is created.
                If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1021, 0) = 2 Then
                    Return transDetail.QueueName
                End If

            Case Enum_SaleMode.RetailSale

                ' RetailSale skips generation when property 1022 is 2 or property 1029 is 1. The
                ' 1022 check is tested first. Sale modes other than FastFood and RetailSale always
                ' reach the generator.
                If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1022, 0) = 2 Then
                    Return transDetail.QueueName
                ElseIf ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 1029, 0) = 1 Then
                    Return transDetail.QueueName
                End If
        End Select

        ' Generates the queue name and stores it in transDetail.QueueName, which is then returned.
        CreateQueueNameInTransaction(clsVariable, transDetail)

        Return transDetail.QueueName

    End Function

    ''' <summary>
    ''' Completes a transaction after an extra check for transactions whose TransactionAddtionalType
    ''' is 10. FastFood_CompleteTransaction does the same without that check.
    ''' </summary>
    Public Function FastFood_CloseCompleteTransaction(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' For type 10, CanOrderFromWebAPICloseTransaction can block completion and supply
        ' resultText. Completion is skipped when it returns False.
        If transDetail.TransactionAddtionalType = 10 Then
            If CanOrderFromWebAPICloseTransaction(clsVariable, transDetail, resultText) = False Then
                Return False
            End If
        End If

        Try

            ' Getting the server time is inside the Try. A database failure here, as well as one
            ' during completion, becomes resultText holding the full exception text.
            Dim updateDate As String = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
            CompleteTransaction(clsVariable, transDetail, updateDate)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Completes the transaction with the current server time and no status or web API checks. Any
    ''' exception is reported through resultText as ex.ToString.
    ''' </summary>
    Public Function FastFood_CompleteTransaction(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Try

            Dim updateDate As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
            CompleteTransaction(clsVariable, transDetail, updateDate)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Parks an open fast-food order. Statuses that are already parked or partly paid are accepted
    ''' unchanged, and any other status is rejected.
    ''' </summary>
    Public Function FastFood_HoldTransaction(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Select Case transDetail.TransactionStatus
            Case Enum_TransactionStatus.Open_FastFood_OpenOrder

                Dim updateDateHold As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
                ' Sets the hold flag to True in the database before updating the in-memory status.
                ' The stored status and transDetail.TransactionStatus then agree when
                ' ProcessAfterHoldTransaction runs.
                POSTransactionSQL.SetStatusHoldCurrentOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True, updateDateHold)

                transDetail.TransactionStatus = CInt(Enum_TransactionStatus.Hold_FastFood_HoldOrder)
                ProcessAfterHoldTransaction(clsVariable, transDetail)

                resultText = ""
                Return True

            ' Holding a transaction that is already held, half-paid or held from the web API is a
            ' no-op success. Calling this twice therefore does no harm.
            Case Enum_TransactionStatus.Pending_FastFood_PayHalf, _
                 Enum_TransactionStatus.Hold_FastFood_HoldOrder, _
                 Enum_TransactionStatus.Hold_Web_API

                'No processing
                resultText = ""
                Return True

            ' Any other status, such as a completed or voided transaction, returns False with a
            ' localized message and nothing is written.
            Case Else

                resultText = GetLanguageText(LanguageGroup.FrontEnd, 36, "Transaction Status is not Hold or Open Bill.")
                Return False

        End Select

    End Function

    ''' <summary>
    ''' Recalls a transaction by ID after reloading it from the database. An open order is returned
    ''' as is, and a held order is un-held. A paid or web API hold offers to complete it and never
    ''' returns it for editing.
    ''' </summary>
    Public Function FastFood_SelectHoldTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                   ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' A reload failure returns False with the reason from RefreshTransactionDetail, and the
        ' status is not examined.
        If RefreshTransactionDetail(transactionID, computerID, transDetail, resultText) = False Then
            Return False
        End If

        Select Case transDetail.TransactionStatus
            Case Enum_TransactionStatus.Open_FastFood_OpenOrder

                resultText = ""
                Return True

            Case Enum_TransactionStatus.Hold_FastFood_HoldOrder

                Dim updateDateHold As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
                ' Clears the hold flag in the database and sets the in-memory status back to
                ' Open_FastFood_OpenOrder, so the order can be edited again.
                POSTransactionSQL.SetStatusHoldCurrentOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, False, updateDateHold)

                transDetail.TransactionStatus = CInt(Enum_TransactionStatus.Open_FastFood_OpenOrder)

                resultText = ""
                Return True

            Case Enum_TransactionStatus.Pending_FastFood_PayHalf, _
                 Enum_TransactionStatus.Hold_Web_API

                ' Half-paid or web API held transactions are only offered for completion. If the
                ' user answers Yes, the transaction is completed with the current server time. If
                ' the answer is anything else, the transaction is left untouched.
                If POSFrontAuthorizeAndMessage.ConfirmDialog(GetLanguageText(LanguageGroup.FrontEnd, 86, "รายการที่เลือกจ่ายเงินเสร็จเรียบร้อยแล้ว คุณต้องการปิดรายการนี้ใช่หรือไม่"), _
                                                             GetLanguageText(LanguageGroup.FrontEnd, 87, "ยืนยันการปิดรายการ")) = DialogResult.Yes Then

                    Dim updateDate As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL
                    CompleteTransaction(clsVariable, transDetail, updateDate)

                End If

                resultText = ""
                ' Returns False with an empty resultText whichever button was chosen, so the
                ' caller does not open this transaction. An empty message separates this case from
                ' real errors, which carry a message.
                Return False

            Case Else

                resultText = GetLanguageText(LanguageGroup.FrontEnd, 36, "Transaction Status is not Hold/ Open Bill.")
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Deletes all orders of a held transaction, identified only by its IDs. The status is read
    ''' straight from the database, so the decision uses the stored state rather than any copy a
    ''' caller holds.
    ''' </summary>
    Public Function FastFood_ClearHoldTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        Dim transStatus As Enum_TransactionStatus = CInt(POSDBSQLFront.POSManageTransaction.GetCurrentTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, True))
        Dim transDetail As Data_TransactionDetail

        Select Case transStatus
            ' A refund transaction counts as success with no deletion, so callers clearing a list
            ' of holds can continue.
            Case Enum_TransactionStatus.RefundTransaction
                resultText = ""
                Return True
            Case Enum_TransactionStatus.Hold_FastFood_HoldOrder

                transDetail = New Data_TransactionDetail
                If RefreshTransactionDetail(transactionID, computerID, transDetail, resultText) = False Then
                    Return False
                End If

                ' Loads the full detail first because the delete overload needs transDetail. This
                ' overload takes fewer arguments than the one used in ClearAllOrderInTransaction
                ' and does not pass an authorizing staff ID.
                If clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, transDetail, resultText) = False Then
                    Return False
                End If

                resultText = ""
                Return True

            ' Any status other than held or refund fails with a localized message and no change.
            Case Else
                resultText = GetLanguageText(LanguageGroup.FrontEnd, 5, "รายการที่เลือกไม่ได้อยู่ในสถานะ hold แล้วอาจเป็นเพราะมีเครื่องอื่นกำลังใช้งานอยู่")
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Counts transactions of one sale mode that are in Open_Web_API status and match the given API
    ''' sale type, for the given computer.
    ''' </summary>
    Public Function FastFood_GetNumberOfHoldTransactionBySaleModeForNewOrderFromAPI(ByVal fromComputerID As Integer, ByVal saleMode As Integer, ByVal APISaleType As Integer) As Integer

        Return GetNumberOfHoldTransaction(clsVariable, False, fromComputerID, saleMode, Enum_TransactionStatus.Open_Web_API, "", True, APISaleType)

    End Function

    Public Function FastFood_ListOfHoldTransactionBySaleModeForNewOrderFromAPI(ByVal orderListBy As String, ByVal fromComputerID As Integer, ByVal saleMode As Integer, ByVal APISaleType As Integer, _
                                                                               ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        ' Lists the same web API orders that the count above counts, in the order named by
        ' orderListBy.
        Return ListHoldTransaction(clsVariable, holdTransactionList, saleMode, False, orderListBy, fromComputerID, Enum_TransactionStatus.Open_Web_API, "", True, APISaleType, resultText)

    End Function

    ''' <summary>
    ''' The count overloads below all pass False as the second argument and 0 as the last. They
    ''' differ only in sale mode and in the computer ID they pass.
    ''' </summary>
    Public Function FastFood_GetNumberOfHoldTransaction(ByVal fromComputerID) As Integer

        Return GetNumberOfHoldTransaction(clsVariable, False, fromComputerID, Enum_SaleMode.FastFood, "", Enum_TransactionStatus.Open_Web_API, False, 0)

    End Function

    Public Function FastFood_GetNumberOfHoldTransactionBySaleMode(ByVal fromComputerID As Integer, ByVal saleMode As Integer) As Integer

        Return GetNumberOfHoldTransaction(clsVariable, False, fromComputerID, saleMode, "", Enum_TransactionStatus.Open_Web_API, False, 0)

    End Function

    Public Function FastFood_GetNumberOfTakeAwayTransaction(ByVal fromComputerID As Integer) As Integer

        Return GetNumberOfHoldTransaction(clsVariable, False, fromComputerID, Enum_SaleMode.TakeAway, "", Enum_TransactionStatus.Open_Web_API, False, 0)

    End Function

    ''' <summary>
    ''' Uses this station's own computer ID as the source computer.
    ''' </summary>
    Public Function FastFood_GetNumberOfHoldTransaction() As Integer

        Return FastFood_GetNumberOfHoldTransaction(clsUtilData.POSComputerID)

    End Function

    Public Function FastFood_GetNumberOfTakeAwayTransaction() As Integer

        Return FastFood_GetNumberOfTakeAwayTransaction(clsUtilData.POSComputerID)

    End Function

    ''' <summary>
    ''' Counts held drive-thru transactions for the given computer.
    ''' </summary>
    Public Function FastFood_GetNumberOfDriveThruTransaction(ByVal fromComputerID As Integer) As Integer

        Return GetNumberOfHoldTransaction(clsVariable, False, fromComputerID, Enum_SaleMode.DriveThru, "", Enum_TransactionStatus.Open_Web_API, False, 0)

    End Function

    Public Function FastFood_ListOfHoldDriveThruTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                     ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return ListHoldTransaction(clsVariable, holdTransactionList, Enum_SaleMode.DriveThru, False, orderListBy, fromComputerID, "", Enum_TransactionStatus.Open_Web_API, False, 0, resultText)

    End Function

    Public Function FastFood_ListOfHoldTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                   ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return ListHoldTransaction(clsVariable, holdTransactionList, Enum_SaleMode.FastFood, False, orderListBy, fromComputerID, "", Enum_TransactionStatus.Open_Web_API, False, 0, resultText)

    End Function

    Public Function FastFood_ListOfHoldTransactionBySaleMode(ByVal orderListBy As String, ByVal fromComputerID As Integer, ByVal saleMode As Integer, _
                                                             ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return ListHoldTransaction(clsVariable, holdTransactionList, saleMode, False, orderListBy, fromComputerID, "", Enum_TransactionStatus.Open_Web_API, False, 0, resultText)

    End Function

    ''' <summary>
    ''' Convenience overload for fast-food holds from this station's own computer ID.
    ''' </summary>
    Public Function FastFood_ListOfHoldTransaction(ByVal orderListBy As String, _
                                                   ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return FastFood_ListOfHoldTransaction(orderListBy, clsUtilData.POSComputerID, holdTransactionList, resultText)

    End Function

    Public Function FastFood_ListOfHoldTakeAwayTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                           ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return ListHoldTransaction(clsVariable, holdTransactionList, Enum_SaleMode.TakeAway, False, orderListBy, fromComputerID, "", Enum_TransactionStatus.Open_Web_API, False, 0, resultText)

    End Function

    Public Function FastFood_ListOfHoldTakeAwayTransaction(ByVal orderListBy As String, _
                                                           ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return FastFood_ListOfHoldTakeAwayTransaction(orderListBy, clsUtilData.POSComputerID, holdTransactionList, resultText)

    End Function

    ''' <summary>
    ''' Passes an empty orderListBy, leaving the ordering to ListHoldTransaction's default handling
    ''' of an empty string.
    ''' </summary>
    Public Function FastFood_ListOfHoldTransaction(ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return FastFood_ListOfHoldTransaction("", holdTransactionList, resultText)

    End Function

    Public Function FastFood_ListOfHoldTakeAwayTransaction(ByRef holdTransactionList As List(Of POSTypeClass.Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return FastFood_ListOfHoldTakeAwayTransaction("", holdTransactionList, resultText)

    End Function


#End Region

#Region "Delivery"

    ''' <summary>
    ''' Counts delivery transactions of the Delivery type for the given computer. The transfer in
    ''' and transfer out counters below differ only in the delivery type they pass.
    ''' </summary>
    Public Function FastFood_GetNumberOfDeliveryTransaction(ByVal fromComputerID As Integer) As Integer

        Return GetNumberOfDeliveryTransaction(clsVariable, fromComputerID, Enum_DeliveryTransactionType.Delivery)

    End Function

    ''' <summary>
    ''' Unlike the parameterless hold counters, the parameterless delivery counters pass 0 as the
    ''' computer ID rather than this station's POSComputerID.
    ''' </summary>
    Public Function FastFood_GetNumberOfDeliveryTransaction() As Integer

        Return FastFood_GetNumberOfDeliveryTransaction(0)

    End Function

    Public Function FastFood_GetNumberOfDeliveryTransferOutTransaction(ByVal fromComputerID As Integer) As Integer

        Return GetNumberOfDeliveryTransaction(clsVariable, fromComputerID, Enum_DeliveryTransactionType.TransferOut)

    End Function

    Public Function FastFood_GetNumberOfDeliveryTransferOutTransaction() As Integer

        Return FastFood_GetNumberOfDeliveryTransferOutTransaction(0)

    End Function

    Public Function FastFood_GetNumberOfDeliveryTransferInTransaction(ByVal fromComputerID As Integer) As Integer

        Return GetNumberOfDeliveryTransaction(clsVariable, fromComputerID, Enum_DeliveryTransactionType.TransferIn)

    End Function

    Public Function FastFood_GetNumberOfDeliveryTransferInTransaction() As Integer

        Return FastFood_GetNumberOfDeliveryTransferInTransaction(0)

    End Function

    ''' <summary>
    ''' Fills deliveryTransactionList with Delivery-type transactions. The TransferIn and
    ''' TransferOut variants below use the same helper with their own type.
    ''' </summary>
    Public Function FastFood_ListOfDeliveryTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                       ByRef deliveryTransactionList As List(Of POSTypeClass.Data_DeliveryTransaction), ByRef resultText As String) As Boolean

        Return ListDeliveryTransaction(clsVariable, deliveryTransactionList, Enum_DeliveryTransactionType.Delivery, orderListBy, fromComputerID, resultText)

    End Function

    Public Function FastFood_ListOfDeliveryTransaction(ByVal orderListBy As String, _
                                                       ByRef deliveryTransactionList As List(Of POSTypeClass.Data_DeliveryTransaction), ByRef resultText As String) As Boolean

        ' The two-argument list overload uses this station's computer ID, whereas the
        ' parameterless counters pass 0, so the list and the count can cover different computers.
        Return FastFood_ListOfDeliveryTransaction(orderListBy, clsUtilData.POSComputerID, deliveryTransactionList, resultText)

    End Function

    Public Function FastFood_ListOfDeliveryTransaction(ByRef deliveryTransactionList As List(Of POSTypeClass.Data_DeliveryTransaction), ByRef resultText As String) As Boolean

        Return FastFood_ListOfDeliveryTransaction("", deliveryTransactionList, resultText)

    End Function

    Public Function FastFood_ListOfDeliveryTransferInTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                                 ByRef deliveryTransactionList As List(Of POSTypeClass.Data_DeliveryTransaction), ByRef resultText As String) As Boolean

        Return ListDeliveryTransaction(clsVariable, deliveryTransactionList, Enum_DeliveryTransactionType.TransferIn, orderListBy, fromComputerID, resultText)

    End Function

    Public Function FastFood_ListOfDeliveryTransferOutTransaction(ByVal orderListBy As String, ByVal fromComputerID As Integer, _
                                                        ByRef deliveryTransactionList As List(Of POSTypeClass.Data_DeliveryTransaction), ByRef resultText As String) As Boolean

        Return ListDeliveryTransaction(clsVariable, deliveryTransactionList, Enum_DeliveryTransactionType.TransferOut, orderListBy, fromComputerID, resultText)

    End Function

    ''' <summary>
    ''' Overload without a delivery time. It passes Date.MinValue, which the main overload stores as
    ''' a NULL delivery time.
    ''' </summary>
    Public Function Delivery_UpdateAddressDetail(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                 ByVal deliveryName As String, ByVal memberID As Integer, _
                                                 ByVal deliveryAddress1 As String, ByVal deliveryAddress2 As String, _
                                                 ByVal deliveryCity As String, ByVal proviceID As Integer, _
                                                 ByVal deliveryZipCode As String, ByVal deliveryTelephone As String, _
                                                 ByVal deliveryMobile As String, ByVal deliveryNote As String, ByRef resultText As String) As Boolean

        Return Delivery_UpdateAddressDetail(transactionID, computerID, deliveryName, memberID, _
                                            deliveryAddress1, deliveryAddress2, deliveryCity, proviceID, _
                                            deliveryZipCode, deliveryTelephone, deliveryMobile, deliveryNote, _
                                            Date.MinValue, resultText)

    End Function

    Public Function Delivery_UpdateAddressDetail(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                 ByVal deliveryName As String, ByVal memberID As Integer, _
                                                 ByVal deliveryAddress1 As String, ByVal deliveryAddress2 As String, _
                                                 ByVal deliveryCity As String, ByVal proviceID As Integer, _
                                                 ByVal deliveryZipCode As String, ByVal deliveryTelephone As String, _
                                                 ByVal deliveryMobile As String, ByVal deliveryNote As String, _
                                                 ByVal deliveryDateTime As DateTime, ByRef resultText As String) As Boolean

        Try
            '*** Convert Order DateAndTime String to MySQL Format ***
            Dim deliveryDateTimeText As String
            ' In VB, a DateTime compared with Nothing is compared with its default value,
            ' Date.MinValue. A call from the overload above therefore writes the literal NULL,
            ' while any real time is formatted for MySQL.
            If deliveryDateTime = Nothing Then
                deliveryDateTimeText = "NULL"
            Else
                deliveryDateTimeText = deliveryDateTime.FormatDateTimeForMySQL
            End If

            ' Upserts the delivery row: a row is inserted first if none exists, so the update
            ' below always has a row to change. Two stations saving the same new transaction at
            ' once could both see no row, since the check and insert are separate calls.
            If IsDeliveryTransactionExist(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID) = False Then
                POSDBSQLFront.POSManageTransaction.AddNewDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID)
            End If

            POSDBSQLFront.POSManageTransaction.UpdateDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                         transactionID, computerID, _
                                                                         deliveryName, memberID, _
                                                                         deliveryAddress1, deliveryAddress2, deliveryCity, _
                                                                         proviceID, deliveryZipCode, _
                                                                         deliveryTelephone, deliveryMobile, deliveryNote, _
                                                                         deliveryDateTimeText)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Saves a structured address with building, area levels, country and quote time through the
    ''' same insert-if-missing-then-update pattern. Exceptions from either call are returned as
    ''' resultText.
    ''' </summary>
    Public Function Delivery_UpdateAddressDetail(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                 ByVal deliveryName As String, ByVal memberID As Integer, _
                                                 ByVal customerID As Integer, ByVal addressName As String, ByVal buildingNo As String, _
                                                 ByVal floor As String, ByVal roomNumber As String, ByVal addressArea As String, _
                                                 ByVal addressNumber As String, ByVal soi As String, ByVal moo As String, _
                                                 ByVal address1 As String, ByVal address2 As String, ByVal city As String, _
                                                 ByVal district As String, ByVal proviceID As Integer, ByVal countryID As Integer, _
                                                 ByVal zipCode As String, ByVal generalDirection As String, _
                                                 ByVal areaLV1ID As Integer, ByVal areaLV2ID As Integer, ByVal areaLV3ID As Integer, _
                                                 ByVal telephone As String, ByVal mobile As String, ByVal deliveryNote As String, _
                                                 ByVal deliveryQuoteTime As Integer, ByRef resultText As String) As Boolean


        Try
            If IsDeliveryTransactionExist(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID) = False Then
                POSDBSQLFront.POSManageTransaction.AddNewDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID)
            End If

            POSDBSQLFront.POSManageTransaction.UpdateDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                         transactionID, computerID, _
                                                                         deliveryName, memberID, customerID, addressName, buildingNo, _
                                                                         floor, roomNumber, addressArea, addressNumber, soi, moo, _
                                                                         address1, address2, city, district, proviceID, countryID, zipCode, _
                                                                         generalDirection, areaLV1ID, areaLV2ID, areaLV3ID, _
                                                                         telephone, mobile, deliveryNote, deliveryQuoteTime)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True
    End Function

    ''' <summary>
    ''' Fills the delivery address from a saved customer address record rather than from individual
    ''' fields. The delivery row is created first if missing.
    ''' </summary>
    Public Function Delivery_UpdateAddressDetail(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                 ByVal customerAddressID As Integer, ByVal memberID As Integer, _
                                                 ByVal deliveryQuoteTime As Integer, _
                                                 ByVal deliveryNote As String, ByRef resultText As String) As Boolean

        Try
            If IsDeliveryTransactionExist(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID) = False Then
                POSDBSQLFront.POSManageTransaction.AddNewDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID)
            End If

            ' The result and resultText come straight from
            ' Delivery_UpdateAddressFromCustomerAddress. Only exceptions are caught here.
            Return Delivery_UpdateAddressFromCustomerAddress(clsVariable, transactionID, computerID, customerAddressID, memberID, _
                                                             deliveryQuoteTime, deliveryNote, resultText)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Assigns a dispatcher to a delivery transaction. Validation and messages come from
    ''' UpdateDeliveryDispatcher.
    ''' </summary>
    Public Function Delivery_UpdateDispatchID(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                              ByVal dispatchID As Integer, ByRef resultText As String) As Boolean

        Return UpdateDeliveryDispatcher(clsVariable, transactionID, computerID, dispatchID, resultText)

    End Function

    ''' <summary>
    ''' Records the destination shop and contact details when a delivery is transferred out to
    ''' another shop.
    ''' </summary>
    Public Function Delivery_SetTransferOutDetail(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                  ByVal toShopID As Integer, ByVal transferOutName As String, _
                                                  ByVal transferOutTelephone As String, ByVal transferOutMobile As String, _
                                                  ByVal transferOutNote As String, _
                                                  ByRef resultText As String) As Boolean

        Return SetDeliveryTransferOutTransaction(clsVariable, transactionID, computerID, toShopID, transferOutName, _
                                                 transferOutTelephone, transferOutMobile, transferOutNote, _
                                                 resultText)

    End Function

    ''' <summary>
    ''' Stamps the moment the delivery left for the customer with the server time.
    ''' </summary>
    Public Function Delivery_ToCustomerTime(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                            ByRef resultText As String) As Boolean

        ' The server time is fetched before the Try, so a failure there is not turned into
        ' resultText and is thrown to the caller.
        Dim updateDate As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL

        Try

            DeliverySQL.UpdateToCustomerTimeInDelivery(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, updateDate)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Stamps the delivery completion time with the server time. Failures follow the same pattern
    ''' as Delivery_ToCustomerTime.
    ''' </summary>
    Public Function Delivery_CompleteDeliveryTime(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                            ByRef resultText As String) As Boolean

        Dim updateDate As String = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn).FormatDateTimeForMySQL

        Try

            DeliverySQL.UpdateCompleteTimeInDelivery(clsVariable.POSDBUtil, clsVariable.POSConn, transactionID, computerID, updateDate)

        Catch ex As Exception

            resultText = ex.ToString
            Return False

        End Try

        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Reverses the sending of a transfer-out delivery through CancelSendFromDeliveryTransferOut,
    ''' which supplies resultText.
    ''' </summary>
    Public Function Delivery_CancelSendToDestinationForDeliveryTransferOut(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                                           ByRef resultText As String) As Boolean

        Return CancelSendFromDeliveryTransferOut(clsVariable, transactionID, computerID, resultText)

    End Function

#End Region

#Region "Print Job Order"

    ''' <summary>
    ''' Returns the print number count held by the order manager for the given group of source
    ''' computer IDs, which is passed as a single string.
    ''' </summary>
    Public Function PrintJobOrder_GetNoOfPrintJobOrderDetail(ByVal groupOfOrderFromComputerID As String) As Integer

        Return clsVariable.clsManageOrder.GetNumberOfPrintNoInPrintJobOrder(groupOfOrderFromComputerID)

    End Function

#Region "Redirect Print Job Order to other printer (FastFood Restaurant Mode Server)"

    ''' <summary>
    ''' Sends kitchen display output to the given printer until
    ''' RedirectPrinter_ClearKDSTemporaryPrinter removes the redirect.
    ''' </summary>
    Public Function RedirectPrinter_SetKDSToTemporaryPrinter(ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean

        Return clsVariable.clsManageOrder.RedirectPrinter_SetKDSToTemporaryPrinter(toPrinterID, resultText)

    End Function

    Public Function RedirectPrinter_ClearKDSTemporaryPrinter(ByRef resultText As String) As Boolean

        Return clsVariable.clsManageOrder.RedirectPrinter_ClearKDSTemporaryPrinter(resultText)

    End Function

    ''' <summary>
    ''' Returns whether a redirect is active and fills redirectToPrinter with its target through
    ''' ByRef.
    ''' </summary>
    Public Function RedirectPrinter_IsKDSRedirectToPrinter(ByRef redirectToPrinter As Data_RedirectPrinterTo) As Boolean

        Return clsVariable.clsManageOrder.RedirectPrinter_IsKDSRedirectToPrinter(redirectToPrinter)

    End Function

    Public Function RedirectPrinter_GetLastKDSRedirectToPrinterID() As Integer

        Return clsVariable.clsManageOrder.RedirectPrinter_GetLastKDSRedirectToPrinterID

    End Function

#End Region

#End Region

#Region "Submit Order"

    ''' <summary>
    ''' Submits and prints the order with the flag set to True. ConfirmOrder calls the same routine
    ''' with False, and that flag is the only difference between the two.
    ''' </summary>
    Public Function SubmitOrderToKitchen(ByRef transDetail As Data_TransactionDetail, _
                                         ByRef resultText As String) As Boolean

        Return TransactionModule.SubmitAndPrintOrder(clsVariable, True, transDetail, resultText)

    End Function

    ''' <summary>
    ''' Same as SubmitOrderToKitchen but passes False to SubmitAndPrintOrder. Results and messages
    ''' come from that routine.
    ''' </summary>
    Public Function ConfirmOrder(ByRef transDetail As Data_TransactionDetail, _
                                 ByRef resultText As String) As Boolean

        Return TransactionModule.SubmitAndPrintOrder(clsVariable, False, transDetail, resultText)

    End Function

#End Region

#End Region

End Class
