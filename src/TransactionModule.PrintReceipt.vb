' Turns comment-product rows from a DataTable into a typed list, and prints the receipt once a
' transaction is fully paid. Printing first finds the copy printers for the sale mode. It then
' works out the copy count from a computer setting, a dialog or the highest copy count set on
' discounts, payments or the table zone. After printing it writes one history row per copy and can
' record the transaction detail. All methods report through a Boolean result and a ByRef
' resultText, which is empty on success.
Imports System.Data.SqlClient
Imports POSDBSQLFront.POSManageTransactionHistory
Imports FrontUtil.clsUtilData
Imports pRoMiSeIDAndCode
Imports FrontCenterObjectLib
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeProgramProperty


Partial Module TransactionModule
#Region "Convert Data In Datatable To List"

    ''' <summary>
    ''' Builds commentList row by row and edits dtComment in place. A row whose ProductSet is not
    ''' 14, 15 or 16 and whose CommRate is nonzero gets ProductSet 14 when CommRate is 2, and 15 for
    ''' any other nonzero rate. That row's RequireAddAmountForProduct is also set to 0. For example,
    ''' ProductSet 0 with CommRate 3 becomes ProductSet 15. If a row fails, the method returns False
    ''' and commentList keeps the rows added before it.
    ''' </summary>
    Friend Function InsertCommentDataFromDataTableToList(ByVal clsVariable As ClassGlobalVariable, ByRef commentList As List(Of POSTypeClass.Data_CommentProduct), ByVal dtComment As DataTable, ByRef resultText As String) As Boolean
        Try
            commentList = New List(Of POSTypeClass.Data_CommentProduct)
            Dim curProductSet As Object
            Dim tmpCommProductAmt As Decimal
            For i As Integer = 0 To dtComment.Rows.Count - 1
                curProductSet = dtComment.Rows(i)("ProductSet")
                If Not (curProductSet = 14 OrElse curProductSet = 15 OrElse curProductSet = 16) Then
                    If dtComment.Rows(i)("CommRate") <> 0 Then
                        Dim CommRate As Object = dtComment.Rows(i)("CommRate")
                        If CommRate = 2 Then
                            dtComment.Rows(i)("ProductSet") = 14
                        Else
                            dtComment.Rows(i)("ProductSet") = 15
                        End If
                        dtComment.Rows(i)("RequireAddAmountForProduct") = 0
                    End If
                End If
                ' A null price becomes 0, but a null in any field passed to CInt or CStr below
                ' throws and ends the method with False.
                If Not IsDBNull(dtComment.Rows(i)("ProductPrice")) Then
                    tmpCommProductAmt = dtComment.Rows(i)("ProductPrice")
                Else
                    tmpCommProductAmt = 0
                End If
                commentList.Add(POSTypeClass.Data_CommentProduct.NewCommentProduct(CInt(dtComment.Rows(i)("ProductID")), CInt(dtComment.Rows(i)("ProductDeptID")), CStr(dtComment.Rows(i)("ProductCode")), CStr(dtComment.Rows(i)("ProductName")), _
                                                                                    CInt(dtComment.Rows(i)("ProductSet")), tmpCommProductAmt, CInt(dtComment.Rows(i)("RequireAddAmountForProduct"))))
            Next
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

#End Region

#Region "Print Receipt After Finalize Transaction"

    ''' <summary>
    ''' Returns True without printing when payment is not complete, so callers can invoke it after
    ''' every finalize step.
    ''' </summary>
    Friend Function PrintReceiptAfterFinalizeTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                         ByVal payResult As POSTypeClass.Data_PaymentResult, ByVal checkPrintInSmallReceipt As Boolean, _
                                                         ByRef resultText As String) As Boolean
        If Not transDetail.IsPaymentComplete Then
            resultText = ""
            Return True
        End If
        If POSSaveToLogFile Then
            WriteDataToLogFile("Start Print Receipt After Finalize Transaction", "")
        End If
        ' Stays empty unless the first row matching the sale mode has a non-empty list. A value of
        ' "A,B" gives two printer names, and later matching rows are ignored because of Exit For.
        Dim arrPrinterNameForCopy() As String = {}
        For i As Integer = 0 To POSShopSaleModeProperty.Rows.Count - 1
            If POSShopSaleModeProperty.Rows(i)("SaleMode") = transDetail.SaleMode Then
                If Not IsDBNull(POSShopSaleModeProperty.Rows(i)("PrintReceiptCopyToPrinter")) Then
                    If POSShopSaleModeProperty.Rows(i)("PrintReceiptCopyToPrinter") <> "" Then
                        arrPrinterNameForCopy = Split(CStr(POSShopSaleModeProperty.Rows(i)("PrintReceiptCopyToPrinter")), ",")
                    End If
                End If
                Exit For
            End If
        Next
        Try
            Dim serverDate As DateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            Dim tableNoForPrintBill As String = GetTableNoForPrintReceipt(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail)
            ' Only the first payment's other-receipt flags decide whether a receipt prints, and
            ' the index assumes at least one payment exists.
            Dim paymentDetailTypeData As POSTypeClass.PaymentDetail_Data = payResult.arrayTransactionPayment(0)
            ' And/Or do not short-circuit, so every flag is read even when bIsPrintReceipt is
            ' False.
            If payResult.bIsPrintReceipt And (paymentDetailTypeData.IsOtherReceipt = False Or (paymentDetailTypeData.IsOtherReceipt = True And paymentDetailTypeData.IsPrintOtherReceipt <> 0)) Then
                Dim noCopy As Integer
                ' A setting of 99 asks the cashier through a dialog, 2 to 5 is used as is, and
                ' anything else means one copy.
                Select Case POSComputerProperty("PrintReceiptHasCopy")
                    Case 99
                        Dim frmSelectNoCopy As New frmNoCopy(clsVariable, 2, 1)
                        frmSelectNoCopy.ShowDialog()
                        noCopy = frmSelectNoCopy.NoCopy
                        frmSelectNoCopy.Dispose()
                    Case 2 To 5
                        noCopy = POSComputerProperty("PrintReceiptHasCopy")
                    Case Is <= 1
                        noCopy = 1
                    Case Else
                        noCopy = 1
                End Select
                ' Extra copies are added only when the base count is 1. With a base of 1 and a
                ' coupon asking for 2, three receipts print. A fixed setting of 3 ignores the
                ' promotion, payment and zone counts.
                If noCopy = 1 Then
                    noCopy = noCopy + GetNoPrintReceiptCopyFromPromotionAndPaymentAndTableZone(clsVariable, transDetail, payResult.arrayTransactionPayment)
                End If
                ' Print function 0 always prints. A positive value prints only when the caller
                ' passes checkPrintInSmallReceipt.
                If POSPrintFunction = 0 Or (POSPrintFunction > 0 And checkPrintInSmallReceipt) Then
                    Try
                        clsVariable.clsPrintReceipt.PrintTransactionRceipt(transDetail, noCopy, payResult, tableNoForPrintBill, transDetail.NoCustomer, _
                                                                         transDetail.SaleDate, _
                                                                         POSPrintProductNameLangIDInReceipt, arrPrinterNameForCopy, transDetail)
                    Catch ex As Exception
                        resultText = "Error At Print Bill Detail" & vbLf & ex.ToString
                        Return False
                    End Try
                    ' Writes one history row of type 4 per copy, using the server time taken
                    ' before printing.
                    For j As Integer = 0 To noCopy - 1
                        Call InsertPrintBillHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, payResult.iPaidStaffID, POSComputerID, serverDate, 4, "")
                    Next
                End If
            End If
            ' The detail record is written whenever this setting is on, even if no receipt was
            ' printed above.
            If POSRecordDetailWhenPrintReceipt Then
                If Not RecordCurrentTransactionDetailIntoRecordTable(clsVariable, transDetail, 4, transDetail.NoPrintBillDetail, payResult.szReceiptNo, payResult.iPaidStaffID, POSComputerID, _
                                                                    FormatDateTimeForMySQL(serverDate), resultText) Then
                    Return False
                End If
            End If
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        If POSSaveToLogFile Then
            WriteDataToLogFile("Finish Print Receipt", " ")
        End If
        resultText = ""
        Return True
    End Function
    ''' <summary>
    ''' Returns the largest copy count among the member and staff price groups (only when their
    ''' group ID is nonzero), every coupon, every voucher, every payment type and the table's zone.
    ''' It starts at 0, so with nothing configured it adds nothing, and zero or negative counts
    ''' never win.
    ''' </summary>
    Private Function GetNoPrintReceiptCopyFromPromotionAndPaymentAndTableZone(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal arrayPayment As List(Of POSTypeClass.PaymentDetail_Data)) As Integer
        Dim resultCopy As Integer = 0
        If transDetail.TransactionDiscountDetail.MemberPriceGroupID <> 0 Then
            If resultCopy < transDetail.TransactionDiscountDetail.MemberPrintReceiptCopy Then
                resultCopy = transDetail.TransactionDiscountDetail.MemberPrintReceiptCopy
            End If
        End If
        If transDetail.TransactionDiscountDetail.StaffPriceGroupID <> 0 Then
            If resultCopy < transDetail.TransactionDiscountDetail.StaffPrintReceiptCopy Then
                resultCopy = transDetail.TransactionDiscountDetail.StaffPrintReceiptCopy
            End If
        End If
        For Each clsCoupon As POSTypeClass.CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponDetailList
            If resultCopy < clsCoupon.CouponPrintReceiptCopy Then
                resultCopy = clsCoupon.CouponPrintReceiptCopy
            End If
        Next
        For Each clsVoucher As POSTypeClass.VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
            If resultCopy < clsVoucher.VoucherPrintReceiptCopy Then
                resultCopy = clsVoucher.VoucherPrintReceiptCopy
            End If
        Next
        Dim payTypeData As POSTypeClass.PaymentDetail_Data
        For Each payTypeData In arrayPayment
            If resultCopy < payTypeData.PayTypePrintReceiptCopy Then
                resultCopy = payTypeData.PayTypePrintReceiptCopy
            End If
        Next
        If POSCurrentInterface = POSTypeClass.ShopType.Restaurant Then
            ' The zone lookup needs a database query, so it runs only for restaurants with a table
            ' and a non-empty zone list. Only the first entry matching the zone is used.
            If transDetail.TableID <> 0 And clsVariable.TableZoneProperty.NoCopyByZoneList.Count <> 0 Then
                Dim tableZoneID As Integer = POSTransactionSQL.GetTableZoneIDFromTableID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID)
                For i As Integer = 0 To clsVariable.TableZoneProperty.NoCopyByZoneList.Count - 1
                    If clsVariable.TableZoneProperty.NoCopyByZoneList(i).ZoneID = tableZoneID Then
                        If resultCopy < clsVariable.TableZoneProperty.NoCopyByZoneList(i).NoCopy Then
                            resultCopy = clsVariable.TableZoneProperty.NoCopyByZoneList(i).NoCopy
                        End If
                        Exit For
                    End If
                Next
            End If
        End If

        Return resultCopy
    End Function

#End Region

End Module
