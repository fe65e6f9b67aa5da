' Helpers behind the transaction-management screen: they show an order's detail report, count and
' list held orders, give a transaction a four-digit reference number, open cash in, cash out or
' expense entry after a permission check, and find which open orders contain a product. Each one
' works on the connection and database helper in the ClassGlobalVariable it is passed, and takes
' the shop, date and staff from clsUtilData. Most of them return a Boolean and put an error or
' message text into a ByRef resultText. The hold-order queries are retried up to three times, and
' each failure is written to the error log before the next try. AutoCreateTransactionReferenceNo
' relies on CheckAndInsertTransactionReferenceNo to test a candidate number and, if it is free,
' store it.
Imports POSMySQL
Imports POSMySQL.POSControl

Imports MySql.Data
Imports MySql.Data.MySqlClient

Imports POSTypeClass
Imports POSManageOrderModule
Imports POSPaymentModule
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports pRoMiSeProgramProperty
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage


Partial Module TransactionModule

#Region "Function for Manage Transaction Form"

#Region "Display"

    '*** Manage Transaction Form ***
    '******************************************************************************
    'BackOffice found this function Complete 23/02/2012 
    'Function นี้ "ผ่าน" การตรวจสอบ Code จาก BackOffice แล้ว
    Friend Function DisplayTransactionOrderDetail(ByVal clsVariable As ClassGlobalVariable, _
                                                  ByVal transID As Integer, _
                                                  ByVal transComID As Integer, _
                                                  ByVal tableName As String, _
                                                  ByRef resultText As String) As Boolean

        ' Any exception from building or showing the report is caught, so the caller gets False
        ' and the full exception text, not a thrown error.
        Try

            ' The report object is built from the shared database helper, the open connection and
            ' the logged-in staff, so the report runs under that staff member.
            Dim frmClass As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, _
                                                                     clsVariable.POSConn, _
                                                                     clsUtilData.POSStaffData)
            ' A transID of -1 is the caller's signal to show the order detail of a completed
            ' transaction. Any other value picks out one current order by transaction, computer
            ' and table name.
            If transID = -1 Then
                frmClass.DisplayOrderDetailForCompleteTransaction()
            Else
                frmClass.DisplayCurrentOrderDetail(transID, transComID, tableName)
            End If

        Catch ex As Exception
            ' ex.ToString holds the type, message and stack trace, so the caller can log it or
            ' show it.
            resultText = ex.ToString
            Return False
        End Try

        ' resultText is cleared on success so that text left over from an earlier failed call is
        ' not read as an error.
        resultText = ""
        Return True

    End Function

#End Region

