' Loads, creates and queries front-terminal sale transactions through POSDBSQLFront SQL helpers,
' reporting success as a Boolean with a message in resultText that is emptied on success. The
' table-based RefreshTransactionDetail finds the table's current transaction and passes its ID
' pair to the ID-based overload. That overload builds a fresh Data_TransactionDetail from the
' database row, adds split, delivery and deposit data, retries failing database steps and sets
' sale-mode properties in clsUtilData. CreateNewTransactionForFastFood inserts a new transaction
' and then calls that overload to return the stored state. The remaining functions search
' order-book records, print a reference number and count check-bill calls.
Imports FrontCenterObjectLib
Imports ProgramLanguageResource.MainLanguageResource
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSTypeClass
Imports POSMySQL.POSControl
Imports POSMySQL.POSObjectNameClass
Imports POSDBSQLFront
Imports POSDBSQLFront.POSTransactionSQL
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports pRoMiSeProgramProperty.clsProgramProperty
Imports POSReceiptObjectModel
Imports POSDBSQLFront.POSMoveTable
Imports POSSessionModule.FrontSessionModule
Imports POSPrintReceiptModule.PrintReceiptModule
Imports POSPrintReceiptModule.clsUtilityForPrintReceiptModule
Imports POSPrintReceiptModule
Imports POSMainManageTransaction.BillFormatModule
Imports POSUpdateSQLModule.FrontUpdateDataModule
Imports POSFrontReport.ReportModule
Imports System.Data.SqlClient
Imports POSDBSQLFront.POSManageTransaction

