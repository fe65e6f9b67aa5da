' Front-of-shop operations on the transaction manager, mostly thin wrappers that pass the shared
' clsVariable (its database utility, connection, order manager and receipt printer) and
' clsUtilData settings into SQL, module and printing helpers. Deposit work follows a load-then-act
' path: the detail row and order lines are read into Data_DepositTransactionDetail, and void and
' reprint by ID run that load first, so an unknown transaction fails before anything changes.
' Staff-gated actions such as opening the cash drawer or releasing a table ask for authorization,
' stop when the authorizing staff ID is -1, then act and write a history row plus optional reason
' rows stamped with server time. Most Boolean methods report failure through the ByRef resultText,
' filled with either the exception text or a language-table message.
Imports POSTypeClass
Imports FrontUtil

Partial Public Class POSMainManageTransaction

#Region "Deposit Transaction"

    ''' <summary>
    ''' Calls the shared helper with isFromPickupDate set to False; the filled list and any error
    ''' text come back through the ByRef arguments.
    ''' </summary>
    Public Function Deposit_ListSummaryDepositProductByDepositDate(ByVal shopID As Integer, ByVal depositStatus As String, _
                                                     ByVal startDate As Date, ByVal endDate As Date, _
                                                     ByRef depositProductList As List(Of Data_DepositProductDetailByDate), ByRef resultText As String) As Boolean

        Return Deposit_ListDepositByProduct(False, shopID, depositStatus, startDate, endDate, depositProductList, resultText)

    End Function

    ''' <summary>
    ''' The same isFromPickupDate flag goes to both the query and the list builder, so the rows are
    ''' read the same way they were selected. An exception from either step becomes resultText and a
    ''' False result.
    ''' </summary>
    Private Function Deposit_ListDepositByProduct(ByVal isFromPickupDate As Boolean, _
                                            ByVal shopID As Integer, ByVal depositStatus As String, _
                                            ByVal startDate As Date, ByVal endDate As Date, _
                                            ByRef depositProductList As List(Of Data_DepositProductDetailByDate), ByRef resultText As String) As Boolean
        Try
            ' Rows are fetched for the given shop, status and date range, and the whole table is
            ' handed to the builder, which fills depositProductList.
            Dim depositRow As DataTable = DepositTransactionSQL.SearchListOfDepositByProduct(clsVariable.POSDBUtil, clsVariable.POSConn, startDate, endDate, shopID, depositStatus, isFromPickupDate)

            Return DepositTransactionModule.Deposit_InsertDataIntoDepositProductList(clsVariable, depositRow, _
                                                                                     isFromPickupDate, _
                                                                                     depositProductList, resultText)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends an already built list, such as one from
    ''' Deposit_ListSummaryDepositProductByDepositDate, to the receipt printer. On success
    ''' resultText is left as the caller passed it.
    ''' </summary>
    Public Function Deposit_PrintListDepositByProductToPrinter(ByVal depositProductList As List(Of Data_DepositProductDetailByDate), ByRef resultText As String) As Boolean
        Try
            clsVariable.clsPrintReceipt.PrintDepositProductList(depositProductList)
            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts held deposit transactions for a computer. It uses the same hold type, order type and
    ''' trailing filter values ("", False, 0) as Deposit_ListOfTransactionFromDepositTransaction, so
    ''' the count and the list share one set of criteria.
    ''' </summary>
    Public Function Deposit_GetNumberOfTransactionFromDepositTransaction(ByVal fromComputerID As Integer) As Integer
        Return TransactionModule.GetNumberOfHoldTransaction(clsVariable, True, fromComputerID, _
                                                EnumHoldType.DepositTransaction, "", EnumOrderType.DepositOrder, False, 0)
    End Function

    ''' <summary>
    ''' orderListBy is passed through untouched as the sort choice, and the list is filled in place
    ''' through the ByRef argument.
    ''' </summary>
    Public Function Deposit_ListOfTransactionFromDepositTransaction(ByVal orderListBy As String, _
                                                        ByVal fromComputerID As Integer, _
                                                        ByRef depositTransactionList As List(Of Data_HoldTransaction), ByRef resultText As String) As Boolean

        Return TransactionModule.ListHoldTransaction(clsVariable, depositTransactionList, EnumHoldType.DepositTransaction, True, orderListBy, fromComputerID, "", EnumOrderType.DepositOrder, False, 0, resultText)

    End Function

    ''' <summary>
    ''' Overload for callers that need only the header detail. A throwaway order list receives the
    ''' items and is then discarded.
    ''' </summary>
    Public Function Deposit_GetDepositTransactionDetail(ByVal depositTransactionID As Integer, ByVal depositComputerID As Integer, _
                                                ByRef depositDetail As Data_DepositTransactionDetail, _
                                                ByRef resultText As String) As Boolean

        Dim depositOrderDetail As New List(Of Data_OrderDetail)

        Return Deposit_GetDepositTransactionDetail(depositTransactionID, depositComputerID, depositDetail, depositOrderDetail, resultText)

    End Function

    ''' <summary>
    ''' Loads one deposit in two steps: first the full detail row, then its order lines. resultText
    ''' is cleared only when both steps succeed; on failure it keeps the message set by the step
    ''' that failed.
    ''' </summary>
    Public Function Deposit_GetDepositTransactionDetail(ByVal depositTransactionID As Integer, ByVal depositComputerID As Integer, _
                                       ByRef depositTransactionDetail As Data_DepositTransactionDetail, _
                                                ByRef depositOrderDetail As List(Of Data_OrderDetail), _
                                                ByRef resultText As String) As Boolean

        Try
            ' The current language ID and the FrontSystemType property are passed along with the
            ' two keys. CInt throws on a non-numeric property value, and the Catch below turns
            ' that into False.
            Dim depositRow As DataTable = DepositTransactionSQL.GetDepositTransactionFullDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                            depositTransactionID, depositComputerID, POSLanguageFunction.POSLangID, CInt(clsUtilData.POSMainProperty("FrontSystemType")))
            If depositRow.Rows.Count = 0 Then
                ' With no row, the caller still gets a fresh empty detail object rather than stale
                ' data, together with the not-found language text.
                depositTransactionDetail = New Data_DepositTransactionDetail
                resultText = POSLanguageFunction.GetLanguageText(1, 31, "ไม่พบข้อมูลของรายการนี้")
                Return False
            ElseIf Not DepositTransactionModule.Deposit_InsertDataIntoDepositTransaction(clsVariable, depositRow.Rows(0), depositTransactionDetail, resultText) Then
                Return False
            End If

            'เรียก function ดึงรายการสินค้าใน order transaction
            If Not clsVariable.clsManageOrder.RefreshDepositTransactionOrder(depositTransactionDetail.iTransactionID, depositTransactionDetail.iComputerID, 0, depositOrderDetail) Then
                ' The order refresh uses the transaction and computer IDs read back into the
                ' filled detail, not the parameters, and passes 0 as its third argument. If it
                ' fails, this method returns False with whatever resultText holds at that point.
                Return False
            End If

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        ' Reached only after both steps succeed, so a message left by an earlier call is cleared.
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' The deposit is loaded first, so an unknown ID fails with the not-found text and nothing is
    ''' voided.
    ''' </summary>
    Public Function Deposit_VoidDepositTransaction(ByVal voidDepositTransactionID As Integer, ByVal voidDepositComputerID As Integer, _
                                                   ByRef resultText As String) As Boolean

        ' Fresh object; the loader replaces or fills it through ByRef.
        Dim voidDepositDetail As New Data_DepositTransactionDetail

        If Not Deposit_GetDepositTransactionDetail(voidDepositTransactionID, voidDepositComputerID, voidDepositDetail, resultText) Then
            Return False
        End If

        Return Deposit_VoidDepositTransaction(voidDepositDetail, resultText)

    End Function

    ''' <summary>
    ''' Voids from an already loaded detail. A new POSReprintAndVoid is built on each call over the
    ''' shared database utility and connection; any exception it raises becomes resultText and
    ''' False.
    ''' </summary>
    Public Function Deposit_VoidDepositTransaction(ByVal voidDeposit As Data_DepositTransactionDetail, ByRef resultText As String) As Boolean
        Try

            Dim clsPOSReprintAndVoid As New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)

            clsPOSReprintAndVoid.VoidDepositTransaction(voidDeposit)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Follows the same load-then-act path as the void overload, so a reprint never runs on a
    ''' deposit that could not be loaded.
    ''' </summary>
    Public Function Deposit_ReprintDepositTransaction(ByVal reprintDepositTransactionID As Integer, ByVal reprintDepositComputerID As Integer, _
                                   ByRef resultText As String) As Boolean

        Dim reprintDepositDetail As New Data_DepositTransactionDetail

        If Not Deposit_GetDepositTransactionDetail(reprintDepositTransactionID, reprintDepositComputerID, reprintDepositDetail, resultText) Then
            Return False
        End If

        Return Deposit_ReprintDepositTransaction(reprintDepositDetail, resultText)

    End Function

    ''' <summary>
    ''' Mirrors the void method: one helper instance per call, exceptions turned into resultText,
    ''' and resultText cleared on success.
    ''' </summary>
    Public Function Deposit_ReprintDepositTransaction(ByVal reprintDeposit As Data_DepositTransactionDetail, ByRef resultText As String) As Boolean
        Try

            Dim clsPOSReprintAndVoid As New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)

            clsPOSReprintAndVoid.ReprintDepositTransaction(reprintDeposit)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Undoes a pickup taken from a deposit. It checks the pickup date, sets the deposit back to
    ''' NotPickup, resets the deposit link on the pickup's order transaction, then deletes that
    ''' transaction's fast food and retail orders. Only the date check and the final delete report
    ''' failure; exceptions from the database calls are not caught here and reach the caller.
    ''' </summary>
    Public Function Deposit_DeleteTransactionFromDepositAndResetStatus(ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        'ห้ามเป็นรายการเดียวกับ pickup transaction
        Dim cancelDepositRow As DataTable = POSDBSQLFront.POSManageTransaction.GetDepositTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                            transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID)
        Dim pickupDate As Date
        ' With no row or a NULL PickupDate, pickupDate stays Nothing, which for Date is the
        ' minimum date. The check below therefore refuses the cancel in both cases.
        If cancelDepositRow.Rows.Count > 0 Then
            If IsDBNull(cancelDepositRow.Rows(0)("PickupDate")) Then pickupDate = Nothing _
            Else pickupDate = CDate(cancelDepositRow.Rows(0)("PickupDate"))
        Else
            pickupDate = Nothing
        End If

        ' The cancel is allowed only when the pickup date is strictly later than the POS current
        ' date. For example, a pickup date equal to today's POS date is refused, while one a day
        ' later proceeds.
        If pickupDate <= clsUtilData.POSCurrentDate Then
            resultText = POSLanguageFunction.GetLanguageText(1, 111, "ไม่อนุญาตให้ยกเลิกรายการที่มารับของนี้ เนื่องจากวันที่มารับของน้อยกว่าหรือเท่ากับวันที่ขาย")
            Return False
        End If

        ' Server time, not the local clock, is formatted once here and used by both updates below,
        ' so they carry the same timestamp.
        Dim dateNow As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        'เปลี่ยน deposit status เป็นยังไม่มารับ
        DepositTransactionSQL.SetDepositTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                         transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID, _
                                                         EnumDepositStatus.NotPickup, clsUtilData.POSStaffData.iStaffID, dateNow, True)

        'reset order transaction pickup เพราะเป็นมารับที่ เรียก manage ของ fast food เพื่อ reprint
        DepositTransactionSQL.ReSetFromtDepositTransactionInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                 transDetail.TransactionID, transDetail.ComputerID, _
                                 clsUtilData.POSStaffData.iStaffID, dateNow)

        ' The order delete runs last, after the deposit status and link have been reset. Its
        ' Boolean and resultText become this method's result.
        Return clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, transDetail, resultText)
    End Function

#End Region

#Region "Search"

    ''' <summary>
    ''' The search is delegated whole to TransactionModule together with the shared state.
    ''' </summary>
    Public Function SearchOrder_CurrentOrderDetailByCode(ByVal searchCode As String, ByRef searchResult As List(Of Data_SearchProductInOrderResult), ByRef resultText As String) As Boolean
        Return TransactionModule.SearchCurrentOrderDetailByProductCode(clsVariable, searchCode, searchResult, resultText)
    End Function

    ''' <summary>
    ''' Looks up an order book record by book number and order number, with results filled in place.
    ''' </summary>
    Public Function SearchOrder_ByOrderBookRecord(ByVal bookNumber As String, ByVal orderNo As Integer, ByRef searchResult As List(Of Data_SearchProductInOrderResult), ByRef resultText As String) As Boolean
        Return TransactionModule.SearchOrderBookRecordDetail(clsVariable, bookNumber, orderNo, searchResult, resultText)
    End Function

#End Region

#Region "Display"

    ''' <summary>
    ''' The table name is resolved from the transaction's TableID before the report is shown, so the
    ''' display receives a name rather than the ID. A new report object is built on each call with
    ''' the current staff data.
    ''' </summary>
    Public Function DisplayOrder_CurrentTransactionDetail(ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Try
            Dim clsReport As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData)

            Dim tableName As String = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID)

            clsReport.DisplayCurrentOrderDetail(transDetail.TransactionID, transDetail.ComputerID, tableName)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Acts only when the PrintBillDetail computer property equals 3. Any other value returns True
    ''' at once, without checking the transaction.
    ''' </summary>
    Public Function DisplayOrder_CurrentOrderSummary(ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim useResult As Integer
        If clsUtilData.POSComputerProperty("PrintBillDetail") <> 3 Then Return True

        'check function ยังใช้ได้สำหรับ transaction นี้หรือไม่ เพื่อป้องกันพวก defective data
        If Not TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.ViewOrderSummary, useResult, resultText) Then
            ' The usability check has already filled resultText; useResult is not read afterwards.
            Return False
        End If

        ' A zero subtotal with no order lines returns False with an empty resultText, so the
        ' caller gets no message for this case.
        If transDetail.TransactionSummary.fSubTotalPrice = 0 And transDetail.OrderList.Count = 0 Then
            resultText = ""
            Return False
        End If
        resultText = ""

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Turns a printed deposit or delivery barcode into transaction and computer keys in two
    ''' stages: the string is parsed into five reference parts, then the parts are looked up with
    ''' the sale mode. Each stage has its own language message, and transactionID and computerID are
    ''' set only by the lookup.
    ''' </summary>
    Public Function GetTransactionIDComputerIDFromBarCodeString(ByVal barCodeString As String, _
                                                                   ByRef transactionID As Integer, _
                                                                   ByVal saleMode As Integer, _
                                                                   ByRef computerID As Integer, _
                                                                   ByRef resultText As String) As Boolean

        Dim orderNo As Integer
        Dim balcony As Integer
        Dim refDate As Integer
        Dim shopID As Integer
        Dim refMonth As Integer

        ' A string that does not parse fails here, before any database call.
        If Not pRoMiSeUtil.pRoMiSeUtil.GetDataFromStringForPrintDepositDeliveryBarCode(barCodeString, orderNo, balcony, refDate, shopID, refMonth) Then
            resultText = POSLanguageFunction.GetLanguageText(1, 32, "รหัสไม่ถูกต้องตาม format")
            Return False
        End If

        ' The reference parts come only from the parsed string; saleMode is added to them for the
        ' lookup.
        If Not POSTransactionSQL.GetTransactionIDComputerIDFromBarCodeReference(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                balcony, orderNo, refDate, shopID, refMonth, _
                                                                                saleMode, _
                                                                                transactionID, computerID) Then
            resultText = POSLanguageFunction.GetLanguageText(1, 33, "ไม่พบใบเสร็จที่มีรหัสอ้างอิงนี้ กรุณาใส่รหัสอ้างอิงใหม่")
            Return False
        End If


        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' resultText is changed only on failure; on success it is returned as the caller passed it.
    ''' </summary>
    Public Function PrintActivateMemberPINCode(ByVal crmActivateMember As CRMActivateMember_Data, ByRef resultText As String) As Boolean
        Try
            clsVariable.clsPrintReceipt.PrintCRMActivateMemberPrinter(crmActivateMember)
            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The receipt printer helper prints the header and footer lines around the coupon barcode.
    ''' Exceptions become resultText and False.
    ''' </summary>
    Public Function PrintCouponBarCode(ByVal headerList As List(Of String), ByVal couponNoForBarCode As String, ByVal footerList As List(Of String), ByRef resultText As String) As Boolean
        Try
            clsVariable.clsPrintReceipt.PrintCouponBarCodeToPrinter(headerList, couponNoForBarCode, footerList)
            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the cash drawer after staff authorization and logs the action. Nothing is returned, so
    ''' a denied request ends without any result for the caller.
    ''' </summary>
    Public Sub ManualOpenCashDrawer()
        Dim authorizeResult As New Data_POSAuthorize
        authorizeResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, _
                                                                                                         "Manual_OpenCashDrawer", _
                                                                                                         POSLanguageFunction.GetLanguageText(1, 34, "ไม่อนุญาตให้เปิดลิ้นชักเก็บเงิน"), _
                                                                                                         POSLanguageFunction.GetLanguageText(1, 35, "ไม่สามารถเปิดลิ้นชักเก็บเงินได้เพราะไม่มีสิทธิ์"), True, True, True, 8)

        ' An AuthorizeStaffID of -1 means no authorization was given, so the drawer stays shut and
        ' nothing is logged.
        If authorizeResult.AuthorizeStaffID = -1 Then Exit Sub

        ' The drawer opens before the history rows are written, so if logging then throws, the
        ' drawer has already been opened.
        clsUtilData.OpenCashDrawer()

        ' One server timestamp is shared by the history row and the reason rows, and the same code
        ' 19 is passed to both inserts.
        Dim serverDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        POSDBSQLFront.POSManageTransactionHistory.InsertFeatureOnComputerHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, _
                                                                authorizeResult.AuthorizeStaffID, clsUtilData.POSComputerID, serverDateTime, 19, authorizeResult.AllReasonText)
        ' Reason rows are written only when the authorizer chose at least one reason, while
        ' AllReasonText is stored on the history row in every case.
        If authorizeResult.ReasonID.Length > 0 Then
            POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                  clsUtilData.POSComputerID, clsUtilData.POSComputerID, _
                                  authorizeResult.AuthorizeStaffID, _
                                  authorizeResult.ReasonID, 19, serverDateTime)
        End If
    End Sub

#Region "Inventory At Front"

    ''' <summary>
    ''' A new inventory helper is built per call, and its count of stock count documents not yet
    ''' approved is returned unchanged.
    ''' </summary>
    Public Function Inv_NumberOfNotApproveStockcountDocument() As Integer
        Dim clsInv As New POSInventoryAtFront.POSInventoryAtFront(clsVariable.POSDBUtil, clsVariable.POSConn)

        Return clsInv.GetNumberAlertNotApproveStockCountDocument
    End Function

#End Region

#Region "ปลดการเข้าใช้โต๊ะ"

    ''' <summary>
    ''' Frees a table held by a computer. It finds the holding computer, decides whether the hold
    ''' may be cleared, asks for authorization, then sets the table's access to 0 and logs the
    ''' action.
    ''' </summary>
    Public Sub ReleaseCurrentAccessTable(ByVal releaseTableID As Integer)
        Dim clsUnitTable As DataTable = POSTransactionSQL.GetCurrentAccessComputerDetail(clsVariable.POSDBUtil, clsVariable.POSConn, releaseTableID)

        ' No access row means the table is not held, so there is nothing to release.
        If clsUnitTable.Rows.Count = 0 Then Exit Sub
        Dim canClear As Boolean
        ' The computer that holds the table can always release it. Another computer's hold can be
        ' cleared unless the POSFunction in the holding row maps to TrainingMode or
        ' ReverseTrainingMode; for example, a hold by a computer in TrainingMode is left
        ' untouched.
        If clsUtilData.POSComputerID = clsUnitTable.Rows(0)("ComputerID") Then
            canClear = True
        Else
            Dim computerFunction As ProgramFunction = clsUtilData.GetComputerPOSFunction(CInt(clsUnitTable.Rows(0)("POSFunction")))
            Select Case computerFunction
                Case ProgramFunction.ReverseTrainingMode, ProgramFunction.TrainingMode
                    canClear = False
                Case Else
                    canClear = True
            End Select
        End If

        ' A refused clear exits without any message.
        If Not canClear Then
            'ไม่สามารถ clear ได้
            Exit Sub
        End If

        Dim authorizeResult As New Data_POSAuthorize
        authorizeResult = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "ClearAccessTable", POSLanguageFunction.GetLanguageText(1, 100, "ไม่อนุญาตให้ทำการปลดการเข้าใช้โต๊ะ"), POSLanguageFunction.GetLanguageText(1, 101, "ไม่สามารถปลดการเข้าใช้โต๊ะได้เพราะไม่มีสิทธิ์"), False, False, False, 10)
        ' As with the cash drawer, -1 means authorization was not given, so the table stays held.
        If authorizeResult.AuthorizeStaffID = -1 Then Exit Sub

        'update สถานะโต๊ะนั้นให้เป็น 0 
        POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, releaseTableID, 0, False)
        ' Logged after the table is freed. The table ID is also passed to the history insert, and
        ' code 38 and one server timestamp are used for both the history row and the reason rows.
        Dim serverDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        POSDBSQLFront.POSManageTransactionHistory.InsertFeatureOnComputerHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, _
                                                                releaseTableID, authorizeResult.AuthorizeStaffID, clsUtilData.POSComputerID, serverDateTime, 38, authorizeResult.AllReasonText)
        If authorizeResult.ReasonID.Length > 0 Then
            POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                  clsUtilData.POSComputerID, clsUtilData.POSComputerID, _
                                  authorizeResult.AuthorizeStaffID, _
                                  authorizeResult.ReasonID, 38, serverDateTime)
        End If

    End Sub