#Region "Hold Transaction & Queue"

    '*** Manage Transaction Form ***
    Friend Function GetNumberOfHoldTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                               ByVal isForTransactionFromDeposit As Boolean, _
                                               ByVal fromComputerID As Integer, _
                                               ByVal saleMode As Integer, _
                                               ByVal specificTransactionAdditionalType As String, _
                                               ByVal notIncludeTransactionAdditionalType As String, _
                                               ByVal isForOrderWebAPI As Boolean, _
                                               ByVal APISaleType As Integer) As Integer

        ' Stays 0 unless a query succeeds. After three failed tries it is also set to 0 on
        ' purpose, so callers cannot tell "no held orders" apart from "query failed".
        Dim hold As Integer
        Dim allCondition As String
        ' Builds the comma-separated status list "9, 1, 2" that the query filters on.
        ' ListHoldTransaction builds the same three values, spaced differently, so the count and
        ' the list cover the same statuses.
        allCondition = 9 & ", " & 1 & ", " & 2

        Dim errorCount As Integer = 0
        Dim processComplete As Boolean = False
        Dim errorText As String

        ' Retry loop. processComplete is never set inside it: a successful query leaves through
        ' Exit While after the Try, and a failure either retries or gives up.
        While processComplete = False

            Try
                hold = POSTransactionSQL.NumberOfHoldOrder(clsVariable.POSDBUtil, _
                                                           clsVariable.POSConn, _
                                                           FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                           clsUtilData.POSShopID, _
                                                           saleMode, _
                                                           allCondition, _
                                                           isForTransactionFromDeposit, _
                                                           fromComputerID, _
                                                           specificTransactionAdditionalType, _
                                                           notIncludeTransactionAdditionalType, _
                                                           isForOrderWebAPI, _
                                                           APISaleType)

            Catch ex As Exception

                ' Counts failed tries. With the check below, the query runs at most three times.
                errorCount = errorCount + 1

                ' Each failure is logged with this computer's ID before any retry, so a shaky
                ' connection leaves one log row per failed try.
                errorText = "Error At Get Number Of Hold Transaction For ComputerID = " & clsUtilData.POSComputerID & ":" & ex.ToString
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorText)

                ' Third failure: fall back to a count of 0 and stop, rather than throw to the
                ' form.
                If errorCount > 2 Then
                    hold = 0
                    Exit While
                Else
                    ' Continue While skips the Exit While below and runs the query again.
                    Continue While
                End If

            End Try

            ' Reached only after a successful query. Without it the loop would run forever,
            ' because processComplete stays False.
            Exit While

        End While

        Return hold

    End Function

    '*** Manage Transaction Form ***
    Friend Function ListHoldTransaction(ByVal clsVariable As ClassGlobalVariable, _
                                        ByRef holdList As List(Of Data_HoldTransaction), _
                                        ByVal saleMode As Integer, _
                                        ByVal isForTransactionFromDeposit As Boolean, _
                                        ByVal orderBy As String, _
                                        ByVal fromComputerID As Integer, _
                                        ByVal specificTransactionAddtionalType As String, _
                                        ByVal notIncludeTransactionAdditionalType As String, _
                                        ByVal isForOrderWebAPI As Boolean, _
                                        ByVal APISaleType As Integer, _
                                        ByRef resultText As String) As Boolean

        ' Filled by the first query. It is replaced by a second query if any row's prices need
        ' recalculating.
        Dim dt As DataTable
        Dim openTime As Date
        Dim reserveTime As Date
        Dim holdAmount As Decimal
        Dim holdPrice As Decimal
        Dim depositAmount As Decimal
        Dim depositPrice As Decimal
        ' Carries OrderAPIStatus for each row. It is 0 when the result has no such column or the
        ' value is null.
        Dim OrderAPIStatus As Integer

        Dim allCondition As String
        ' The same status filter as in GetNumberOfHoldTransaction, so the list matches the count
        ' shown elsewhere.
        allCondition = 9 & "," & 1 & ", " & 2

        ' The outer Try catches anything the retry loops do not, including failed casts while
        ' reading rows, and reports it through resultText.
        Try
            Dim errorCount As Integer = 0
            Dim processComplete As Boolean = False
            Dim errorText As String
            dt = New DataTable

            ' Up to three tries at reading held orders for the current shop and date. Each failure
            ' is logged, and the third one ends the function with False.
            While processComplete = False

                Try
                    dt = POSTransactionSQL.GetHoldOrder(clsVariable.POSDBUtil, _
                                                        clsVariable.POSConn, _
                                                        FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                        clsUtilData.POSShopID, _
                                                        allCondition, _
                                                        saleMode, _
                                                        isForTransactionFromDeposit, _
                                                        fromComputerID, _
                                                        specificTransactionAddtionalType, _
                                                        notIncludeTransactionAdditionalType, _
                                                        isForOrderWebAPI, _
                                                        APISaleType, _
                                                        orderBy)
                    ' Marks success so the While condition ends the loop.
                    processComplete = True
                Catch ex As Exception
                    errorCount = errorCount + 1

                    errorText = "Error At List Hold Transaction For ComputerID = " & clsUtilData.POSComputerID & " : " & ex.ToString
                    POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorText)

                    If errorCount > 2 Then
                        resultText = ex.ToString
                        Return False
                    Else
                        ' Retries the same query. errorText is rebuilt for each failure.
                        Continue While
                    End If
                End Try

            End While

            ' Set when any row's order-detail prices are out of date. It forces one full re-query
            ' after the recalculation.
            Dim refreshData As Boolean = False
            ' First pass: find held orders whose stored total no longer matches the sum of their
            ' order prices.
            For dtRowCount As Integer = 0 To dt.Rows.Count - 1

                ' Null prices become 0 so the comparison below does not fail on DBNull. A null
                ' total with a 0 order price then counts as matching.
                If IsDBNull(dt.Rows(dtRowCount).Item("TotalRetailPrice")) = True Then
                    dt.Rows(dtRowCount).Item("TotalRetailPrice") = 0
                End If

                If IsDBNull(dt.Rows(dtRowCount).Item("OrderRetailPrice")) = True Then
                    dt.Rows(dtRowCount).Item("OrderRetailPrice") = 0
                End If

                ' Late-bound compare of two object values. For example, TotalRetailPrice 150 and
                ' OrderRetailPrice 120 differ, so that order's price detail is rebuilt and
                ' refreshData is set.
                If dt.Rows(dtRowCount).Item("TotalRetailPrice") <> dt.Rows(dtRowCount).Item("OrderRetailPrice") Then

                    Try
                        ' Rebuilds the calculated price detail for that transaction and computer.
                        ' Exceptions are swallowed so that one bad order does not stop the
                        ' listing. The re-query still runs, and the row then shows whatever the
                        ' database holds.
                        clsVariable.clsManageOrder.ReCreateOrderDetailPriceCalculateTemp(dt.Rows(dtRowCount).Item("TransactionID"), dt.Rows(dtRowCount).Item("ComputerID"))
                    Catch ex As Exception

                    End Try

                    ' Set even if the rebuild threw, so the list is always read again after any
                    ' mismatch was seen.
                    refreshData = True

                End If

            Next

            ' The first DataTable is thrown away and the query runs again, so totals changed by
            ' the rebuild appear in the list. There is only one refresh pass; mismatches seen
            ' again are not rebuilt a second time.
            If refreshData = True Then

                ' The retry state is reset so the second query gets its own three tries.
                processComplete = False
                errorCount = 0
                dt = New DataTable

                While processComplete = False

                    Try
                        dt = POSTransactionSQL.GetHoldOrder(clsVariable.POSDBUtil, _
                                                            clsVariable.POSConn, _
                                                            FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                            clsUtilData.POSShopID, _
                                                            allCondition, _
                                                            saleMode, _
                                                            isForTransactionFromDeposit, _
                                                            fromComputerID, _
                                                            specificTransactionAddtionalType, _
                                                            notIncludeTransactionAdditionalType, _
                                                            isForOrderWebAPI, _
                                                            APISaleType, _
                                                            orderBy)
                        processComplete = True
                    Catch ex As Exception
                        errorCount = errorCount + 1

                        ' This log text names the refresh step, so it can be told apart from
                        ' failures of the first query.
                        errorText = "Error At List Hold Transaction At RefreshData For ComputerID = " & clsUtilData.POSComputerID & " : " & ex.ToString
                        POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorText)

                        If errorCount > 2 Then
                            resultText = ex.ToString
                            Return False
                        Else
                            Continue While
                        End If
                    End Try

                End While

            End If

            ' A new list is always created here, so the caller never gets entries left over from
            ' an earlier call. It is only assigned once the data has been read.
            holdList = New List(Of Data_HoldTransaction)()

            ' Second pass: turn each row into a Data_HoldTransaction. Null text columns become
            ' empty strings first so the constructor gets String values.
            For dtRowCount As Integer = 0 To dt.Rows.Count - 1

                If IsDBNull(dt.Rows(dtRowCount).Item("TransactionName")) = True Then
                    dt.Rows(dtRowCount).Item("TransactionName") = ""
                End If

                If IsDBNull(dt.Rows(dtRowCount).Item("ComputerName")) = True Then
                    dt.Rows(dtRowCount).Item("ComputerName") = ""
                End If

                If IsDBNull(dt.Rows(dtRowCount).Item("QueueName")) = True Then
                    dt.Rows(dtRowCount).Item("QueueName") = ""
                End If

                'Reference No
                If IsDBNull(dt.Rows(dtRowCount).Item("ReferenceNo")) = True Then
                    dt.Rows(dtRowCount).Item("ReferenceNo") = ""
                End If

                ' A null ReserveTime gives Nothing, which is Date.MinValue for a Date variable,
                ' not a null date.
                If IsDBNull(dt.Rows(dtRowCount).Item("ReserveTime")) = False Then
                    reserveTime = dt.Rows(dtRowCount).Item("ReserveTime")
                Else
                    reserveTime = Nothing
                End If

                'Ex.OrderAPI
                If dt.Columns.Contains("PickupTime") Then
                    If IsDBNull(dt.Rows(dtRowCount).Item("PickupTime")) = False Then
                        reserveTime = dt.Rows(dtRowCount).Item("PickupTime")
                    End If
                End If

                ' PaidTime wins over OpenTime. A paid order shows when it was paid, an unpaid one
                ' when it was opened, and Date.MinValue if both are null.
                If IsDBNull(dt.Rows(dtRowCount).Item("PaidTime")) = False Then
                    openTime = dt.Rows(dtRowCount).Item("PaidTime")
                Else
                    If IsDBNull(dt.Rows(dtRowCount).Item("OpenTime")) = False Then
                        openTime = dt.Rows(dtRowCount).Item("OpenTime")
                    Else
                        openTime = Nothing
                    End If
                End If

                ' A null SalePrice means no summary values for the order, so the receipt's pay
                ' price is used.
                If IsDBNull(dt.Rows(dtRowCount).Item("SalePrice")) = True Then
                    holdPrice = dt.Rows(dtRowCount).Item("ReceiptPayPrice")
                Else
                    ' Otherwise the shown price is the sale price plus service charge, other
                    ' income, their VAT and the VAT-excluded amount, less other discounts. For
                    ' example, 100 + 10 + 0.7 + 0 + 0 + 7 - 5 = 112.7. None of these columns is
                    ' null-checked, so all of them must be non-null whenever SalePrice is.
                    holdPrice = dt.Rows(dtRowCount).Item("SalePrice") + dt.Rows(dtRowCount).Item("ServiceCharge") + dt.Rows(dtRowCount).Item("ServiceChargeVAT") + dt.Rows(dtRowCount).Item("OtherIncome") + dt.Rows(dtRowCount).Item("OtherIncomeVAT") + dt.Rows(dtRowCount).Item("TransactionExcludeVAT") - dt.Rows(dtRowCount).Item("OtherAmountDiscount")
                End If

                ' Same fallback for the amount: the receipt total is used when the order has no
                ' TotalAmount.
                If IsDBNull(dt.Rows(dtRowCount).Item("TotalAmount")) = True Then
                    holdAmount = dt.Rows(dtRowCount).Item("ReceiptTotalAmount")
                Else
                    'ใช้ราคาเท่ากันเพื่อจะได้ไม่ต้อง Refresh
                    holdAmount = dt.Rows(dtRowCount).Item("TotalAmount")
                End If

                ' The deposit columns are read with no null check, so the query must always return
                ' values for them.
                depositAmount = dt.Rows(dtRowCount).Item("DepositSalePrice")   'Only received deposit that not paid order 
                depositPrice = dt.Rows(dtRowCount).Item("DepositPrice")   'Only received deposit that not paid order 

                ' Queries that are not for order API sales may not return OrderAPIStatus, so the
                ' column's presence is checked before it is read.
                If dt.Columns.Contains("OrderAPIStatus") = False Then
                    OrderAPIStatus = 0
                Else
                    If IsDBNull(dt.Rows(dtRowCount).Item("OrderAPIStatus")) = True Then
                        dt.Rows(dtRowCount).Item("OrderAPIStatus") = 0
                    End If
                    OrderAPIStatus = dt.Rows(dtRowCount).Item("OrderAPIStatus")
                End If


                'add data into list.
                holdList.Add(Data_HoldTransaction.NewHoldTransactionData(CInt(dt.Rows(dtRowCount).Item("TransactionID")), _
                                                                         CInt(dt.Rows(dtRowCount).Item("ComputerID")), _
                                                                         dt.Rows(dtRowCount).Item("TransactionName"), _
                                                                         dt.Rows(dtRowCount).Item("QueueName"), _
                                                                         dt.Rows(dtRowCount).Item("ReferenceNo"), _
                                                                         CInt(dt.Rows(dtRowCount).Item("NoCustomer")), _
                                                                         CInt(dt.Rows(dtRowCount).Item("MemberDiscountID")), _
                                                                         CInt(dt.Rows(dtRowCount).Item("TransactionStatusID")), _
                                                                         openTime, _
                                                                         reserveTime, _
                                                                         holdAmount, _
                                                                         holdPrice, _
                                                                         dt.Rows(dtRowCount).Item("ComputerName"), _
                                                                         isForTransactionFromDeposit, _
                                                                         depositAmount, _
                                                                         depositPrice, _
                                                                         CInt(dt.Rows(dtRowCount).Item("TransactionAdditionalType")), _
                                                                         OrderAPIStatus))

            Next

        Catch ex As Exception

            ' Any failure in either pass returns False, and holdList may then be left unassigned
            ' or partly filled.
            resultText = ex.ToString
            Return False

        End Try

        resultText = ""
        Return True

    End Function

