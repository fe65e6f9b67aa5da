' Holds three groups of point-of-sale helpers: a minimum-stock check that reads a program property
' and shows low-stock materials, SQL routines for the kitchen display (KDS) front table, and KDS
' workflow functions that build transactions and orders. The KDS front table
' KDSTransactionDetailFront is shared state: InsertNewKDSDetail fills it from
' OrderTransactionFront, the status routines update it, GetKDSTransaction reads it joined to
' OrderTransactionFront, and MoveYesterDayKDSTransactionToRealTable empties older sale dates into
' KDSTransactionDetail. KDS_ChangeKDSStatusProcess connects the status update to the transfer of
' the whole sale out of the front tables. Values are spliced into SQL text, so callers must pass
' them already formatted as SQL literals.
Imports POSMySQL.POSControl.CDBUtil
Imports MySql.Data.MySqlClient
Imports POSTypeClass
Imports POSInventoryStockCardModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSTypeClass.Data_KDSTransactionDetail
Imports TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument
Imports FrontUtil.clsUtilData
Imports pRoMiSeProgramProperty.ProgramPropertyFunction

Module InventoryModule

    ''' <summary>
    ''' Rebuilds minimumStockList from the stock card module for the current inventory and sale
    ''' date, using the filter chosen by the minimumStockOption program property. Returns False
    ''' after logging and showing the error text when the lookup fails; the ByRef list is replaced
    ''' with a new empty list before the lookup runs.
    ''' </summary>
    Friend Function RefreshCurrentMinimumStockList(ByVal clsVariable As ClassGlobalVariable, ByRef minimumStockList As List(Of MaterialForDisplayMinimumStock_Data)) As Boolean
        Dim option_MinimumStock_Type As StockCardModule.ReturnLessThanMinimumStockType
        Dim minimumStockProList As String = ""
        Dim minimumStockProType As String
        Dim resultText As String = ""

        minimumStockList = New List(Of MaterialForDisplayMinimumStock_Data) 'For Refresh Data

        'Get Program Property
        minimumStockProList = GetProgramPropertyTextValue(POSProgramPropertyList, PROGRAM_PROPERTY_ID.minimumStockOption)
        ' A missing or non-numeric property value falls back to the full-list option, so CInt
        ' below cannot fail on text.
        If Not IsNumeric(minimumStockProList) Then minimumStockProList = enumMInimumStockListOption.isShowFullList
        ' Maps each option to the filter the stock module applies: the full-list option becomes
        ' ReturnLessThanMinimumStock, the two "lesser or equal" options become their matching
        ' types, and any other number (for example 9) turns the check off with
        ' NoCheckMinimumStock.
        Select Case CInt(minimumStockProList)
            Case enumMInimumStockListOption.isShowFullList
                option_MinimumStock_Type = StockCardModule.ReturnLessThanMinimumStockType.ReturnLessThanMinimumStock
            Case enumMInimumStockListOption.isShowLesserEqualMinimumStock
                option_MinimumStock_Type = StockCardModule.ReturnLessThanMinimumStockType.ReturnLessThanEqualMinimumStock
            Case enumMInimumStockListOption.isShowLesserEqualMinimumSaleStock
                option_MinimumStock_Type = StockCardModule.ReturnLessThanMinimumStockType.ReturnLessThanEqualMinimumSaleStock
            Case Else
                option_MinimumStock_Type = StockCardModule.ReturnLessThanMinimumStockType.NoCheckMinimumStock
        End Select

        ' The fixed arguments False, 0, 1, 1, 1 are passed as they stand, and the result rows are
        ' written into minimumStockList through its ByRef parameter.
        If Not StockCardModule.ReturnListOfMinimumStockDetail(clsVariable.POSDBUtil, clsVariable.POSConn, POSInvID, POSCurrentDate, _
                          False, 0, 1, 1, _
                          1, option_MinimumStock_Type, _
                          POSStaffData.iStaffID, minimumStockList, _
                          resultText) Then
            ' The failure is written to the error detail table with a "Refresh Minimum Stock"
            ' prefix before the dialog shows, so it is recorded even if the message is dismissed.
            minimumStockProType = "Refresh Minimum Stock : " & resultText
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, minimumStockProType)
            MessageDialog(resultText, "Error", MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Refreshes the minimum-stock list and shows it in frmListMaterialMinimumStock; exitProgram
    ''' comes back True only when the form reports Yes. A failed refresh returns with exitProgram
    ''' False and no form shown.
    ''' </summary>
    Friend Sub CheckAndDisplayMaterialMinimumStock(ByVal clsVariable As ClassGlobalVariable, ByVal isCheckWhenStartProgram As Boolean, ByRef exitProgram As Boolean)
        Dim minimumStockList As New List(Of MaterialForDisplayMinimumStock_Data)
        Dim frmList As frmListMaterialMinimumStock
        exitProgram = False

        minimumStockList = New List(Of MaterialForDisplayMinimumStock_Data)

        'Refresh Minimum Stock
        If Not RefreshCurrentMinimumStockList(clsVariable, minimumStockList) Then Exit Sub

        ' At program start an empty list skips the form entirely; when called at any other time
        ' the form opens even with zero rows, so the user still sees the result.
        If minimumStockList.Count = 0 Then
            If isCheckWhenStartProgram Then
                exitProgram = False
                Exit Sub
            End If
        End If

        frmList = New frmListMaterialMinimumStock(clsVariable, minimumStockList, isCheckWhenStartProgram)
        frmList.ShowDialog()

        ' The form is disposed only after its ExitProgramResult has been read, because that value
        ' lives on the form.
        If frmList.ExitProgramResult = Windows.Forms.DialogResult.Yes Then exitProgram = True Else exitProgram = False
        frmList.Dispose()

    End Sub

End Module

''' <summary>
''' Static SQL routines for the kitchen display front table, keyed by the pair TransactionID and
''' ComputerID, since transaction IDs are only unique per computer.
''' </summary>
Class KDSSQL

    ''' <summary>
    ''' Marks one KDS transaction as finished, storing the staff and time and setting KDSStatus to
    ''' FinishOrder, and returns the result of sqlExecute. finishDateTime is placed into the SQL
    ''' unquoted, so it must already be a valid MySQL literal such as the output of
    ''' FormatDateTimeForMySQL.
    ''' </summary>
    Public Shared Function KDSFinishTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByVal objTrans As MySqlTransaction, _
                                          ByVal transID As Integer, _
                                          ByVal transComID As Integer, _
                                          ByVal finishStaffID As Integer, _
                                          ByVal finishDateTime As String) As Integer
        'Update KDSTransactionDetail
        Dim sql As String
        sql = "Update KDSTransactionDetailFront Set FinishStaffID = " & finishStaffID & ", FinishDateTime = " & finishDateTime & "" & _
                    ", KDSStatus = " & CType(DataKitchenDisplayTransactionStatus.FinishOrder, Integer) & _
                  " Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Same update shape as KDSFinishTransaction, but writes the pickup staff and time and sets
    ''' KDSStatus to PickupOrder.
    ''' </summary>
    Public Shared Function KDSPickUpTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByVal objTrans As MySqlTransaction, _
                                          ByVal transID As Integer, _
                                          ByVal transComID As Integer, _
                                          ByVal pickupStaffID As Integer, _
                                          ByVal pickupDateTime As String) As Integer
        'Update KDSTransactionDetail
        Dim sql As String
        sql = "Update KDSTransactionDetailFront Set PickupStaffID = " & pickupStaffID & ", PickupDateTime = " & pickupDateTime & "" & _
                    ", KDSStatus = " & CType(DataKitchenDisplayTransactionStatus.PickupOrder, Integer) & _
                  " Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Same update shape as KDSFinishTransaction, but writes the cancel staff and time and sets
    ''' KDSStatus to CancelOrder.
    ''' </summary>
    Public Shared Function KDSCancelTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                          ByVal objTrans As MySqlTransaction, _
                                          ByVal transID As Integer, _
                                          ByVal transComID As Integer, _
                                          ByVal cancelStaffID As Integer, _
                                          ByVal cancelDateTime As String) As Integer
        'Update KDSTransactionDetail
        Dim sql As String
        sql = "Update KDSTransactionDetailFront Set CancelStaffID = " & cancelStaffID & ", CancelDateTime = " & cancelDateTime & "" & _
                    ", KDSStatus = " & CType(DataKitchenDisplayTransactionStatus.CancelOrder, Integer) & _
                  " Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Recreates the KDS row for one transaction by deleting any earlier row and copying name, sale
    ''' date and shop from OrderTransactionFront, with the given start staff and time and status
    ''' InComplete.
    ''' </summary>
    Public Shared Function InsertNewKDSDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                         ByVal objTrans As MySqlTransaction, _
                                         ByVal transID As Integer, _
                                         ByVal transComID As Integer, _
                                         ByVal startStaffID As Integer, _
                                         ByVal startDateTime As String) As Integer
        Dim strSQL As String

        'Remove Old Detail
        strSQL = "Delete From KDSTransactionDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        ' The delete runs first so that a transaction sent to the kitchen a second time ends up
        ' with exactly one KDS row rather than a duplicate.
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)

        'Insert Into KDS Detail
        strSQL = "Insert INTO KDSTransactionDetailFront(TransactionID, ComputerID, TransactionName, " & _
                                            "StartStaffID, " & _
                                            "StartDateTime, " & _
                                            "KDSStatus, SaleDate, ShopID) " & _
                "Select " & _
                    "TransactionID, " & _
                    "ComputerID, " & _
                    "TransactionName, " & _
                    startStaffID & ", " & _
                    startDateTime & ", " & _
                    CType(DataKitchenDisplayTransactionStatus.InComplete, Integer) & ", " & _
                    "SaleDate, " & _
                    "ShopID " & _
                  "From OrderTransactionFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        ' If OrderTransactionFront has no matching row, the INSERT ... SELECT adds nothing, so the
        ' transaction simply has no KDS entry.
        Return dbUtil.sqlExecute(strSQL, objCnn)

    End Function

    ''' <summary>
    ''' Returns the KDS rows for one shop and sale date, joined to OrderTransactionFront for
    ''' customers, sale mode, table and member discount, ordered by start time and then name.
    ''' kdsStatus is pasted inside IN (...), so it must be a comma-separated list of status numbers
    ''' such as "1,2"; saleDate must already be a SQL literal.
    ''' </summary>
    Public Shared Function GetKDSTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                             ByVal shopID As Integer, _
                                             ByVal saleDate As String, _
                                             ByVal kdsStatus As String) As DataTable
        Dim strSQL As String
        strSQL = "Select kd.*, ot.NoCustomer, ot.SaleMode, ot.TableID, ot.MemberDiscountID From KDSTransactionDetailFront kd, OrderTransactionFront ot " & _
                 "Where kd.TransactionID = ot.TransactionID AND kd.ComputerID = ot.ComputerID AND  kd.SaleDate = " & saleDate & " AND kd.ShopID = " & shopID & " AND kd.KDSStatus IN (" & kdsStatus & ") Order By kd.StartDateTime, kd.TransactionName "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Moves every KDS front row with SaleDate earlier than beforeSaleDate for the shop into
    ''' KDSTransactionDetail, then deletes those rows from the front table. Both statements run on
    ''' objTrans, and the returned value is the insert's result.
    ''' </summary>
    Public Shared Function MoveYesterDayKDSTransactionToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal objTrans As MySqlTransaction, _
                                                ByVal shopID As Integer, _
                                                ByVal beforeSaleDate As String) As Integer
        Dim Result As Integer
        Dim strSQL As String
        strSQL = "INSERT INTO KDSTransactionDetail(TransactionID, ComputerID, StartStaffID, StartDateTime, FinishStaffID, FinishDateTime,  " & _
                                                    "PickupStaffID, PickupDateTime, CancelStaffID, CancelDateTime, KDSStatus, SaleDate, ShopID ) " & _
                 "SELECT TransactionID, ComputerID, StartStaffID, StartDateTime, FinishStaffID, FinishDateTime,  " & _
                                                    "PickupStaffID, PickupDateTime, CancelStaffID, CancelDateTime, KDSStatus, SaleDate, ShopID " & _
                        "FROM KDSTransactionDetailFront Where SaleDate < " & beforeSaleDate & " AND ShopID = " & shopID
        Result = dbUtil.sqlExecute(strSQL, objCnn, objTrans)

        'Remove From KDSTransactionDetailFront
        strSQL = "Delete From KDSTransactionDetailFront Where " & _
                         " SaleDate < " & beforeSaleDate & _
                         " AND ShopID = " & shopID

        ' The delete must stay after the insert; in the other order the rows would be removed
        ' before they could be copied.
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)

        Return Result
    End Function

End Class

Module KDSSystemModule

#Region " KDS Function "

    ''' <summary>
    ''' Applies a status change to one KDS transaction and, for pickup or cancel, moves the sale out
    ''' of the front tables. The status update runs inside a serializable transaction stamped with
    ''' the database server's current time; a status other than finish, pickup or cancel updates
    ''' nothing but still commits. Returns False with the exception text in resultText on any
    ''' failure.
    ''' </summary>
    Public Function KDS_ChangeKDSStatusProcess(ByVal clsVariable As ClassGlobalVariable, _
                                               ByVal changeToKDSStatus As Integer, _
                                               ByRef KDSTransDetail As Data_KDSTransactionDetail, _
                                               ByRef resultText As String) As Boolean
        Dim Trans As MySqlTransaction
        ' Server time rather than local time is used so that every terminal stamps KDS events on
        ' the same clock.
        Dim dtCurrentTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Trans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

        Try
            Select Case changeToKDSStatus
                Case DataKitchenDisplayTransactionStatus.FinishOrder
                    KDSSQL.KDSFinishTransaction(clsVariable.POSDBUtil, _
                                          clsVariable.POSConn, _
                                          Trans, _
                                          KDSTransDetail.TransactionID, _
                                          KDSTransDetail.ComputerID, _
                                          POSStaffData.iStaffID, _
                                          dtCurrentTime)
                Case DataKitchenDisplayTransactionStatus.PickupOrder
                    KDSSQL.KDSPickUpTransaction(clsVariable.POSDBUtil, _
                                          clsVariable.POSConn, _
                                          Trans, _
                                          KDSTransDetail.TransactionID, _
                                          KDSTransDetail.ComputerID, _
                                          POSStaffData.iStaffID, _
                                          dtCurrentTime)
                Case DataKitchenDisplayTransactionStatus.CancelOrder
                    KDSSQL.KDSCancelTransaction(clsVariable.POSDBUtil, _
                                          clsVariable.POSConn, _
                                          Trans, _
                                          KDSTransDetail.TransactionID, _
                                          KDSTransDetail.ComputerID, _
                                          POSStaffData.iStaffID, _
                                          dtCurrentTime)
            End Select
            Trans.Commit()
        Catch ex As Exception
            resultText = ex.ToString
            ' Rollback undoes the status update so the KDS row keeps its previous state when the
            ' update throws.
            Trans.Rollback()
            Return False
        End Try

        ' Pickup and cancel close the order, so the whole transaction is transferred from the
        ' front tables to the real tables; finish leaves the sale in the front tables. This runs
        ' after the commit, so a transfer failure returns False while the new status is already
        ' stored in the database.
        Select Case changeToKDSStatus
            Case DataKitchenDisplayTransactionStatus.PickupOrder, DataKitchenDisplayTransactionStatus.CancelOrder
                Try
                    Call TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, _
                                                       clsVariable.POSConn, _
                                                       KDSTransDetail.TransactionID, _
                                                       KDSTransDetail.ComputerID, _
                                                       POSProgramPropertyList, _
                                                       POSMainProperty, _
                                                       POSShopProperty, _
                                                       POSComputerProperty, _
                                                       False, _
                                                       POSStaffData.iStaffID, _
                                                       POSComputerID, _
                                                       POSUseLockTableFunction, _
                                                       dtCurrentTime)
                Catch ex As Exception
                    resultText = "Transfer Transaction From Front To Real Table " & vbLf & ex.ToString
                    Return False
                End Try
        End Select

        ' The in-memory KDSStatus changes only after both steps have succeeded, so on any False
        ' return the caller's object still shows the old status.
        KDSTransDetail.KDSStatus = changeToKDSStatus
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Converts the KDS rows from GetKDSTransaction into a fresh list of Data_KDSTransactionDetail,
    ''' each carrying its customer detail and its own order lines. Columns read without a DBNull
    ''' check (TransactionID, ComputerID, TableID, NoCustomer, SaleMode, SaleDate, ShopID,
    ''' KDSStatus) must be non-null; nullable names and times become "" or Nothing.
    ''' </summary>
    Public Function KDS_InsertDataIntoTransactionList(ByVal clsVariable As ClassGlobalVariable, _
                                           ByVal dtTransactionData As DataTable, _
                                           ByVal dtOrderData As DataTable, _
                                           ByRef KDStransList As List(Of Data_KDSTransactionDetail), _
                                           ByRef resultText As String) As Boolean

        Dim transDetail As Data_KDSTransactionDetail
        Dim commentText As String

        KDStransList = New List(Of Data_KDSTransactionDetail)


        'Add data to Transaction Summary List
        For i As Integer = 0 To dtTransactionData.Rows.Count - 1
            transDetail = New Data_KDSTransactionDetail
            ' The object is added before its fields are set; since it is a reference, the list
            ' entry reflects every assignment below.
            KDStransList.Add(transDetail)
            transDetail.TransactionID = dtTransactionData.Rows(i)("TransactionID")
            transDetail.ComputerID = dtTransactionData.Rows(i)("ComputerID")
            transDetail.TableID = dtTransactionData.Rows(i)("TableID") 'Add 20100610
            transDetail.NoCustomer = dtTransactionData.Rows(i)("NoCustomer")
            transDetail.SaleMode = dtTransactionData.Rows(i)("SaleMode")
            transDetail.SaleDate = dtTransactionData.Rows(i)("SaleDate")
            transDetail.ShopID = dtTransactionData.Rows(i)("ShopID") 'Add 20100323
            transDetail.KDSStatus = dtTransactionData.Rows(i)("KDSStatus") 'Add 20100323
            If Not IsDBNull(dtTransactionData.Rows(i)("TransactionName")) Then
                transDetail.KDSTransactionName = dtTransactionData.Rows(i)("TransactionName")
            Else
                transDetail.KDSTransactionName = ""
            End If
            If Not IsDBNull(dtTransactionData.Rows(i)("StartDateTime")) Then
                transDetail.StartDateTime = dtTransactionData.Rows(i)("StartDateTime")
            Else
                transDetail.StartDateTime = Nothing
            End If
            If Not IsDBNull(dtTransactionData.Rows(i)("FinishDateTime")) Then
                transDetail.FinishDateTime = dtTransactionData.Rows(i)("FinishDateTime")
            Else
                transDetail.FinishDateTime = Nothing
            End If
            If Not IsDBNull(dtTransactionData.Rows(i)("PickUpDateTime")) Then
                transDetail.PickupDateTime = dtTransactionData.Rows(i)("PickUpDateTime")
            Else
                transDetail.PickupDateTime = Nothing
            End If
            If Not IsDBNull(dtTransactionData.Rows(i)("CancelDateTime")) Then
                transDetail.CancelDateTime = dtTransactionData.Rows(i)("CancelDateTime")
            Else
                transDetail.CancelDateTime = Nothing
            End If

            transDetail.CustomerDetail = SetCustomerDetailData(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionData.Rows(i))

            'Add data to Transaction detail
            transDetail.KDSOrderList.Clear()
            If dtOrderData.Rows.Count > 0 Then
                ' Order rows are matched on both TransactionID and ComputerID; for example,
                ' transaction 15 from computer 2 takes only rows where TransactionID = 15 AND
                ' ComputerID = 2, not those of transaction 15 from computer 3.
                Dim drOrder As DataRow() = dtOrderData.Select("TransactionID = " & transDetail.TransactionID & _
                                                              " AND ComputerID = " & transDetail.ComputerID)

                For J As Integer = 0 To drOrder.Length - 1
                    ' A null comment becomes "", so every order line carries a string comment.
                    If Not IsDBNull(drOrder(J)("Comment")) Then
                        commentText = drOrder(J)("Comment")
                    Else
                        commentText = ""
                    End If
                    transDetail.KDSOrderList.Add(Data_KDSOrderDetail.NewKDSOrderDetail(drOrder(J)("OrderID"), drOrder(J)("ProductID"), _
                                                                             drOrder(J)("ProductCode"), drOrder(J)("ProductName"), _
                                                                             drOrder(J)("Amount"), commentText, _
                                                                             drOrder(J)("OrderStatusID"), _
                                                                             drOrder(J)("IsParent"), drOrder(J)("IsComment"), _
                                                                             drOrder(J)("OrderLinkID"), _
                                                                             drOrder(J)("SaleMode")))
                Next
            End If

        Next

        resultText = ""
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Opens a new sale on this computer and returns its ID pair through transID and transComID. A
    ''' non-empty member code that matches a member sets the member ID and the promotion price group
    ''' for the current time; an empty or unknown code leaves both at 0.
    ''' </summary>
    Friend Function KDS_AddNewTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                           ByVal memberCode As String, _
                                           ByVal queueNo As Integer, _
                                           ByVal noOfCustomer As Integer, _
                                           ByVal saleMode As Integer, _
                                           ByRef transID As Integer, _
                                           ByRef transComID As Integer, _
                                           ByRef resultText As String) As Boolean
        Dim tbMember As DataTable
        Dim memberID As Integer
        Dim memberPromoGroup As Integer
        Dim currentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim dateTimeNow As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTime)
        Dim queueNoStr As String = queueNo
        memberID = 0
        memberPromoGroup = 0

        If memberCode <> "" Then
            tbMember = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberCode)
            If tbMember.Rows.Count <> 0 Then
                memberID = tbMember.Rows(0)("MemberID")
                memberPromoGroup = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID(currentDateTime, tbMember.Rows(0)("MemberGroupID"), POSCurrentDate)
            End If
        End If

        transComID = POSComputerID
        ' New transaction IDs are issued per computer, which is why transComID is always this
        ' computer's POSComputerID.
        transID = POSDBSQLFront.POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, POSComputerID)
        Call POSDBSQLFront.POSManageTransaction.AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                transID, _
                                                transComID, _
                                                POSStaffData.iStaffID, _
                                                queueNoStr, _
                                                saleMode, _
                                                noOfCustomer, _
                                                POSCurrentDate, _
                                                dateTimeNow, _
                                                POSShopID, _
                                                memberID, _
                                                memberPromoGroup)

        '-----------------------------------------------------------------------------------------------------------
        '2013-05-24 : Add For Auto Gen Reference No when order add unit 
        If POSCreateReferenceNoForTransaction = 1 Then
            ' The reference number call's result text is not checked here, and resultText is
            ' cleared again before a successful return.
            Call TransactionModule.AutoCreateTransactionReferenceNo(clsVariable, transID, transComID, "", resultText)
        End If

        Select Case saleMode
            ' Sale mode 3 also needs a delivery record; if that fails the function returns False
            ' with the delivery module's message, after the transaction row has already been
            ' added.
            Case 3
                '--------------------------------------------------------------------------------------------------------------
                'Create new data in Transaction_Delivery_Front
                If Not DeliveryModule.AddNewDeliveryTransaction(clsVariable, transID, transComID, memberID, resultText) Then Return False
        End Select
        '------------------------------------------------------------------------------------------------------------------

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Adds each order row with a non-zero Amount to transDetail as a product, using product
    ''' details fetched in one query for all codes, then recalculates discounts and totals once.
    ''' Returns False as soon as one product fails to add, leaving any earlier products in
    ''' transDetail.
    ''' </summary>
    Public Function KDS_AddOrderFromDataTable(ByVal clsVariable As ClassGlobalVariable, ByVal dtOrder As DataTable, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim dtGroup As DataTable
        Dim minPos As Integer
        Dim productExpiredForAddModule As ProductEnableExpireForAdd_Data
        Dim index As Integer
        Dim foundPos As Integer
        Dim productCodeList() As String = {}

        For j As Integer = 0 To dtOrder.Rows.Count - 1
            ' The array grows by one slot per row; for three rows the lengths go 0, 1, 2, 3, and
            ' each code is written to the last slot.
            ReDim Preserve productCodeList(productCodeList.Length)
            productCodeList(productCodeList.Length - 1) = dtOrder.Rows(j).Item("ProductCode")
        Next

        ' With no order rows there is nothing to look up, so it returns True without refreshing
        ' discounts.
        If productCodeList.Length = 0 Then Return True
        dtGroup = POSDBSQLFront.POSProductSQL.GetGroupOfProductDetailByCode(clsVariable.POSDBUtil, clsVariable.POSConn, productCodeList)

        'Change To Use Product Code In Transaction Detail for Speed
        For index = 0 To dtOrder.Rows.Count - 1
            If dtOrder.Rows(index).Item("Amount") <> 0 Then
                foundPos = -1
                For minPos = 0 To dtGroup.Rows.Count - 1
                    ' A linear search picks the first product row with the same code; an order
                    ' whose code is absent from dtGroup is skipped without an error.
                    If dtGroup.Rows(minPos).Item("ProductCode") = dtOrder.Rows(index)("ProductCode") Then
                        foundPos = minPos
                        Exit For
                    End If
                Next

                If foundPos <> -1 Then
                    productExpiredForAddModule = ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(dtGroup.Rows(foundPos))
                    ' When the second product name is null it is filled from ProductName in the
                    ' fetched table, so AddNewProductProcess always receives a name.
                    If IsDBNull(dtGroup.Rows(foundPos)("ProductName1")) Then dtGroup.Rows(foundPos)("ProductName1") = dtGroup.Rows(foundPos)("ProductName")
                    If Not clsVariable.clsManageOrder.AddNewProductProcess(0, 0, 0, 1, dtGroup.Rows(foundPos)("ProductSet"), dtGroup.Rows(foundPos)("ProductID"), dtGroup.Rows(foundPos)("ProductCode"), dtGroup.Rows(foundPos)("ProductName"), dtGroup.Rows(foundPos)("ProductName1"), dtGroup.Rows(foundPos)("VATType"), dtOrder.Rows(index).Item("Amount"), dtGroup.Rows(foundPos)("DurationTime"), dtGroup.Rows(foundPos)("HasServiceCharge"), dtGroup.Rows(foundPos)("PrinterID"), dtGroup.Rows(foundPos)("IsOutOfStock"), productExpiredForAddModule, False, transDetail, resultText) Then
                        Return False
                    End If
                End If
            End If
        Next

        ' Discounts and summary are recalculated once after every product is added, rather than
        ' after each line.
        clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transDetail)

        resultText = ""
        Return True
    End Function
End Module