#End Region

#Region "Add/Edit Member"

    ''' <summary>
    ''' The member methods here are pass-throughs over the shared database utility and connection.
    ''' Apart from AddNewOrEditMember_UpdateMaxMemberCode they catch nothing, so exceptions reach
    ''' the caller.
    ''' </summary>
    Public Function AddNewOrEditMember_GetMemberFrontAddDataList() As List(Of pRoMiSeIDAndCode.pRoMiSeIDAndCode.MemberFrontAdd_Data)
        Return pRoMiSeIDAndCode.pRoMiSeIDAndCode.GetMemberFrontAddDataList(clsVariable.POSDBUtil, clsVariable.POSConn)
    End Function

    Public Function AddNewOrEditMember_GetMemberCodeSettingDetail() As pRoMiSeIDAndCode.pRoMiSeIDAndCode.MemberCodeSetting_Data
        Return pRoMiSeIDAndCode.pRoMiSeIDAndCode.GetMemberCodeSettingDetail(clsVariable.POSDBUtil, clsVariable.POSConn)
    End Function

    ''' <summary>
    ''' The three config getters differ only in the EnumCRMMemberConfigType they pass:
    ''' ActivateMember, AddNewMember or RenewMember.
    ''' </summary>
    Public Function AddNewOrEditMember_GetActivateMemberConfigSetting(ByVal memberGroupID As Integer) As Data_MemberActivateRenewSetting
        Return MemberManageModule.GetActivateRenewMemberConfigSetting(clsVariable, EnumCRMMemberConfigType.ActivateMember, memberGroupID)
    End Function

    Public Function AddNewOrEditMember_GetAddNewMemberConfigSetting(ByVal memberGroupID As Integer) As Data_MemberActivateRenewSetting
        Return MemberManageModule.GetActivateRenewMemberConfigSetting(clsVariable, EnumCRMMemberConfigType.AddNewMember, memberGroupID)
    End Function

    Public Function AddNewOrEditMember_GetRenewNewMemberConfigSetting(ByVal memberGroupID As Integer) As Data_MemberActivateRenewSetting
        Return MemberManageModule.GetActivateRenewMemberConfigSetting(clsVariable, EnumCRMMemberConfigType.RenewMember, memberGroupID)
    End Function

    ''' <summary>
    ''' MemberManageModule derives the new expiry date from the given config and the current expiry
    ''' date.
    ''' </summary>
    Public Function AddNewOrEditMember_GetExpireDateFromConfigSetting(ByVal memberConfig As Data_MemberActivateRenewSetting, ByVal currentExpireDate As Date) As Date
        Return MemberManageModule.ReturnMemberExpireDateFromConfigSetting(clsVariable, memberConfig, currentExpireDate)
    End Function

    ''' <summary>
    ''' New IDs are drawn per shop, from the MemberGroup range here and the Member range below.
    ''' </summary>
    Public Function AddNewOrEditMember_NewMemberGroupID() As Integer
        Return pRoMiSeIDAndCode.pRoMiSeIDAndCode.GetNewID(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                          clsUtilData.POSShopID, pRoMiSeIDAndCode.pRoMiSeIDAndCode.IDRangeType.MemberGroup)
    End Function

    Public Function AddNewOrEditMember_NewMemberID() As Integer
        Return pRoMiSeIDAndCode.pRoMiSeIDAndCode.GetNewID(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                          clsUtilData.POSShopID, pRoMiSeIDAndCode.pRoMiSeIDAndCode.IDRangeType.Member)
    End Function

    ''' <summary>
    ''' The code is generated from the group, the shop and the current POS date.
    ''' AddNewOrEditMember_UpdateMaxMemberCode records a used code for the same group, shop and
    ''' date.
    ''' </summary>
    Public Function AddNewOrEditMember_AutoCreateMemberCode(ByVal memberGroupID As Integer) As String
        Return pRoMiSeIDAndCode.pRoMiSeIDAndCode.AutoCreateNewMemberCode(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                        memberGroupID, clsUtilData.POSShopID, clsUtilData.POSCurrentDate)
    End Function

    ''' <summary>
    ''' Wraps the max-code record so that a database failure comes back as resultText and False
    ''' instead of an exception.
    ''' </summary>
    Public Function AddNewOrEditMember_UpdateMaxMemberCode(ByVal memberGroupID As Integer, ByVal memberCode As String, ByRef resultText As String) As Boolean
        Try
            pRoMiSeIDAndCode.pRoMiSeIDAndCode.InsertUpdateMaxMemberCode(clsVariable.POSDBUtil, clsVariable.POSConn, memberGroupID, clsUtilData.POSShopID, memberCode, clsUtilData.POSCurrentDate)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

#End Region

#Region "Search Product"

    ''' <summary>
    ''' The barcode, sale mode and displayPrice flag are all handed to the order manager, which
    ''' fills searchProductList.
    ''' </summary>
    Public Function SearchProduct_GetProductFromBarCode(ByVal searchBarCode As String, ByVal saleMode As Integer, ByVal displayPrice As Boolean, ByRef searchProductList As List(Of Data_SearchProductDetail), ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SearchProductBarCode(searchBarCode, saleMode, displayPrice, searchProductList, resultText)
    End Function

    ''' <summary>
    ''' The word and sale mode go to the order manager's code-and-name search.
    ''' </summary>
    Public Function SearchProduct_SearchProductFromNameAndCode(ByVal searchword As String, ByVal saleMode As Integer, ByRef searchProductList As List(Of Data_SearchProductDetail), ByRef resultText As String) As Boolean
        Return clsVariable.clsManageOrder.SearchProductFromCodeAndName(searchword, saleMode, searchProductList, resultText)
    End Function