#End Region

#Region "Create New Reference No and Split Bill"

#Region "Create New Reference No"

    '*** Manage Transaction Form ***
    Friend Function AutoCreateTransactionReferenceNo(ByVal clsVariable As ClassGlobalVariable, _
                                                     ByVal transID As Integer, _
                                                     ByVal transComID As Integer, _
                                                     ByRef resultReferenceNo As String, _
                                                     ByRef resultText As String) As Boolean
        ' Cleared first so that every False return leaves an empty reference number.
        resultReferenceNo = ""

        ' Two ways to make the number. For this company setting the number comes from the shop's
        ' daily fast-food queue counter; otherwise it is random.
        If clsUtilData.POSMainSystemCompany = MainSystemForCompany.SyteVik Then

            Dim refCheckStatus As Boolean
            Dim ref As String
            Dim qLoop As Integer

            refCheckStatus = False

            ref = ""

            qLoop = 0

            ' Loops until a candidate is free and stored, or gives up. qLoop is tested before each
            ' try, so a fifth try is never made: at most four queue numbers are drawn.
            While (refCheckStatus = False)

                If qLoop > 3 Then
                    Exit While
                End If

                ' The call both reads and advances the queue counter for this shop and date, so
                ' every try uses up a queue number even when the candidate is rejected.
                ref = CStr(POSDBSQLFront.POSManageTransaction.GetAndUpdateQueueNumberForFastFood(clsVariable.POSDBUtil, _
                                                                                                 clsVariable.POSConn, _
                                                                                                 clsUtilData.POSShopID, _
                                                                                                 FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                                                                 0, _
                                                                                                 1, _
                                                                                                 0, _
                                                                                                 False))
                ' Left-pads to at least four digits. For example, queue number 7 becomes "0007".
                ' Numbers of four or more digits are not changed.
                While Len(ref) < 4
                    ref = "0" + ref
                End While

                'Check During check out.
                refCheckStatus = CheckAndInsertTransactionReferenceNo(clsVariable, ref, transID, transComID, resultText)

                qLoop = qLoop + 1

            End While

            ' All tries collided. resultText already holds the last rejection message and
            ' resultReferenceNo stays empty.
            If refCheckStatus = False Then
                Return False
            End If

            resultReferenceNo = ref

        Else

            ' Seeds Rnd from the system timer, so different calls do not repeat the same series of
            ' numbers.
            Randomize()

            Dim intRunNo As Integer
            Dim strRunNo As String
            Dim qLoop As Integer

            ' Rnd returns a value from 0 up to but not including 1. Scaled by 10000 and rounded by
            ' CInt, it gives the run number, for example 0.0421 gives 421 and then "0421".
            intRunNo = CInt(Rnd() * 10000)
            strRunNo = CStr(intRunNo)

            While Len(strRunNo) < 4
                strRunNo = "0" + strRunNo
            End While

            qLoop = 0

            ' The first candidate is checked here, and each failure draws a new one. qLoop reaches
            ' 3 after the third failed check, so at most three candidates are checked before False
            ' is returned.
            While CheckAndInsertTransactionReferenceNo(clsVariable, strRunNo, transID, transComID, resultText) = False

                intRunNo = CInt(Rnd() * 10000)
                strRunNo = CStr(intRunNo)

                While Len(strRunNo) < 4
                    strRunNo = "0" + strRunNo
                End While

                qLoop = qLoop + 1

                If qLoop = 3 Then
                    Return False
                End If

            End While

            ' The While condition has already stored this number on the transaction. This only
            ' passes it back to the caller.
            resultReferenceNo = strRunNo

        End If


        Return True

    End Function

    '*** Manage Transaction Form ***
    Friend Function CheckAndInsertTransactionReferenceNo(ByVal clsVariable As ClassGlobalVariable, _
                                                         ByVal referenceNo As String, _
                                                         ByVal transID As Integer, _
                                                         ByVal transComID As Integer, _
                                                         ByRef resultText As String) As Boolean
        ' The check is limited to the current shop and business date, so the same number can be
        ' reused on another day or in another shop.
        Dim isRefExist As Boolean

        isRefExist = POSTransactionSQL.IsTransactionReferenceNoExist(clsVariable.POSDBUtil, _
                                                                     clsVariable.POSConn, _
                                                                     FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                                     clsUtilData.POSShopID, _
                                                                     referenceNo)

        ' An existing number is refused without changing anything, so the caller can try another
        ' candidate.
        If isRefExist = True Then

            resultText = "Reference already exist."
            Return False

        Else

            ' Stores the number on the transaction identified by transID and transComID. This runs
            ' as a separate statement after the existence check.
            POSTransactionSQL.UpdateTransactionReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, referenceNo)

            resultText = ""
            Return True

        End If

    End Function

