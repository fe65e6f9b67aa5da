' Loads and updates orders that arrive through the web API, and hands out the per-table ordering
' codes used for QR ordering. RetrieveTransactionFromWebAPIDetail is the central loader: it merges
' the POS transaction, its web API row and its payment lines into one object, and both the
' reference-number search and the table-assignment routine build on it. The search and QR queries
' are limited to the current POS date and shop held in clsUtilData. Database access goes through
' the connection and utility objects carried by ClassGlobalVariable. Functions report failure by
' returning False with a message in resultText, and clear resultText on success.
Imports POSMySQL
Imports POSTypeClass
Imports POSDBSQLFront
Imports pRoMiSeUtil
Imports FrontUtil
Imports System.Security.Cryptography

Module ManageOrderFromWebAPIModule

    ''' <summary>
    ''' Builds a complete web API order view for one transaction. It returns False only when the
    ''' closing recalculation fails; a missing web API row is not an error and falls back to the
    ''' transaction's own values.
    ''' </summary>
    Friend Function RetrieveTransactionFromWebAPIDetail(ByVal clsVariable As ClassGlobalVariable, _
                                                    ByVal transID As Integer, _
                                                    ByVal transComID As Integer, _
                                                    ByRef transAPIDetail As POSTypeClass.Data_TransactionFromWebAPIDetail, _
                                                    ByRef resultText As String) As Boolean

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Retrieve TransactionDetail Web API Detail : Start", "")
        End If

        ' A fresh object is created so no values left in the caller's instance survive into the
        ' result.
        transAPIDetail = New POSTypeClass.Data_TransactionFromWebAPIDetail()

        transAPIDetail.TransactionID = transID
        transAPIDetail.ComputerID = transComID

        transAPIDetail.ReceiptNo = POSDBSQLFront.POSManageTransaction.GetTransactionReceiptNo(clsVariable.POSDBUtil, _
                                                                            clsVariable.POSConn, _
                                                                            transID, transComID, True)


        ' TransactionDetail must be filled here first, because the fallback branch below and the
        ' status 1 / status 2 check both read from it.
        RefreshTransactionDetail(clsVariable, transID, transComID, transAPIDetail.TransactionDetail, 0, resultText)

        Dim dt As DataTable

        dt = POSTransactionSQL.GetTransactionFromWebAPIDetail(clsVariable.POSDBUtil, _
                                                                 clsVariable.POSConn, _
                                                                 transID, _
                                                                 transComID, True)

        If dt.Rows.Count <> 0 Then
            transAPIDetail.OrderAPIStatus = dt.Rows(0).Item("OrderAPIStatus")
            transAPIDetail.ShopID = dt.Rows(0).Item("ShopID")
            transAPIDetail.SaleMode = dt.Rows(0).Item("SaleMode")
            transAPIDetail.APISaleType = dt.Rows(0).Item("APISaleType")

            ' The sale date is taken from the POS working date, not from the web API row.
            transAPIDetail.SaleDate = clsUtilData.POSCurrentDate

            ' Nulls are replaced inside the DataTable itself so the plain assignments below never
            ' receive DBNull, which cannot be converted to String.
            If IsDBNull(dt.Rows(0).Item("CustomerName")) = True Then
                dt.Rows(0).Item("CustomerName") = ""
            End If

            If IsDBNull(dt.Rows(0).Item("CustomerTelephone")) = True Then
                dt.Rows(0).Item("CustomerTelephone") = ""
            End If

            If IsDBNull(dt.Rows(0).Item("CustomerMobile")) = True Then
                dt.Rows(0).Item("CustomerMobile") = ""
            End If

            If IsDBNull(dt.Rows(0).Item("CustomerEMail")) = True Then
                dt.Rows(0).Item("CustomerEMail") = ""
            End If

            transAPIDetail.CustomerName = dt.Rows(0).Item("CustomerName")
            transAPIDetail.CustomerTelephone = dt.Rows(0).Item("CustomerTelephone")
            transAPIDetail.CustomerMobile = dt.Rows(0).Item("CustomerMobile")
            transAPIDetail.CustomerEMail = dt.Rows(0).Item("CustomerEMail")

            ' A null timestamp becomes Nothing, so callers see the type's default value instead of
            ' DBNull.
            If Not IsDBNull(dt.Rows(0).Item("InsertDate")) Then
                transAPIDetail.OrderDateTime = dt.Rows(0).Item("InsertDate")
            Else
                transAPIDetail.OrderDateTime = Nothing
            End If

            If Not IsDBNull(dt.Rows(0).Item("PickupTime")) Then
                transAPIDetail.PickupTime = dt.Rows(0).Item("PickupTime")
            Else
                transAPIDetail.PickupTime = Nothing
            End If

            If Not IsDBNull(dt.Rows(0).Item("AcknowledgeTime")) Then
                transAPIDetail.AcknowledgeTime = dt.Rows(0).Item("AcknowledgeTime")
            Else
                transAPIDetail.AcknowledgeTime = Nothing
            End If

            If Not IsDBNull(dt.Rows(0).Item("CancelDateTime")) Then
                transAPIDetail.CancelDateTime = dt.Rows(0).Item("CancelDateTime")
            Else
                transAPIDetail.CancelDateTime = Nothing
            End If

        Else
            ' With no web API row, the transaction is treated as a local one. Shop, sale mode and
            ' date come from the POS and the loaded transaction, and APISaleType is 0.
            ' OrderAPIStatus keeps the constructor's default.
            transAPIDetail.ShopID = clsUtilData.POSShopID
            transAPIDetail.APISaleType = 0
            transAPIDetail.SaleMode = transAPIDetail.TransactionDetail.SaleMode
            transAPIDetail.SaleDate = transAPIDetail.TransactionDetail.SaleDate
        End If

        ' Only for status 1 orders whose transaction status is 2 are discounts and closing figures
        ' recalculated, so the totals shown match what closing would produce. A failure stops here
        ' with the message from the payment routine.
        If transAPIDetail.OrderAPIStatus = 1 And _
            transAPIDetail.TransactionDetail.TransactionStatus = 2 Then


            clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(False, True, transAPIDetail.TransactionDetail)


            If clsVariable.clsPayment.OrderWebAPI_CalculateAllDataForCloseTransaction(transAPIDetail.TransactionDetail, resultText) = False Then
                Return False
            End If

        End If

        ' The paid-order list is rebuilt from the stored payments of this transaction, independent
        ' of the recalculation above.
        Dim clsReprintAndVoid As New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
        transAPIDetail.DisplayPaymentDetailList = clsReprintAndVoid.RetrievePaymentDetailToPaidOrderDetailList(transID, transComID, True)

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Retrieve TransactionDetail Web API Detail : Start", "")
        End If

        ' Any text left by the earlier refresh call is discarded so success always returns an
        ' empty resultText.
        resultText = ""

        Return True

    End Function

    ''' <summary>
    ''' Assigns one table to a web API order and, when the matching sale mode setting does not
    ''' auto-submit, submits and prints the order. transDetail receives the loaded transaction with
    ''' its new TableID.
    ''' </summary>
    Friend Function AssignTableForTransactionFromWebAPIProcess(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, _
                                                       ByVal transComID As Integer, _
                                                       ByVal assignTableID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                       ByRef resultText As String) As Boolean

        Dim transAPIDetail As New POSTypeClass.Data_TransactionFromWebAPIDetail
        Dim i As Integer

        If RetrieveTransactionFromWebAPIDetail(clsVariable, transID, transComID, transAPIDetail, resultText) = False Then
            Return False
        End If


        ' transDetail is handed back to the caller, so the TableID set below and the submit step
        ' both act on it.
        transDetail = transAPIDetail.TransactionDetail
        Dim transStatus As TableStatus

        ' A transaction in status 2 moves its table to InProcess; any other status only marks the
        ' table as assigned.
        If transDetail.TransactionStatus = 2 Then
            transStatus = TableStatus.InProcess
        Else
            transStatus = TableStatus.AssignTable
        End If

        ' The table routine takes a list, so the single table is wrapped in a one-element array.
        Dim tableAssignList(0) As Integer
        tableAssignList(0) = assignTableID
        Dim afterProcessTableID As Integer = 0
        Dim resultID As Integer = 0

        ' The same transaction is passed as both source and target, because this is an assignment
        ' rather than a move or merge. The table actually used comes back in afterProcessTableID.
        If ManageTableModule.ChangeOrCombineOrAssignTableProcess(clsVariable, transID, transComID, 0, _
                                                   transStatus, tableAssignList, _
                                                   clsUtilData.POSStaffData.iStaffID, ManageTableModule.MoveOrMergeTableType.AssignTableToTransaction, New Data_POSAuthorize, _
                                                   transID, transComID, afterProcessTableID, resultID, _
                                                   resultText) = False Then
            Return False
        End If

        transDetail.TableID = afterProcessTableID

        ' The settings list maps each API sale type to a POS sale mode. Example: an entry with
        ' APISaleType 2 and ToSaleMode 1 applies only to an order whose API sale type is 2 and
        ' whose sale mode is 1.
        For i = 0 To clsUtilData.POSOrderingFromWebAPISaleModeList.Count - 1

            If transAPIDetail.APISaleType = clsUtilData.POSOrderingFromWebAPISaleModeList(i).APISaleType And _
                transDetail.SaleMode = clsUtilData.POSOrderingFromWebAPISaleModeList(i).ToSaleMode Then
                ' When the setting already auto-submits on add, submitting here is skipped.
                ' Otherwise the order is sent and printed now, and its error is prefixed for
                ' context.
                If clsUtilData.POSOrderingFromWebAPISaleModeList(i).AutoSubmitOrderWhenAddOrder = False Then
                    If transactionModule.SubmitAndPrintOrder(clsVariable, True, transDetail, resultText) = False Then
                        resultText = "Submit and Print Order : " & resultText
                        Return False
                    End If
                End If
            End If

        Next

        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Stamps the acknowledge time on status 1 orders only. Other statuses return without touching
    ''' the database or the object.
    ''' </summary>
    Friend Sub SetAcknowledgeTimeForOrderWebAPI(ByVal clsVariable As ClassGlobalVariable, _
                                                ByRef transAPIDetail As POSTypeClass.Data_TransactionFromWebAPIDetail)

        Dim strAcknowledgeTime As String

        If transAPIDetail.OrderAPIStatus <> 1 Then
            Exit Sub
        End If

        ' Server time is used rather than the terminal clock, so every terminal records the same
        ' time base.
        Dim currentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        strAcknowledgeTime = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTime)

        POSTransactionSQL.UpdateAcknowledgeTimeInWebAPIDetail(clsVariable.POSDBUtil, _
                                                                       clsVariable.POSConn, _
                                                                       transAPIDetail.TransactionID, _
                                                                       transAPIDetail.ComputerID, _
                                                                       strAcknowledgeTime, _
                                                                       clsUtilData.POSStaffData.iStaffID)

        ' The in-memory copy is updated to match the stored value, so the caller does not need to
        ' reload the order.
        transAPIDetail.AcknowledgeTime = currentDateTime


    End Sub

    ''' <summary>
    ''' Finds today's web API order for this shop by reference number and loads it in full. An order
    ''' with the same reference on another date or for another shop is not found.
    ''' </summary>
    Friend Function SearchOrderFromWebDetailFromReferenceNo(ByVal clsVariable As ClassGlobalVariable, _
                                                            ByVal refNo As String, _
                                                            ByRef transAPIDetail As POSTypeClass.Data_TransactionFromWebAPIDetail, _
                                                            ByRef resultText As String) As Boolean

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Search TransactionDetail Web API From ReferenceNo : ReferenceNo = " & refNo, "")
        End If

        transAPIDetail = New POSTypeClass.Data_TransactionFromWebAPIDetail()

        Dim dt As DataTable
        Dim strDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)

        dt = POSTransactionSQL.SearchTransactionFromWebAPIDetailFromReferenceNo(clsVariable.POSDBUtil, _
                                                                 clsVariable.POSConn, _
                                                                 refNo, _
                                                                 strDate, clsUtilData.POSShopID)

        ' Not found returns False with empty resultText and IDs of -1. A False with non-empty
        ' resultText instead comes from the load step, so callers can tell the two cases apart.
        If dt.Rows.Count = 0 Then

            If clsUtilData.POSSaveToLogFile = True Then
                clsUtilData.WriteDataToLogFile("Search TransactionDetail Web API From ReferenceNo : Not Found.", "")
            End If

            transAPIDetail.TransactionID = -1
            transAPIDetail.ComputerID = -1

            resultText = ""

            Return False

        End If

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Search TransactionDetail Web API From ReferenceNo : Found Transaction : " & _
            "TransactionID = " & dt.Rows(0).Item("TransactionID") & ", " & _
             "ComputerID = " & dt.Rows(0).Item("ComputerID"), "")
        End If


        ' The first matching row is used if the reference matches more than one transaction.
        Return RetrieveTransactionFromWebAPIDetail(clsVariable, dt.Rows(0).Item("TransactionID"), dt.Rows(0).Item("ComputerID"), _
        transAPIDetail, resultText)


    End Function

    ''' <summary>
    ''' The only rule checked is the unfinished-order flag in the transaction summary. The message
    ''' comes from language entry 1/122, with the Thai text as the default.
    ''' </summary>
    Friend Function CanOrderFromWebAPICloseTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                                        ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                        ByRef resultText As String) As Boolean

        'ยังมีรายการที่ไม่ได้ยืนยันการสั่งเหลืออยู่ โปรแกรมไม่อนุญาตให้ทำการปิดใบเสร็จนี้ได้
        If transDetail.TransactionSummary.bHasUnFinishOrder = True Then
            resultText = POSLanguageFunction.GetLanguageText(1, 122, "ยังมีรายการที่ไม่ได้ยืนยันการสั่งเหลืออยู่ โปรแกรมไม่อนุญาตให้ทำการปิดใบเสร็จนี้ได้")
            Return False
        End If


        resultText = ""
        Return True

    End Function