#End Region

#Region "Buffet"

    ''' <summary>
    ''' The buffet time is computed from the transaction and passed to the order manager, which sets
    ''' the end time and extension fee on transDetail in place.
    ''' </summary>
    Public Function Buffet_SetEndTimeAndCalculateExtentFee(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim buffetTime As Integer = TransactionModule.GetTransactionBuffetTime(clsVariable, transDetail)
        Return clsVariable.clsManageOrder.Buffet_SetEndTimeAndCalculateExtentFee(transDetail, buffetTime, resultText)
    End Function

    ''' <summary>
    ''' When the shop has the buffet feature and the save-by-buffet-product setting is not NotSave,
    ''' the customer count on transDetail is set from its buffet products before the buffet time is
    ''' read.
    ''' </summary>
    Public Function Buffet_GetTransactionBuffetTime(ByRef transDetail As Data_TransactionDetail) As Integer
        If clsUtilData.POSShopProperty("HasBuffetFeature") <> 0 And clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType <> EnumBuffetSaveNoCustomerByBuffetProduct.NotSave Then
            clsVariable.clsManageOrder.SetNoCustomerByBuffetProductForBuffetShop(transDetail)
        End If
        Return TransactionModule.GetTransactionBuffetTime(clsVariable, transDetail)
    End Function

#End Region

#Region "Print to receipt printer"

    Public Function Print_PrintDataListToReceiptPrinter(ByVal printerName As String, ByVal isOPOS As Boolean, ByVal printDataList As List(Of PrintDataListToPrinter_Data), ByVal paperWidth As Integer, ByRef resultText As String) As Boolean
        ' Creates an empty receipt printer setting when none exists, so
        ' clsUtilData.POSReceiptPrinter is not Nothing when the print call runs.
        If clsUtilData.POSReceiptPrinter Is Nothing Then clsUtilData.POSReceiptPrinter = New ReceiptPrinterDetail_Data
        Return clsVariable.clsPrintReceipt.PrintDataListToReceiptPrinter(printerName, isOPOS, printDataList, paperWidth, resultText)
    End Function

#End Region

#Region "call_for_check_bill"

    ''' <summary>
    ''' Delegates the count to TransactionModule with the shared state.
    ''' </summary>
    Public Function CallForCheckBill_GetNumberOfCallForCheckBill() As Integer
        Return TransactionModule.GetNumberOfCallForCheckBillTransaction(clsVariable)
    End Function

#End Region

#Region "NumberOfCustomerInShop"

    ''' <summary>
    ''' The customer counts come back through the two ByRef arguments, for today's POS date
    ''' formatted for MySQL. No return type is declared, so the SQL helper's result is returned as
    ''' Object.
    ''' </summary>
    Public Function NumberOfCustomerInShop(ByRef noCustomerInTransaction As Integer, ByRef noCustomerInFront As Integer)
        Return POSTransactionSQL.GetTotalNumberOfCustomerInShop(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, _
                                                   pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate), noCustomerInTransaction, noCustomerInFront)
    End Function

#End Region

#Region "Split"

    ''' <summary>
    ''' Checks that this transaction may still use SplitTransaction; on refusal resultText carries
    ''' the reason and nothing is split. useResult is not read, and the two trailing zeros go to the
    ''' split module unchanged.
    ''' </summary>
    Public Function Split_SplitTransactionTo(ByVal originalTransactionID As Integer, ByVal originalComputerID As Integer, _
                                                 ByVal originalOrderList As List(Of Data_OrderAndAmount), _
                                                 ByVal toSplitNo As Integer, ByVal splitStaffID As Integer, _
                                                 ByRef resultText As String) As Boolean

        Dim useResult As Integer = -1
        If Not TransactionModule.CanUseThisFunctionForThisTransactionIDComputerID(clsVariable, originalTransactionID, originalComputerID, ManageOrderOperation.SplitTransaction, useResult, resultText) Then
            Return False
        End If

        Return SplitTransactionModule.SetSplitOriginalTransactionTo(clsVariable, originalTransactionID, originalComputerID, originalOrderList, toSplitNo, splitStaffID, 0, 0, resultText)
    End Function

    ''' <summary>
    ''' Moves order lines between existing split transactions to split number toSplitNo, behind the
    ''' same SplitTransaction permission check as Split_SplitTransactionTo.
    ''' </summary>
    Public Function Split_MoveSplitOrderBetweenSplitTransaction(ByVal splitTransactionID As Integer, ByVal splitComputerID As Integer, _
                                                 ByVal splitOrderList As List(Of Data_OrderAndAmount), _
                                                 ByVal toSplitNo As Integer, ByVal splitStaffID As Integer, _
                                                 ByRef resultText As String) As Boolean

        Dim useResult As Integer = -1
        If Not TransactionModule.CanUseThisFunctionForThisTransactionIDComputerID(clsVariable, splitTransactionID, splitComputerID, ManageOrderOperation.SplitTransaction, useResult, resultText) Then
            Return False
        End If

        Return SplitTransactionModule.MoveOrderBetweenSplitTransactionTo(clsVariable, splitTransactionID, splitComputerID, splitOrderList, toSplitNo, splitStaffID, 0, 0, resultText)
    End Function

#End Region

End Class