#End Region

#Region "Cash In Out"

    ''' <summary>
    ''' Asks for permission for the chosen function, then opens the cash in, cash out or shop
    ''' expense screen under the authorized staff ID. A refused permission is not treated as an
    ''' error.
    ''' </summary>
    Friend Function ManageCashInOutAndShopExpense(ByVal clsVariable As ClassGlobalVariable, _
                                                  ByVal isCashOut As Boolean, _
                                                  ByVal isShopExpense As Boolean, _
                                                  ByRef resultText As String) As Boolean

        Dim clsAuthorize As New Data_POSAuthorize
        Dim errorMessage As String

        ' Shop expense takes priority: when isShopExpense is True, isCashOut is ignored and the
        ' POS_ShopExpense permission is checked.
        If isShopExpense = True Then
            ' The text is looked up by language group and ID. The Thai string is only the fallback
            ' used when no translation is found, and the same message is passed in both message
            ' slots of the permission call.
            errorMessage = POSLanguageFunction.GetLanguageText(1, 113, "ไม่สามารถเรียกระบบ Expense ได้เนื่องจากไม่มีสิทธิ์ใช้")
            clsAuthorize = StaffAutorizeThisFunction(clsVariable.POSDBUtil, _
                                                        clsVariable.POSConn, _
                                                        clsUtilData.POSStaffData.iStaffID, _
                                                        "POS_ShopExpense", _
                                                        errorMessage, _
                                                        errorMessage, _
                                                        False, _
                                                        False, _
                                                        False, _
                                                        -1)
        Else
            ' Cash in and cash out share the POS_CashInOut permission and differ only in the
            ' message shown when it is refused.
            If isCashOut = False Then
                errorMessage = POSLanguageFunction.GetLanguageText(1, 23, "ไม่สามารถเรียกระบบ Cash In ได้เนื่องจากไม่มีสิทธิ์ใช้")
            Else
                errorMessage = POSLanguageFunction.GetLanguageText(1, 24, "ไม่สามารถเรียกระบบ Cash Out ได้เนื่องจากไม่มีสิทธิ์ใช้")
            End If
            clsAuthorize = StaffAutorizeThisFunction(clsVariable.POSDBUtil, _
                                                        clsVariable.POSConn, _
                                                        clsUtilData.POSStaffData.iStaffID, _
                                                        "POS_CashInOut", _
                                                        errorMessage, _
                                                        errorMessage, _
                                                        False, _
                                                        False, _
                                                        False, _
                                                        -1)
        End If

        ' AuthorizeStaffID of -1 means no one authorized the function. The method then returns
        ' True with an empty resultText and opens nothing, so callers cannot tell a refusal from a
        ' completed action by the return value.
        If clsAuthorize.AuthorizeStaffID = -1 Then
            resultText = ""
            Return True
        Else
            Try
                ' The screen runs under the staff member who gave the authorization, who may not
                ' be the logged-in staff.
                Dim cls As New POSCashInOutModule.POSCashInOutModule(clsVariable.POSDBUtil, clsVariable.POSConn, clsAuthorize.AuthorizeStaffID)
                If isShopExpense = True Then
                    cls.ManageExpenseTransaction()
                Else
                    If isCashOut = True Then
                        cls.ManageCashOutTransaction()
                    Else
                        cls.ManageCashInTransaction()
                    End If
                End If

            Catch ex As Exception
                resultText = ex.ToString
                Return False
            End Try
        End If

        resultText = ""
        Return True

    End Function

#End Region

#End Region

#Region "Search Product In Current Order"

    ''' <summary>
    ''' Finds held or open orders for the current shop and date whose detail lines contain products
    ''' matching a code or name, and returns one result entry per matching order line.
    ''' </summary>
    Friend Function SearchCurrentOrderDetailByProductCode(ByVal clsVariable As ClassGlobalVariable, _
                                                          ByVal searchCode As String, _
                                                          ByRef searchResult As List(Of Data_SearchProductInOrderResult), _
                                                          ByRef resultText As String) As Boolean

        ' An empty search is refused with a translated message. searchResult is not assigned on
        ' this path.
        If searchCode = "" Then
            resultText = POSLanguageFunction.GetLanguageText(1, 38, "กรุณาใส่ชื่อสินค้าที่ต้องการค้นหาก่อน")
            Return False
        End If

        searchResult = New List(Of Data_SearchProductInOrderResult)

        Dim strDate As String = FormatDateForMySQL(clsUtilData.POSCurrentDate)
        ' Program property 54 supplies both a text setting passed to the product search and a
        ' numeric flag. A value of 1 turns on partial matching.
        Dim searchText As String = ProgramPropertyFunction.GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 54, "")

        Dim searchByPartitial As Boolean
        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 54, 0) = 1 Then
            searchByPartitial = True
        Else
            searchByPartitial = False
        End If

        Dim dt As DataTable
        ' First lookup: find the catalogue products that match the code or name. Their IDs are
        ' then used to search the order details.
        dt = POSDBSQLFront.POSProductSQL.SearchProductByCodeAndName(clsVariable.POSDBUtil, _
                                                                    clsVariable.POSConn, _
                                                                    searchCode, _
                                                                    clsUtilData.POSShopID, _
                                                                    strDate, _
                                                                    False, _
                                                                    1, _
                                                                    "", _
                                                                    searchText, _
                                                                    searchByPartitial)

        ' The variable is reused to build the comma-separated product ID list once the setting
        ' text has been used.
        searchText = ""

        For dtCnt As Integer = 0 To dt.Rows.Count - 1
            ' Each ID is followed by ", ". For example, IDs 12, 15 and 40 give "12, 15, 40, ".
            searchText &= dt.Rows(dtCnt).Item("ProductID") & ", "
        Next

        If searchText <> "" Then
            ' Trims the trailing ", ". The example becomes "12, 15, 40". When no product matched,
            ' the list stays empty and is passed on like that.
            searchText = Mid(searchText, 1, Len(searchText) - 2)
        End If

        ' Second lookup: order lines in the current shop and date for those product IDs, with the
        ' raw search code also passed in.
        dt = POSTransactionSQL.SearchProductInOrderDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, searchText, searchCode, clsUtilData.POSShopID, strDate)

        ' No matching order lines gives True and an empty list.
        If dt.Rows.Count = 0 Then
            Return True
        End If

        Dim openTime As Date

        ' Null text columns become empty strings so the result constructor gets String values for
        ' table, transaction, queue, staff and computer names.
        For dtCnt As Integer = 0 To dt.Rows.Count - 1

            If IsDBNull(dt.Rows(dtCnt).Item("TableName")) = True Then
                dt.Rows(dtCnt).Item("TableName") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("TransactionName")) = True Then
                dt.Rows(dtCnt).Item("TransactionName") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("QueueName")) = True Then
                dt.Rows(dtCnt).Item("QueueName") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("StaffCode")) = True Then
                dt.Rows(dtCnt).Item("StaffCode") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("StaffFirstName")) = True Then
                dt.Rows(dtCnt).Item("StaffFirstName") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("StaffLastName")) = True Then
                dt.Rows(dtCnt).Item("StaffLastName") = ""
            End If

            If IsDBNull(dt.Rows(dtCnt).Item("ComputerName")) = True Then
                dt.Rows(dtCnt).Item("ComputerName") = ""
            End If

            ' SubmitOrderDateTime is the time shown for the line. A null gives Nothing, which is
            ' Date.MinValue.
            If IsDBNull(dt.Rows(dtCnt).Item("SubmitOrderDateTime")) = False Then
                openTime = dt.Rows(dtCnt).Item("SubmitOrderDateTime")
            Else
                openTime = Nothing
            End If

            ' ProductName, Amount and Price are passed without null checks, so the query must
            ' return values for them on every row.
            searchResult.Add(Data_SearchProductInOrderResult.NewSearchProductResult(CInt(dt.Rows(dtCnt).Item("TransactionID")), _
                                                                                    CInt(dt.Rows(dtCnt).Item("ComputerID")), _
                                                                                    CInt(dt.Rows(dtCnt).Item("OrderDetailID")), _
                                                                                    dt.Rows(dtCnt).Item("TransactionName"), _
                                                                                    CInt(dt.Rows(dtCnt).Item("SaleMode")), _
                                                                                    dt.Rows(dtCnt).Item("QueueName"), _
                                                                                    CInt(dt.Rows(dtCnt).Item("ProductID")), _
                                                                                    dt.Rows(dtCnt).Item("ProductName"), _
                                                                                    dt.Rows(dtCnt).Item("Amount"), _
                                                                                    dt.Rows(dtCnt).Item("Price"), _
                                                                                    openTime, _
                                                                                    CInt(dt.Rows(dtCnt).Item("OrderStatusID")), _
                                                                                    CInt(dt.Rows(dtCnt).Item("NoPrintBill")), _
                                                                                    CInt(dt.Rows(dtCnt).Item("OrderStaffID")), _
                                                                                    dt.Rows(dtCnt).Item("StaffCode"), _
                                                                                    dt.Rows(dtCnt).Item("StaffFirstName"), _
                                                                                    dt.Rows(dtCnt).Item("StaffLastName"), _
                                                                                    CInt(dt.Rows(dtCnt).Item("OrderComputerID")), _
                                                                                    dt.Rows(dtCnt).Item("ComputerName"), _
                                                                                    CInt(dt.Rows(dtCnt).Item("TableID")), _
                                                                                    dt.Rows(dtCnt).Item("TableName")))

        Next

        ' Cleared on success so that the message from an earlier empty-search call is not shown
        ' again.
        resultText = ""
        Return True

    End Function

#End Region

#End Region

End Module