#Region "QR Ordering"

    ''' <summary>
    ''' Returns the count of ordering-code requests for the current POS date and shop, as computed
    ''' by the database query.
    ''' </summary>
    Friend Function GetNumberOfRequestForOrderingCodeForQROrdering(ByVal clsVariable As ClassGlobalVariable) As Integer
        Dim strDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)
        Return POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_GetNumberOfRequestReference(clsVariable.POSDBUtil, clsVariable.POSConn, strDate, clsUtilData.POSShopID)
    End Function

    ''' <summary>
    ''' Lists tables for the QR ordering screen from one of two queries for today and this shop. The
    ''' current-order list fills the ordering code and leaves the request time empty; the request
    ''' list does the reverse.
    ''' </summary>
    Friend Function ListRequestOrCurrentOrderingCodeForQROrdering(ByVal clsVariable As ClassGlobalVariable, _
                                                                  ByVal isForListCurrentOrder As Boolean) As List(Of Data_WebAPI_OrderinCodeForQROrdering)

        Dim returnDataList As New List(Of Data_WebAPI_OrderinCodeForQROrdering)

        Dim dt As DataTable
        Dim strDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)

        If isForListCurrentOrder = True Then

            dt = POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_ListCurrentOrderingCodeForQROrdering(clsVariable.POSDBUtil, _
                                                                                                          clsVariable.POSConn, _
                                                                                                          strDate, clsUtilData.POSShopID)
        Else
            dt = POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_GetRequestOrderingCodeForQROrdering(clsVariable.POSDBUtil, _
                                                                                                    clsVariable.POSConn, _
                                                                                                    strDate, clsUtilData.POSShopID)
        End If

        Dim i As Integer
        Dim reqDateTime As Date
        Dim orderingCode As String

        For i = 0 To dt.Rows.Count - 1

            ' Null table and zone names are blanked in the DataTable so they can be passed as
            ' strings below.
            If IsDBNull(dt.Rows(i).Item("TableName")) = True Then
                dt.Rows(i).Item("TableName") = ""
            End If

            If IsDBNull(dt.Rows(i).Item("ZoneName")) = True Then
                dt.Rows(i).Item("ZoneName") = ""
            End If


            ' Each list reads only the column its query supplies. Touching RequestTime on the
            ' current-order result, or OrderingCode on the request result, is avoided.
            If isForListCurrentOrder = True Then

                reqDateTime = Nothing

                If IsDBNull(dt.Rows(i).Item("OrderingCode")) = True Then
                    orderingCode = ""
                Else
                    orderingCode = dt.Rows(i).Item("OrderingCode")
                End If

            Else
                orderingCode = ""

                If IsDBNull(dt.Rows(i).Item("RequestTime")) = True Then
                    reqDateTime = Nothing
                Else
                    reqDateTime = dt.Rows(i).Item("RequestTime")
                End If

            End If

            returnDataList.Add(Data_WebAPI_OrderinCodeForQROrdering.NewOrderingCodeForQROrdering(dt.Rows(i).Item("TableID"), _
                                                                                           dt.Rows(i).Item("ZoneID"), _
                                                                                           dt.Rows(i).Item("ZoneName"), _
                                                                                           dt.Rows(i).Item("TableName"), _
                                                                                           reqDateTime, _
                                                                                           orderingCode))

        Next

        Return returnDataList

    End Function

    ''' <summary>
    ''' Returns the table's ordering code for today and this shop, creating and storing a new one
    ''' when none exists. The same table therefore gets the same code for the rest of that POS date.
    ''' </summary>
    Friend Function GetOrCreateOrderingCodeForQROrder(ByVal clsVariable As ClassGlobalVariable, _
                                                      ByVal tableID As Integer) As String

        Dim dt As DataTable
        Dim strDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)

        dt = POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_GetOrderingCodeForQROrdering(clsVariable.POSDBUtil, _
                                                                                            clsVariable.POSConn, _
                                                                                            tableID, strDate, _
                                                                                            clsUtilData.POSShopID)

        Dim orderingCode As String

        ' No row and a null code are treated alike, and both lead to generating a new code.
        If dt.Rows.Count = 0 Then
            orderingCode = ""
        Else
            If IsDBNull(dt.Rows(0).Item("OrderingCode")) = True Then
                orderingCode = ""
            Else
                orderingCode = dt.Rows(0).Item("OrderingCode")
            End If
        End If

        If orderingCode = "" Then

            Dim RndInteger As Integer

            ' Four bytes from the cryptographic generator give an unsigned 32-bit value.
            Dim randomBytes(3) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(randomBytes)
            End Using

            ' Mod 1000 limits the value to 0 through 999, so it fits in three digits. Example:
            ' 4000000042 Mod 1000 gives 42.
            RndInteger = CInt(BitConverter.ToUInt32(randomBytes, 0) Mod 1000UI)

            orderingCode = CStr(RndInteger)

            ' Left-pads to exactly three characters. For example, 42 becomes "042" and 7 becomes
            ' "007", while 999 is left unchanged.
            Do While Len(orderingCode) < 3
                orderingCode = "0" & orderingCode
            Loop

            ' The creation time is stamped with server time, like the acknowledge time above.
            Dim strDateTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

            ' The new code is stored against the table, date and shop, so the next call for this
            ' table finds it instead of generating another.
            POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_InsertOrderingCodeForQROrdering(clsVariable.POSDBUtil, _
                                                                                                clsVariable.POSConn, _
                                                                                                tableID, strDate, clsUtilData.POSShopID, _
                                                                                                orderingCode, strDateTime)


        End If

        Return orderingCode


    End Function


#End Region


End Module