Partial Module TransactionModule

    ''' <summary>
    ''' Reads order-book rows for bookNumber and orderNo on the current POS date and turns each row
    ''' into a Data_SearchProductInOrderResult. It always returns True. When no rows come back it
    ''' returns early with an empty list and leaves resultText as the caller passed it.
    ''' </summary>
    Friend Function SearchOrderBookRecordDetail(ByVal clsVariable As ClassGlobalVariable, ByVal bookNumber As String, ByVal orderNo As Integer, ByRef searchResult As List(Of Data_SearchProductInOrderResult), ByRef resultText As String) As Boolean
        ' The list is created before the query, so callers get an empty list rather than Nothing
        ' when no rows match.
        searchResult = New List(Of Data_SearchProductInOrderResult)
        Dim dtSearchResult As DataTable
        Dim rowOfResult As Integer
        Dim sProductName As String
        Dim dtOrderDateTime As DateTime

        Dim dateToQuery As String
        ' The query date comes from the POS business date in clsUtilData, not from the server
        ' clock.
        dateToQuery = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)

        dtSearchResult = SearchOrderBookRecordFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            bookNumber, orderNo, dateToQuery)
        If dtSearchResult.Rows.Count = 0 Then
            Return True
        End If

        For rowOfResult = 0 To dtSearchResult.Rows.Count - 1
            ' Nullable text columns are overwritten with "" in the DataTable itself, so the later
            ' implicit conversions to String for the result object do not throw on DBNull.
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("TableName")) Then
                dtSearchResult.Rows(rowOfResult)("TableName") = ""
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("TransactionName")) Then
                dtSearchResult.Rows(rowOfResult)("TransactionName") = ""
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("QueueName")) Then
                dtSearchResult.Rows(rowOfResult)("QueueName") = ""
            End If

            ' A ProductID of 0 takes its display name from OtherFoodName instead of ProductName.
            ' For example, a row with ProductID 0 and OtherFoodName "Soup" yields "Soup".
            If dtSearchResult.Rows(rowOfResult)("ProductID") = 0 Then
                sProductName = dtSearchResult.Rows(rowOfResult)("OtherFoodName")
            Else
                sProductName = dtSearchResult.Rows(rowOfResult)("ProductName")
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("StaffCode")) Then
                dtSearchResult.Rows(rowOfResult)("StaffCode") = ""
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("StaffFirstName")) Then
                dtSearchResult.Rows(rowOfResult)("StaffFirstName") = ""
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("StaffLastName")) Then
                dtSearchResult.Rows(rowOfResult)("StaffLastName") = ""
            End If
            If IsDBNull(dtSearchResult.Rows(rowOfResult)("ComputerName")) Then
                dtSearchResult.Rows(rowOfResult)("ComputerName") = ""
            End If
            ' A null submit time becomes Nothing, which for a DateTime is its minimum value.
            If Not IsDBNull(dtSearchResult.Rows(rowOfResult)("SubmitOrderDateTime")) Then
                dtOrderDateTime = dtSearchResult.Rows(rowOfResult)("SubmitOrderDateTime")
            Else
                dtOrderDateTime = Nothing
            End If
            ' IDs, amount, price, status and NoPrintBill are passed without null checks, so each
            ' of these columns must hold a value.
            searchResult.Add(Data_SearchProductInOrderResult.NewSearchProductResult(dtSearchResult.Rows(rowOfResult)("TransactionID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("ComputerID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("OrderDetailID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("TransactionName"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("SaleMode"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("QueueName"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("ProductID"), _
                                                                                    sProductName, _
                                                                                    dtSearchResult.Rows(rowOfResult)("Amount"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("Price"), _
                                                                                    dtOrderDateTime, _
                                                                                    dtSearchResult.Rows(rowOfResult)("OrderStatusID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("NoPrintBill"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("OrderStaffID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("StaffCode"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("StaffFirstName"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("StaffLastName"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("OrderComputerID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("ComputerName"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("TableID"), _
                                                                                    dtSearchResult.Rows(rowOfResult)("TableName")))

        Next

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Prints the reference number of one transaction, identified by its ID and computer ID. Any
    ''' exception is caught and returned as False, with the exception text in resultText.
    ''' </summary>
    Friend Function PrintTransactionReferenceNoToPrinter(ByVal clsVariable As ClassGlobalVariable, ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        ' Exactly one copy is requested.
        Const noOfPrint As Integer = 1
        Try
            clsVariable.clsPrintReceipt.PrintTransactionReferenceNo(transactionID, computerID, noOfPrint, True)
        Catch ex As Exception
            resultText = "Error At Print Queue Customer Detail" & vbLf & ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    '#62 change GetCurrentTransactionIDComputerID 09/03/2013
    Friend Function RefreshTransactionDetail(ByVal clsVariable As ClassGlobalVariable, ByVal tableID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Table-based overload. It looks up the current transaction for tableID in this shop,
        ' reloads it with the ID overload, then binds it to the table. On return resultID is 0, or
        ' 1 when no transaction is found; any other value comes from the ID overload.
        resultID = 0
        ' Both status values travel as a single comma-separated string, "1, 2", in one argument.
        Dim sTransactionStatus As String = CStr(1) & ", " & CStr(2)

        Dim dtCurrentTrans As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, sTransactionStatus, clsUtilData.POSShopID)

        If dtCurrentTrans.Rows.Count = 0 Then
            transDetail = New Data_TransactionDetail
            resultID = 1
            resultText = "Transaction Not Found For This Table."
            Return False
        End If

        ' If several transactions match the table, only the first returned row is used.
        Dim transactionID As Integer = dtCurrentTrans.Rows(0)("TransactionID")
        Dim computerID As Integer = dtCurrentTrans.Rows(0)("ComputerID")
        ' A failure in the ID overload passes its resultID and resultText straight back to the
        ' caller.
        If RefreshTransactionDetail(clsVariable, transactionID, computerID, transDetail, resultID, resultText) = False Then
            Return False
        End If

        ' A stored TableID of 0 is written back to the database as this table, so later lookups by
        ' table find the transaction.
        If transDetail.TableID = 0 Then
            UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tableID)
        End If
        ' The in-memory TableID is always set to the requested table, even when split data set it
        ' to the original transaction's table.
        transDetail.TableID = tableID

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' ID-based overload that every path in this module uses to build transDetail. The steps run in
    ''' this order: read the row, fill fields and split data, pick the delivery source, set
    ''' sale-mode properties, run the order sale-mode update, refresh orders and discounts, handle
    ''' deposits, then create a reference number if needed.
    ''' </summary>
    Friend Function RefreshTransactionDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Refresh TransactionDetail : Start", "")
        End If

        resultID = 0
        Dim dtTransDetail As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)

        ' A new object is built on each call, so nothing from an earlier refresh carries over. The
        ' IDs are set before the empty check, so even a failed call returns them.
        transDetail = New Data_TransactionDetail
        transDetail.TransactionID = transID
        transDetail.ComputerID = transComID
        If dtTransDetail.Rows.Count = 0 Then
            ' With no detail row, a transaction split from another one still counts as success,
            ' but only its two IDs are filled in.
            Dim isSplitFromOtherTransaction As Boolean = POSTransactionSQL.IsTransactionSplitFromOtherTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)

            If isSplitFromOtherTransaction = True Then
                resultText = ""
                Return True
            End If
            ' resultID 1 marks the not-found case for the caller.
            resultID = 1
            resultText = "Transaction Not Found."
            Return False
        End If

        'MySQL defines TRUE = 1 by default, so check against 0
        If dtTransDetail.Rows(0)("IsSplitTransaction") = 0 Then
            transDetail.IsSplitTransaction = False
        Else
            transDetail.IsSplitTransaction = True
        End If

        If dtTransDetail.Rows(0)("HasOrder") = 0 Then
            transDetail.HasOrder = False
        Else
            transDetail.HasOrder = True
        End If

        transDetail.TransactionStatus = dtTransDetail.Rows(0)("TransactionStatusID")
        transDetail.SaleMode = dtTransDetail.Rows(0)("SaleMode")
        ' SaleDate is the POS business date, not a value from the row.
        transDetail.SaleDate = clsUtilData.POSCurrentDate
        transDetail.TableID = dtTransDetail.Rows(0)("TableID")
        If Not IsDBNull(dtTransDetail.Rows(0)("ReferenceNo")) Then
            transDetail.ReferenceNo = dtTransDetail.Rows(0)("ReferenceNo")
        Else
            transDetail.ReferenceNo = ""
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("OpenTime")) Then
            transDetail.OpenTime = dtTransDetail.Rows(0)("OpenTime")
        Else
            transDetail.OpenTime = Nothing
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("BeginTime")) Then
            transDetail.BeginTime = dtTransDetail.Rows(0)("BeginTime")
        Else
            transDetail.BeginTime = Nothing
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("EndTime")) Then
            transDetail.EndTime = dtTransDetail.Rows(0)("EndTime")
        Else
            transDetail.EndTime = Nothing
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("PrintWarningTime")) Then
            transDetail.PrintWarningTime = dtTransDetail.Rows(0)("PrintWarningTime")
        Else
            transDetail.PrintWarningTime = Nothing
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("TransactionName")) Then
            transDetail.TransacionName = dtTransDetail.Rows(0)("TransactionName")
        Else
            transDetail.TransacionName = ""
        End If
        If Not IsDBNull(dtTransDetail.Rows(0)("QueueName")) Then
            transDetail.QueueName = dtTransDetail.Rows(0)("QueueName")
        Else
            transDetail.QueueName = ""
        End If
        ' These columns are read without null checks, so a DBNull in any of them would throw
        ' during conversion.
        transDetail.NoCustomer = dtTransDetail.Rows(0)("NoCustomer")
        transDetail.NoCustomerWhenOpen = dtTransDetail.Rows(0)("NoCustomerWhenOpen")
        transDetail.CallForCheckBill = dtTransDetail.Rows(0)("CallForCheckBill")
        transDetail.NoPrintBillDetail = dtTransDetail.Rows(0)("NoPrintBillDetail")
        transDetail.BillDetailReferenceNo = dtTransDetail.Rows(0)("BillDetailReferenceNo")
        transDetail.FromDepositTransactionID = dtTransDetail.Rows(0)("FromDepositTransactionID")
        transDetail.FromDepositComputerID = dtTransDetail.Rows(0)("FromDepositComputerID")
        transDetail.IsFromOtherTransaction = dtTransDetail.Rows(0)("IsFromOtherTransaction")
        ' Customer data is built from the same row, so it matches the transaction fields read
        ' above.
        transDetail.CustomerDetail = clsUtilData.SetCustomerDetailData(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransDetail.Rows(0))
        'Split Transaction Detail (If Have)
        transDetail.SplitNo = 0
        transDetail.SplitName = ""
        transDetail.SplitFromTransactionID = 0
        transDetail.SplitFromComputerID = 0
        ' For status 15, split data is fetched with retries. A failing query is logged through
        ' InsertErrorDetail and tried again. The third failure (i = 3, which is over 2) returns
        ' False with the raw exception text. An empty result counts as success and keeps the
        ' defaults set above.
        If transDetail.TransactionStatus = 15 Then
            Dim hasGetSplitData As Boolean = False
            Dim dtSplitData As New DataTable
            Dim i As Integer = 0
            While hasGetSplitData = False
                Try
                    dtSplitData = SplitTransactionSQL.GetSplitNoAndOriginalTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
                    If dtSplitData.Rows.Count <> 0 Then
                        transDetail.SplitNo = dtSplitData.Rows(0)("SplitNo")
                        ' The split name combines the table name of the split row's TableID with
                        ' its split number.
                        transDetail.SplitName = clsUtilData.CreateSplitTableName(POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, dtSplitData.Rows(0)("TableID")), dtSplitData.Rows(0)("SplitNo"))
                        transDetail.SplitFromTransactionID = dtSplitData.Rows(0)("TransactionID")
                        transDetail.SplitFromComputerID = dtSplitData.Rows(0)("ComputerID")
                        ' TableID and IsSplitTransaction are replaced by the values of the split
                        ' row, overriding what the transaction row held.
                        transDetail.TableID = dtSplitData.Rows(0)("TableID")
                        transDetail.IsSplitTransaction = True
                    End If
                    hasGetSplitData = True
                Catch ex As Exception
                    i = i + 1
                    resultText = "Error At Get Split No And Original Transaction For TransactionID = " & transID & ", ComputerID = " & transComID & ":" & ex.ToString
                    POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                    If i > 2 Then
                        resultText = ex.ToString
                        Return False
                    End If
                End Try
            End While
        End If
        ' Only sale mode 3 reads a delivery source ID; every other mode gets 0.
        If transDetail.SaleMode = 3 Then
            transDetail.DeliverySourceID = DeliverySQL.GetDeliverySourceID(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        Else
            transDetail.DeliverySourceID = 0
        End If

        Try
            ' CInt runs inside a Try, so a null or unconvertible value falls back to 0 instead of
            ' failing the refresh.
            transDetail.TransactionAddtionalType = CInt(dtTransDetail.Rows(0)("TransactionAdditionalType"))
        Catch ex As Exception
            transDetail.TransactionAddtionalType = 0
        End Try

        ' This sets shared properties in clsUtilData from this transaction's sale mode. Later code
        ' in the process therefore sees the mode of the transaction refreshed last.
        clsUtilData.SetAllPropertyBySaleMode(transDetail.SaleMode)

        Dim hasUpdateZeroSaleMode As Boolean = False
        Dim numberOfRetry As Integer = 0
        ' Uses the same retry pattern as the split lookup: each failure is logged, and the third
        ' failure returns False with the exception text.
        While hasUpdateZeroSaleMode = False
            Try
                POSTransactionSQL.UpdateZeroSaleModeInOrderToDefaultSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleMode)
                hasUpdateZeroSaleMode = True
            Catch ex As Exception
                numberOfRetry = numberOfRetry + 1
                resultText = "Error At UpdateZeroSaleModeInOrderToDefaultSaleMode For TransactionID = " & transID & ", ComputerID = " & transComID & ":" & ex.ToString
                POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)
                If numberOfRetry > 2 Then
                    resultText = ex.ToString
                    Return False
                End If
            End Try
        End While

        ' Order and discount detail is refreshed after the sale-mode update, so it reads the
        ' orders as updated.
        clsVariable.clsManageOrder.RefreshTransactionOrderAndDiscountDetail(transDetail)
        ' Deposit handling runs only when the transaction was made from a deposit transaction. Its
        ' failure aborts the refresh with the message it set.
        If transDetail.FromDepositTransactionID <> 0 Then
            If DepositTransactionModule.CheckAndInsertAddDepositToProductInTransaction(clsVariable, transDetail, resultText) = False Then
                Return False
            End If
        End If
        ' The customer display device is reset only for calls that did not come from the web
        ' service.
        If clsVariable.FromWebService = False Then
            FrontDisplayDevice.FrontDisplayDevice.DisplayDefaultTextInDisplayDevice()
        End If

        ' With the Chinese main-system setting, a missing reference number is created here and
        ' stored in transDetail. If creation fails, the refresh fails too.
        If clsUtilData.POSMainSystemCompany = POSMainSystemCompanyType_Chinese And transDetail.ReferenceNo = "" Then
            Dim sRefNo As String = ""
            If AutoCreateTransactionReferenceNo(clsVariable, transID, transComID, sRefNo, resultText) = False Then
                Return False
            End If
            transDetail.ReferenceNo = sRefNo
        End If

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Refresh TransactionDetail : Finish", " ")
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Opens a new transaction on this computer for the current staff member and POS date, then
    ''' returns it reloaded from the database. Delivery setup or the reload can make it return
    ''' False.
    ''' </summary>
    Friend Function CreateNewTransactionForFastFood(ByVal clsVariable As ClassGlobalVariable, ByVal noOfCustomer As Integer, ByVal customerName As String, ByVal memberID As Integer, ByVal saleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim dtMember As DataTable
        Dim mPriceGroupID As Integer
        Dim transID, transComID As Integer
        Dim transDate, dtCurrent As Date
        Dim strCurrent As String

        transID = 0
        transComID = 0

        ' The customer count is capped. For example, 25000 becomes 20000, while values up to 20000
        ' pass unchanged.
        If noOfCustomer > 20000 Then
            noOfCustomer = 20000
        End If
        transDate = clsUtilData.POSCurrentDate
        ' Server time supplies the stored open timestamp and the time used for the member
        ' promotion lookup. transDate stays the POS business date.
        dtCurrent = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        strCurrent = FormatDateTimeForMySQL(dtCurrent)

        ' With no member (ID 0 or less), or a member ID that matches no record, the price group is
        ' 0.
        If memberID > 0 Then
            dtMember = POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)
            If dtMember.Rows.Count = 0 Then
                mPriceGroupID = 0
            Else
                mPriceGroupID = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID(dtCurrent, dtMember.Rows(0)("MemberGroupID"), transDate)
            End If
        Else
            mPriceGroupID = 0
        End If

        ' The new ID is allocated for this computer. The pair (transID, POSComputerID) is the key
        ' used by every later call.
        transID = GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID)
        transComID = clsUtilData.POSComputerID

        AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                          transID, transComID, clsUtilData.POSStaffData.iStaffID, _
                          customerName, saleMode, noOfCustomer, transDate, strCurrent, clsUtilData.POSShopID, memberID, mPriceGroupID)

        Select Case saleMode
            ' Sale modes 3 and 4 also get a delivery record. If that fails, the function returns
            ' False with the delivery module's message.
            Case 3, 4
                If DeliveryModule.AddNewDeliveryTransaction(clsVariable, transID, transComID, memberID, resultText) = False Then
                    Return False
                End If
        End Select

        ' A reference number is created at open time only when the setting equals 1.
        If clsUtilData.POSCreateReferenceNoForTransaction = 1 Then
            Dim sRefNo As String = ""
            AutoCreateTransactionReferenceNo(clsVariable, transID, transComID, sRefNo, resultText)
        End If


        ' Reloading through the ID overload makes transDetail reflect the stored row. The literal
        ' 0 passed for resultID means the caller receives no not-found code.
        If RefreshTransactionDetail(clsVariable, transID, transComID, transDetail, 0, resultText) = False Then
            Return False
        End If

        If clsVariable.FromWebService = False Then
            FrontDisplayDevice.FrontDisplayDevice.DisplayDefaultTextInDisplayDevice()
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Counts the transactions marked as calling for the check bill, for the current POS date in
    ''' this shop.
    ''' </summary>
    Friend Function GetNumberOfCallForCheckBillTransaction(ByVal clsVariable As ClassGlobalVariable) As Integer
        Return NumberOfCallForCheckBill(clsVariable.POSDBUtil, clsVariable.POSConn, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate), clsUtilData.POSShopID)
    End Function

End Module
