' Runs the till-side transaction actions that go beyond plain order entry: rebuilding orders from
' a voided receipt, pulling products back from a closed receipt, cancelling the current sale,
' submitting and printing orders, staff login checks, member sync logging and pushing pick
' transactions to a second database. Most public entry points share one shape: check the in-memory
' transaction, ask for staff authorization, then write through the shared connection held by
' clsVariable. They report back through a Boolean plus a ByRef resultText, and an empty resultText
' with True is how a user cancel is reported. Several steps use server time from
' GetServerCurrentDateTime rather than the local clock, so history rows line up across terminals.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Windows
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil

Partial Module TransactionModule
    ''' <summary>
    ''' Fills the current, still-empty transaction with orders taken from a voided receipt. It
    ''' either clones those orders directly or, for a permitted back-dated sale, builds a dummy
    ''' transaction dated after the last transaction of a chosen day. Returns False with a message
    ''' only on a refusal or an exception; every user cancel returns True with an empty resultText,
    ''' so callers must not treat True as "orders were added".
    ''' </summary>
    Friend Function CloneOrderToTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean


        Dim staffAuthorize As New POSTypeClass.Data_POSAuthorize


        ' Cloning only targets a transaction with no orders yet, so cloned lines are never mixed
        ' into existing ones.
        If transDetail.OrderList.Count <> 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 85, "มีรายการที่สั่งอยู่แล้ว ไม่อนุญาตให้สร้างจากใบเสร็จที่ยกเลิกได้")
            Return False
        End If


        staffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                            clsUtilData.POSStaffData.iStaffID, "CloneTransactionFromVoidTransaction", _
                                                                                                             POSLanguageFunction.GetLanguageText(1, 83, "ไม่อนุญาตให้สร้างรายการจากใบเสร็จที่ยกเลิกได้"), _
                                                                                                             POSLanguageFunction.GetLanguageText(1, 84, "ไม่สามารถให้นำรายการจากใบเสร็จที่ยกเลิกได้เพราะท่านไม่มีสิทธิ์"), True, False, False, 3)
        ' An AuthorizeStaffID of -1 means the staff prompt was refused or dismissed, and this is
        ' reported as a silent cancel rather than an error.
        If staffAuthorize.AuthorizeStaffID = -1 Then
            resultText = ""
            Return True
        End If


        Try

            Dim newTransactionID As Integer
            Dim newComputerID As Integer
            Dim saleOrderList As String
            Dim bIsBckSale As Boolean
            Dim sCurrentDateTime As Date
            saleOrderList = ""
            newTransactionID = 0
            newComputerID = 0

            Dim bIsAllowToForceSaleDate As Boolean = False

            ' The back-date choice is offered only in the edit-void clone mode and only to staff
            ' holding the extra permission. In every other case the flow falls through to a plain
            ' clone.
            If clsUtilData.POSCloneTransactionType = POSTypeClass.CloneTransactionType.Clone_As_EditVoidTransaction Then

                bIsAllowToForceSaleDate = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "BackDateSaleAsEditVoidTransaction", "", "", False)

                If bIsAllowToForceSaleDate = True Then
                    Dim frmSelectOption As New frmSelectEditVoidTransactionType(clsVariable)
                    frmSelectOption.ShowDialog()

                    ' Cancel ends the operation. The other two options decide whether the
                    ' back-date branch below runs.
                    Select Case frmSelectOption.SelectEditOption
                        Case frmSelectEditVoidTransactionType.EditCloneReceipt_Option.Cancel
                            resultText = ""
                            Return True


                        Case frmSelectEditVoidTransactionType.EditCloneReceipt_Option.EditFromVoidTransaction
                            bIsAllowToForceSaleDate = False

                        Case frmSelectEditVoidTransactionType.EditCloneReceipt_Option.NewBackSaleReceipt
                            bIsAllowToForceSaleDate = True

                    End Select


                End If
            Else
                bIsAllowToForceSaleDate = False
            End If


            ' Back-date branch: a new transaction ID is taken for this computer and the last
            ' transaction of the chosen date is copied into it. The copy is then retimed so that
            ' it sorts just after that transaction.
            If bIsAllowToForceSaleDate = True Then

                Dim frmBackSale As New frmSelectDateForBackSale(clsVariable)
                frmBackSale.ShowDialog()

                If frmBackSale.ClickCancel = True Then
                    resultText = ""
                    Return True
                End If

                Dim dt As DataTable
                ' Row 0 of this table is read unconditionally below. If the form returns no rows,
                ' the indexing throws and the Catch turns it into a False result.
                dt = frmBackSale.LastTransactionOfSelectDate

                newComputerID = clsUtilData.POSComputerID
                newTransactionID = POSDBSQLFront.POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSComputerID)
                saleOrderList = ""

                Dim sAddTimeH As String


                ' The copy's time argument comes from the source transaction's PaidTime, or its
                ' OpenTime when it was never paid.
                If IsDBNull(dt.Rows(0).Item("PaidTime")) = True Then

                    sAddTimeH = FormatDateTimeForMySQL(CDate(dt.Rows(0).Item("OpenTime")))
                Else
                    sAddTimeH = FormatDateTimeForMySQL(CDate(dt.Rows(0).Item("PaidTime")))
                End If

                'Create New Dummy Transaction From Backdate Transaction

                POSDBSQLFront.POSManageTransaction.CopyTransactionToNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                   CInt(dt.Rows(0).Item("TransactionID")), CInt(dt.Rows(0).Item("ComputerID")), _
                                                                                   newTransactionID, newComputerID, _
                                                                                   clsUtilData.POSStaffData.iStaffID, _
                                                                                   CInt(dt.Rows(0).Item("SaleMode")), frmBackSale.SelectSaleDate, _
                                                                                   sAddTimeH, clsUtilData.POSShopID, 0, "Dummy Transaction For Back Sale Transaction", _
                                                                                   0, 5, False, False)


                sCurrentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

                ' The dummy's stored time is one minute after the source PaidTime: a source paid
                ' at 14:30 gives 14:31. When there is no PaidTime, the current server time is used
                ' instead. Receipt year, month, session and close computer are also taken from the
                ' source row.
                If IsDBNull(dt.Rows(0).Item("PaidTime")) = True Then

                    sAddTimeH = FormatDateTimeForMySQL(sCurrentDateTime)
                Else
                    sAddTimeH = FormatDateTimeForMySQL(CDate(dt.Rows(0).Item("PaidTime")).AddMinutes(1))
                End If

                POSTransactionSQL.UpdateTransactionForDummyBackSale(clsVariable.POSDBUtil, clsVariable.POSConn, newTransactionID, newComputerID, sAddTimeH, _
                                                                                     CInt(dt.Rows(0).Item("ReceiptYear")), CInt(dt.Rows(0).Item("ReceiptMonth")), _
                                                                                     CInt(dt.Rows(0).Item("SessionID")), CInt(dt.Rows(0).Item("CloseComputerID")))

            Else


                Dim clsVoid As POSReprintAndVoidModule.POSReprintAndVoid
                clsVoid = New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)

                ' The void module shows its own receipt selection and fills newTransactionID,
                ' newComputerID, saleOrderList and bIsBckSale through ByRef arguments. A
                ' newTransactionID still at 0 means nothing was chosen.
                Call clsVoid.CloneTransaction(transDetail.SaleMode, staffAuthorize, newTransactionID, newComputerID, saleOrderList, bIsBckSale)


                If newTransactionID = 0 Then
                    resultText = ""
                    Return True
                End If


                sCurrentDateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                Dim sCurrentDate As String
                sCurrentDate = FormatDateTimeForMySQL(sCurrentDateTime)

                ' Pulls the selected transaction's orders into transDetail, stamped with the
                ' authorizing staff and server time. Its own resultText is passed straight back on
                ' failure.
                If clsVariable.clsManageOrder.CloneOrderFromOtherTransaction(newTransactionID, newComputerID, bIsBckSale, staffAuthorize.AuthorizeStaffID, sCurrentDate, transDetail, resultText) = False Then

                    Return False
                End If


            End If

            ' Both branches set sCurrentDateTime before this point, so the history row gets the
            ' same server time the orders were written with.
            POSDBSQLFront.POSManageTransactionHistory.InsertCreateTransactionFromVoidHistory(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                      transDetail.TransactionID, transDetail.ComputerID, _
                                                                                      newTransactionID, newComputerID, staffAuthorize.AuthorizeStaffID, _
                                                                                      clsUtilData.POSComputerID, sCurrentDateTime, _
                                                                                      29, transDetail.TransactionStatus, "")

            ' The database flag is written before the in-memory field, so transDetail changes only
            ' after the update call returns without throwing.
            POSTransactionSQL.UpdateIsFromOtherTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 1)

            transDetail.IsFromOtherTransaction = 1

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True


    End Function
    ''' <summary>
    ''' Moves products from an already closed receipt into the current empty transaction. The void
    ''' module picks the old receipt, the move-order form does the transfer, and transDetail is
    ''' reloaded from the database afterwards. A refused authorization, no receipt chosen and a
    ''' cancelled form all return True with an empty resultText.
    ''' </summary>
    Friend Function ChangeOrderFromCloseTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim staffAuthorize As New POSTypeClass.Data_POSAuthorize

        If transDetail.OrderList.Count <> 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 93, "มีรายการที่สั่งอยู่แล้ว ไม่อนุญาตให้ทำการคืนสินค้าจากใบเสร็จอื่นได้")
            Return False
        End If

        staffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                           clsUtilData.POSStaffData.iStaffID, "ChangeProductFromCloseTransaction", _
                                                                                                             POSLanguageFunction.GetLanguageText(1, 94, "ไม่อนุญาตให้คืนสินค้าจากใบเสร็จอื่น"), _
                                                                                                             POSLanguageFunction.GetLanguageText(1, 95, "ไม่อนุญาตให้คืนสินค้าจากใบเสร็จอื่นได้เพราะท่านไม่มีสิทธิ์"), True, False, False, 3)
        If staffAuthorize.AuthorizeStaffID = -1 Then
            resultText = ""
            Return True
        End If

        Try



            Dim sOrderList As String
            sOrderList = 0
            Dim iOldTransactionID As Integer
            Dim iOldComputerID As Integer
            iOldTransactionID = 0
            iOldComputerID = 0

            Dim clsVoid As POSReprintAndVoidModule.POSReprintAndVoid
            clsVoid = New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' iOldTransactionID and iOldComputerID come back ByRef. A value of 0 means the user
            ' picked no receipt.
            Call clsVoid.ChangeProductFromCloseTransaction(staffAuthorize, iOldTransactionID, iOldComputerID, sOrderList)

            If iOldTransactionID = 0 Then

                resultText = ""
                Return True

            End If


            ' The form is given the old receipt as source and the current transaction and table as
            ' target, together with the sale date and the authorizing staff ID.
            Dim frmChangeTable As New frmMoveOrderToOtherTable(clsVariable, iOldTransactionID, iOldComputerID, transDetail.TransactionID, transDetail.ComputerID, 0, transDetail.TableID, "", "", transDetail.SaleDate, staffAuthorize.AuthorizeStaffID, True)

            frmChangeTable.ShowDialog()

            If frmChangeTable.ClickCancel = False Then

                Dim iNewOrderNumber As Integer = 0

                ' The form writes directly to the database, so transDetail is refreshed by its IDs
                ' to pick up the moved orders. iNewOrderNumber is required by the call but is not
                ' used afterwards.
                If RefreshTransactionDetail(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transDetail, iNewOrderNumber, resultText) = False Then

                    Return False


                End If


            End If

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True


    End Function

    ''' <summary>
    ''' Maps a timestamp to its business day, using the shop open and close times from clsUtilData.
    ''' Only a time before opening, and at or before a close time whose hour is not after the open
    ''' hour, counts as the previous day. With open 10:00 and close 02:00, 01:30 yields yesterday's
    ''' date, while 03:00, 10:20 and 15:00 yield today's. The time part is always dropped.
    ''' </summary>
    Friend Function GetCurrentOperateDay(ByVal currentTime As Date) As Date
        Dim bNewDayBecauseCloseShop As Boolean = False


        ' When the current hour is after the opening hour, every inner branch leaves the flag
        ' False, so the result is the current date.
        If clsUtilData.POSShopOpenTime.Hour < currentTime.Hour Then
            If clsUtilData.POSShopCloseTime.Hour > currentTime.Hour Then
                bNewDayBecauseCloseShop = False
            ElseIf (clsUtilData.POSShopCloseTime.Hour = currentTime.Hour) And (clsUtilData.POSShopCloseTime.Minute >= currentTime.Minute) Then
                bNewDayBecauseCloseShop = False
            Else
                bNewDayBecauseCloseShop = False
            End If
        Else
            If (currentTime.Hour = clsUtilData.POSShopOpenTime.Hour) And (currentTime.Minute >= clsUtilData.POSShopOpenTime.Minute) Then
                bNewDayBecauseCloseShop = False
            ElseIf (clsUtilData.POSShopOpenTime.Hour >= clsUtilData.POSShopCloseTime.Hour) And (clsUtilData.POSShopOpenTime.Hour > currentTime.Hour) Then 'close shop at this day but open shop next day  
                If clsUtilData.POSShopCloseTime.Hour > currentTime.Hour Then
                    bNewDayBecauseCloseShop = True
                ElseIf (clsUtilData.POSShopCloseTime.Hour = currentTime.Hour) And (clsUtilData.POSShopCloseTime.Minute >= currentTime.Minute) Then
                    bNewDayBecauseCloseShop = True
                Else
                    bNewDayBecauseCloseShop = False
                End If

            Else
                bNewDayBecauseCloseShop = False
            End If

        End If

        If bNewDayBecauseCloseShop = True Then
            Return currentTime.AddDays(-1).Date

        Else
            Return currentTime.Date

        End If

    End Function


    ''' <summary>
    ''' Cancels the whole current sale. An empty transaction is simply deleted. Otherwise staff
    ''' authorization is required, then: all orders are cancelled in one database transaction, the
    ''' in-memory state is updated, a cancel slip is printed, history and reasons are logged, the
    ''' transaction is transferred to the real tables and any deposit link is reset. The cancel is
    ''' committed before printing, so a later False does not undo it.
    ''' </summary>
    Public Function CancelCurrentAllSaleOrder(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim staffAuthorize As New POSTypeClass.Data_POSAuthorize

        ' Under the company setting checked here, a transaction that already has any non-zero
        ' ReceiptID row cannot be cancelled.
        If clsUtilData.POSMainSystemCompany = POSTypeClass.MainSystemForCompany.SyreBex_Indo Then

            Dim dtTransDetail As DataTable

            dtTransDetail = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)

            If dtTransDetail.Rows.Count > 0 Then

                If SyrebexIndo_CanCloseOrCancelTransaction(clsVariable, dtTransDetail) = False Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 104, "Can not cancel bill because this bill is already print bill.")
                    Return False


                End If


            End If
        End If


        ' No orders and zero totals means nothing was ever charged, so the pending orders are
        ' deleted without asking for authorization.
        If transDetail.OrderList.Count = 0 And transDetail.TransactionSummary.fTotalProductAmount = 0 And transDetail.TransactionSummary.fSubTotalPrice = 0 Then

            'ลบรายการที่สั่งค้างไว้ หรือ Sale Order โดยยังไม่บันทึก
            Return clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, transDetail, resultText)

        End If

        'แก้ไข หรือ Void เพราะราคา Total <> 0 ต้องถาม Authorize 
        Dim bAllowEnterNote As Boolean
        ' The shop property controls whether the authorization prompt also asks for a note. That
        ' note comes back in AllReasonText and is stored with the cancel.
        If clsUtilData.POSShopProperty("RequiredNoteForVoidTransaction") = 1 Then
            bAllowEnterNote = True
        Else
            bAllowEnterNote = False
        End If

        staffAuthorize = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, -1, "Cancel_Current_Sale", True, bAllowEnterNote, 1)
        If staffAuthorize.AuthorizeStaffID = -1 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 99, "ไม่อนุญาตให้ยกเลิกรายการขายนี้")

            Return False
        End If

        Dim sCurrentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim sCurrentDate As String
        sCurrentDate = FormatDateTimeForMySQL(sCurrentDateTime)




        Dim transSQL As MySqlTransaction
        ' Serializable isolation on the shared connection keeps the multi-row cancel atomic. On
        ' any exception it is rolled back and the exception text is returned.
        transSQL = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            POSTransactionSQL.CancelAllOrderInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transSQL, transDetail.TransactionID, transDetail.ComputerID, _
                                                                                            16, staffAuthorize.AuthorizeStaffID, sCurrentDate, _
                                                                                            staffAuthorize.AllReasonText)
            transSQL.Commit()
        Catch ex As Exception
            resultText = ex.ToString
            transSQL.Rollback()

            Return False
        End Try

        ' The in-memory status values are set to the same 16 passed to the database call, and each
        ' order gets 4, so the screen matches the database without a reload.
        transDetail.TransactionStatus = 16

        For Each order As POSTypeClass.Data_OrderDetail In transDetail.OrderList
            order.iOrderStatus = 4
        Next


        Dim tableNoForPrint As String
        tableNoForPrint = clsUtilData.GetTableNoForPrintReceipt(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail)

        Try
            ' A print exception returns False with a prefixed message, but the cancellation,
            ' already committed, stands and the history and transfer steps below are skipped.
            clsVariable.clsPrintReceipt.PrintCancelBillDetail(transDetail, 1, tableNoForPrint, transDetail.NoCustomer, 1, staffAuthorize, transDetail.SaleDate, clsUtilData.POSPrintProductNameLangIDInReceipt)


        Catch ex As Exception
            resultText = "Error At Print Bill Detail" & vbLf & ex.ToString
            Return False
        End Try


        POSDBSQLFront.POSManageTransactionHistory.InsertPrintBillHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, staffAuthorize.AuthorizeStaffID, _
                                                                         clsUtilData.POSComputerID, sCurrentDateTime, 3, staffAuthorize.AllReasonText)


        ' A reason row is written only when the prompt returned reason IDs.
        If staffAuthorize.ReasonID.Length > 0 Then
            POSDBSQLFront.POSManageTransactionHistory.InsertReasonOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, staffAuthorize.AuthorizeStaffID, staffAuthorize.ReasonID, 3, sCurrentDateTime)

        End If


        ' Moves the cancelled transaction from the front tables into the real tables using the
        ' current program, shop and computer properties. On failure False is returned with
        ' resultText left unchanged by this method.
        If TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument.TransferTransactionFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, _
                                                                        clsUtilData.POSProgramPropertyList, clsUtilData.POSMainProperty, clsUtilData.POSShopProperty, clsUtilData.POSComputerProperty, False, _
                                                                        clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, clsUtilData.POSUseLockTableFunction, sCurrentDate) = False Then

            Return False

        End If

        ''''' Deposit

        If transDetail.FromDepositTransactionID <> 0 Then

            ' A transaction created from a deposit gets that deposit's status reset, with the
            ' current staff and server time.
            DepositTransactionSQL.SetDepositTransactionStatus(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.FromDepositTransactionID, transDetail.FromDepositComputerID, 1, clsUtilData.POSStaffData.iStaffID, sCurrentDate, True)

        End If

        resultText = ""
        Return True

    End Function


    '''''' End Void Tranasction
    Friend Function SubmitAndPrintOrder(ByVal clsVariable As ClassGlobalVariable, ByVal printOrder As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim bResult As Boolean
        ' With kitchen printing switched off for this computer, the method returns True before any
        ' check or submit takes place.
        If clsUtilData.POSComputerProperty("PrintToKitchen") = 0 Then ' Not print anymore
            Return True
        End If
        Dim operationFlag As Integer

        ' CanUseThisFunction may refuse the submit and sets resultText. operationFlag is filled
        ' but not used here.
        If CanUseThisFunction(clsVariable, transDetail, POSTypeClass.ManageOrderOperation.Submit, operationFlag, resultText) = False Then
            Return False
        End If
        If printOrder = False Then
            If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog(POSLanguageFunction.GetLanguageText(1, 6, "คุณกำลังต้องการยืนยันการสั่งรายการ แต่ไม่พิมพ์รายการเหล่านี้ออกเครื่องพิมพ์ใช่หรือไม่"), POSLanguageFunction.GetLanguageText(1, 7, "ยืนยันการสั่งรายการแต่ไม่พิมพ์ออกเครื่องพิมพ์")) = Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If

        If transDetail.SaleMode = 3 And transDetail.DeliverySourceID = 1 Then
            printOrder = False ' for kuching
        End If

        Dim staffData As POSTypeClass.Data_StaffDetail = clsUtilData.POSStaffData

        bResult = clsVariable.clsManageOrder.SubmitAndPrintProduct(printOrder, staffData, True, transDetail, resultText)
        If bResult = False Then Return False
        ' Buffet timing starts at the first submit that contains buffet products: BeginTime is set
        ' only while still unset. Example list: "1, " followed by the numeric values of the
        ' Product, Topping and FastFood categories.
        If (clsUtilData.POSShopProperty("HasBuffetFeature") = 3) And (transDetail.BeginTime = Nothing) Then

            Dim categoryList As String
            categoryList = "1, " & POSTypeClass.POSMainCategory.Product & ", " & POSTypeClass.POSMainCategory.Topping & ", " & POSTypeClass.POSMainCategory.FastFood
            If POSDBSQLFront.POSManageTransaction.GetAllBuffetProductAmountInOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, categoryList) <> 0 Then
                transDetail.BeginTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

                POSDBSQLFront.POSManageTransaction.SetBeginTimeInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, FormatDateTimeForMySQL(transDetail.BeginTime))
            End If
        End If

        ' For sale mode 3 the delivery order time is re-stamped from the submit time after every
        ' successful submit.
        If transDetail.SaleMode = 3 Then
            POSTransactionSQL.UpdateDeliveryTransactionOrderDateTimeFromSubmitTime(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Enforces a single open login per staff per sale date. Returns False, with the other
    ''' computer's name and login time, when the staff is still logged in on a different computer
    ''' for the current sale date. Otherwise it records a new login row and returns True. Staff ID 1
    ''' skips the check and no row is written.
    ''' </summary>
    Friend Function StaffLogInOut_CheckAndInsertStaffLogInAt1Time(ByVal clsVariable As ClassGlobalVariable, ByVal staffID As Integer, ByRef currentLogInComputerName As String, ByRef currentLogInTime As DateTime) As Boolean
        Dim tblResult As DataTable
        Dim sSaleDate As String = FormatDateForMySQL(clsUtilData.POSCurrentDate)
        currentLogInComputerName = ""
        currentLogInTime = Nothing

        If staffID = 1 Then
            Return True
        End If
        'Check if staff has been Loged In
        tblResult = POSTransactionSQL.ListStaffLogInButNotOutDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffID, sSaleDate, 1)

        If tblResult.Rows.Count <> 0 Then
            ' An open login on this same computer, or one from another sale date, does not block
            ' the login, and a new login row is still inserted below.
            If (tblResult.Rows(0).Item("ComputerID") <> clsUtilData.POSComputerID) And (tblResult.Rows(0).Item("SaleDate") = clsUtilData.POSCurrentDate) Then
                currentLogInComputerName = tblResult.Rows(0).Item("ComputerName")
                ' LogInTime may be DBNull, in which case currentLogInTime stays Nothing.
                If IsDBNull(tblResult.Rows(0).Item("LogInTime")) = False Then
                    currentLogInTime = CDate(tblResult.Rows(0).Item("LogInTime"))
                End If

                Return False
            Else
                'Last Time Login but not Logout at other computer but at this computer SaleDate was logout automatically
            End If

        End If
        POSTransactionSQL.InsertStaffLogInDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffID, clsUtilData.POSComputerID, sSaleDate, FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)), 1)

        Return True


    End Function

    ''' <summary>
    ''' Returns False as soon as any row has a non-zero ReceiptID. An empty table, or any other
    ''' company setting, gives True.
    ''' </summary>
    Friend Function SyrebexIndo_CanCloseOrCancelTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal dtTransDetail As DataTable) As Boolean
        If clsUtilData.POSMainSystemCompany <> POSTypeClass.MainSystemForCompany.SyreBex_Indo Then
            Return True

        End If

        For i As Integer = 0 To dtTransDetail.Rows.Count - 1

            If dtTransDetail.Rows(i).Item("ReceiptID") <> 0 Then
                Return False

            End If
        Next

        Return True


    End Function

    ''' <summary>
    ''' Records a member change for the CRM feature: an action log row for the listed action types
    ''' and a sync row for the two member sync types, both in one serializable transaction. Values
    ''' outside these lists write nothing for that part, and the commit still succeeds. With the
    ''' feature off it returns True without touching the database.
    ''' </summary>
    Friend Function CRM_InsertMemberSyncDataAndActionLog(ByVal clsVariable As ClassGlobalVariable, ByVal memberID As Integer, ByVal syncDataType As Integer, ByVal actionType As Integer, ByVal actionNote As String, ByVal staffID As Integer, ByRef resultText As String) As Boolean

        'Insert Sync Data And Action Log
        If clsUtilData.POSCRMFeature = False Then
            resultText = ""
            Return True
        End If


        Dim sCurrentDate As String
        sCurrentDate = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Dim transSQL As MySqlTransaction
        transSQL = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            Select Case actionType
                Case POSTypeClass.POSMemberActionType.Insert, POSTypeClass.POSMemberActionType.Update, POSTypeClass.POSMemberActionType.Activate, POSTypeClass.POSMemberActionType.Delivery, POSTypeClass.POSMemberActionType.UpdateInfo_From_Member, POSTypeClass.POSMemberActionType.UPdate_Delivery
                    POSDBSQLFront.POSSyncAndActionDataSQL.ActionData_InsertMemberAction(clsVariable.POSDBUtil, clsVariable.POSConn, transSQL, actionType, memberID, actionNote, sCurrentDate, clsUtilData.POSShopID, staffID)

            End Select

            Select Case syncDataType
                Case POSTypeClass.POSMemberSyncDataType.Member, POSTypeClass.POSMemberSyncDataType.Member_ForUpdateToServerOnly
                    ' sCurrentDate is passed twice, so the sync row's two time arguments always
                    ' carry the same server time.
                    POSDBSQLFront.POSSyncAndActionDataSQL.SynctData_InsertActivateOrUpdateMember(clsVariable.POSDBUtil, clsVariable.POSConn, transSQL, clsUtilData.POSShopID, sCurrentDate, memberID, syncDataType, actionNote, sCurrentDate)

            End Select

            transSQL.Commit()

        Catch ex As Exception
            ' A failure of either insert rolls back both, so an action log row never exists
            ' without its sync row when both apply.
            transSQL.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True

    End Function


    ''' <summary>
    ''' Copies pick transactions that have not been sent yet to a second MySQL database, only when
    ''' the receipt account type is 4 and unsent transactions exist for the current sale date. Every
    ''' failure is written to the log file and the error table and then swallowed, so callers get no
    ''' result back.
    ''' </summary>
    Friend Sub PickTransaction_SendSaleTo2ndDB(ByVal clsVariable As ClassGlobalVariable)

        If clsUtilData.POS2ReceiptAccountType <> 4 Then
            Exit Sub
        End If

        Dim numOfNotSendTransaction As Integer

        numOfNotSendTransaction = POSTransactionSQL.GetNumberOfNotSyncPickTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, FormatDateForMySQL(clsUtilData.POSCurrentDate))
        If numOfNotSendTransaction = 0 Then
            Exit Sub

        End If

        Dim sIPAddress2ndDB As String
        Dim s2ndDBDatabaseName As String
        Dim sFullDBAddress As String
        ' Program property 30 holds "server|database". Text without a "|" leaves both parts empty,
        ' which is reported as a missing setting below. Anything after a second "|" is ignored.
        sIPAddress2ndDB = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 30, "")

        Dim dbAddress() As String
        dbAddress = Split(sIPAddress2ndDB, "|")

        If dbAddress.Length >= 2 Then
            sIPAddress2ndDB = dbAddress(0)
            s2ndDBDatabaseName = dbAddress(1)

        Else
            s2ndDBDatabaseName = ""
            sIPAddress2ndDB = ""


        End If


        If s2ndDBDatabaseName = "" Or sIPAddress2ndDB = "" Then

            sFullDBAddress = "Can not send transaction to second database. No Database/ IPAddress setting "
            clsUtilData.WriteDataToLogFile(sFullDBAddress, " ")
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sFullDBAddress)
            Exit Sub

        End If

        Dim conn2 As MySqlConnection
        Try
            ' A separate connection is opened for the target; the main connection stays the source
            ' for the sync call.
            conn2 = clsVariable.POSDBUtil.EstablishConnection(sIPAddress2ndDB, s2ndDBDatabaseName)


        Catch ex As Exception
            sFullDBAddress = "Can not send transaction to second database. Can not connect to second database : " & ex.ToString
            clsUtilData.WriteDataToLogFile(sFullDBAddress, " ")
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sFullDBAddress)
            Exit Sub
        End Try

        Dim resultText As String
        resultText = ""

        Dim bResult As Boolean
        ' Only new transactions are synced, and the second connection is closed right after the
        ' call returns.
        bResult = POSPickTransSyncData.POSPickTransactionSyncData.SyncData_PickTransactionToSecondDB_OnlyNewTransaction(clsVariable.POSConn, conn2, clsUtilData.POSShopID, resultText)
        conn2.Close()

        If bResult = False Then
            sFullDBAddress = "Send Transaction To Second DB Failed : " & resultText
            clsUtilData.WriteDataToLogFile(sFullDBAddress, " ")
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sFullDBAddress)
            Exit Sub
        Else

        End If


    End Sub

End Module
