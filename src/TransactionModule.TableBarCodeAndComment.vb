' Resolves a scanned table barcode into its table, open transaction and the order lines tied to
' that barcode, counting unprocessed amounts against a per-table or shop-wide limit. The same
' module also rebuilds electronic journals from receipts at end of day, auto-sends orders after a
' hold, and picks which comment departments a product may use. The comment-type value from
' GetCommentProductType decides how InsertAvailaleCommentDeptForProduct filters departments. Every
' routine reads settings from clsUtilData.POSProgramPropertyList and reaches the database through
' the connection and helper held in ClassGlobalVariable.
Imports MySql.Data.MySqlClient

Imports POSMySQL
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSDBSQLFront
Imports pRoMiSeIDAndCode
Imports pRoMiSeProgramProperty
Imports FrontCenterObjectLib

Partial Module TransactionModule

    ''' <summary>
    ''' Returns True only when the barcode maps to a table, that table has a current transaction,
    ''' and its order list loads. resultID tells failures apart: 2 means no barcode mapping, 1 means
    ''' no transaction, and it stays 0 when the order list load fails. The ByRef detail object is
    ''' recreated on every call, so a caller sees partly filled fields on failure, such as iTableID
    ''' of -1 when no mapping exists.
    ''' </summary>
    Friend Function GetTransactionOrderAndProcessDetailFromTableBarCode(ByVal clsVariable As ClassGlobalVariable, ByVal tableBarCode As String, ByRef tableBarCodeAndOrderDetail As Data_TableBarCodeAndTransactionOrderDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean

        resultID = 0

        tableBarCodeAndOrderDetail = New Data_TableBarCodeAndTransactionOrderDetail()
        tableBarCodeAndOrderDetail.iTableBarCodeID = 0
        tableBarCodeAndOrderDetail.szTableBarCode = tableBarCode

        ' Only the first returned row is used if the barcode query returns several.
        Dim tableBarCodeData As DataTable = POSTransactionSQL.GetTableBarCodeMapping(clsVariable.POSDBUtil, clsVariable.POSConn, tableBarCode, clsUtilData.POSShopID)
        If tableBarCodeData.Rows.Count = 0 Then
            'Table is not attach yet.
            tableBarCodeAndOrderDetail.iTableID = -1
            resultID = 2
            resultText = "Table is not found for this barcode."
            Return False
        End If
        ' A null name is replaced inside the DataTable itself so that the CStr conversion below
        ' does not throw.
        If IsDBNull(tableBarCodeData.Rows(0).Item("TableName")) = True Then
            tableBarCodeData.Rows(0).Item("TableName") = ""
        End If
        tableBarCodeAndOrderDetail.szTableName = CStr(tableBarCodeData.Rows(0).Item("TableName"))
        tableBarCodeAndOrderDetail.iTableID = CInt(tableBarCodeData.Rows(0).Item("TableID"))
        tableBarCodeAndOrderDetail.iTableBarCodeID = CInt(tableBarCodeData.Rows(0).Item("TableBarCodeID"))

        ' Per-table limit. A non-zero shop-wide value read further down replaces it.
        tableBarCodeAndOrderDetail.iMaximumNoOfProcessOrder = CInt(tableBarCodeData.Rows(0).Item("MaximumNoOfOrderInProcess"))

        ' Builds the text "1, 2" as a status list for the query, so only a transaction in one of
        ' those two process statuses counts as current for the table.
        Dim processStatusIDList As String = CStr(1) & ", " & CStr(2)
        Dim currentTransactionData As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, tableBarCodeAndOrderDetail.iTableID, processStatusIDList, clsUtilData.POSShopID)
        If currentTransactionData.Rows.Count = 0 Then
            tableBarCodeAndOrderDetail.iTransactionID = -1
            tableBarCodeAndOrderDetail.iComputerID = -1
            resultID = 1
            resultText = "Transaction Not Found For This Table."
            Return False
        End If
        tableBarCodeAndOrderDetail.iTransactionID = CInt(currentTransactionData.Rows(0).Item("TransactionID"))
        tableBarCodeAndOrderDetail.iComputerID = CInt(currentTransactionData.Rows(0).Item("ComputerID"))

        ' Rows(0) is read without a row-count check, so the detail query must return a row for the
        ' transaction found above.
        currentTransactionData = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, tableBarCodeAndOrderDetail.iTransactionID, tableBarCodeAndOrderDetail.iComputerID, True)
        If IsDBNull(currentTransactionData.Rows(0).Item("TransactionName")) = True Then
            currentTransactionData.Rows(0).Item("TransactionName") = ""
        End If
        tableBarCodeAndOrderDetail.szTransacionName = CStr(currentTransactionData.Rows(0).Item("TransactionName"))
        tableBarCodeAndOrderDetail.dSaleDate = CDate(currentTransactionData.Rows(0).Item("SaleDate"))

        Dim bSuccess As Boolean

        ' Fills OrderAndProcessList in place. On failure the function returns with resultID still
        ' 0 and resultText left unchanged.
        bSuccess = clsVariable.clsManageOrder.GetTransactionOrderAndProcessList(tableBarCodeAndOrderDetail.iTransactionID, tableBarCodeAndOrderDetail.iComputerID, True, 0, False, tableBarCodeAndOrderDetail.OrderAndProcessList)
        If bSuccess = False Then
            'Cannot Get data from database.
            Return False
        End If

        ' A non-zero shop value wins over the table value: a table limit of 5 with a shop value of
        ' 0 stays 5, while a shop value of 3 gives 3. The counting type defaults to 0 when no shop
        ' row exists.
        Dim MaximumNoOfOrderInProcessData As DataTable = POSTransactionSQL.GetTableBarCodeShopProperty(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
        tableBarCodeAndOrderDetail.iMaximumNoProcessOrderType = 0
        If MaximumNoOfOrderInProcessData.Rows.Count > 0 Then
            If MaximumNoOfOrderInProcessData.Rows(0).Item("MaximumNoOfOrderInProcess") <> 0 Then
                tableBarCodeAndOrderDetail.iMaximumNoOfProcessOrder = MaximumNoOfOrderInProcessData.Rows(0).Item("MaximumNoOfOrderInProcess")
            End If

            ' The column check lets this run against data without a type column. The type then
            ' stays 0, which counts every product under one shared total.
            If MaximumNoOfOrderInProcessData.Columns.Contains("MaximumNoOfOrderType") = True Then
                tableBarCodeAndOrderDetail.iMaximumNoProcessOrderType = MaximumNoOfOrderInProcessData.Rows(0).Item("MaximumNoOfOrderType")
            End If
        End If
        Dim j As Integer
        Dim tmpOrderAndProcess As Data_OrderAndProcessDetail
        ' The upper bound is fixed when the loop starts, but entries are removed inside it. After
        ' a removal j is stepped back so the entry shifted into slot j is examined next. Example:
        ' with 3 entries where the first is removed, the list shrinks to 2, so j can reach 2 ==
        ' Count and the guard below exits.
        For j = 0 To tableBarCodeAndOrderDetail.OrderAndProcessList.Count - 1
            If j = tableBarCodeAndOrderDetail.OrderAndProcessList.Count Then
                Exit For
            End If
            tmpOrderAndProcess = tableBarCodeAndOrderDetail.OrderAndProcessList.Item(j)
            ' An order belongs to this barcode when its iSeatID holds the barcode's ID. Every
            ' other order is dropped from the returned list.
            If tmpOrderAndProcess.iSeatID = tableBarCodeAndOrderDetail.iTableBarCodeID Then
                Dim processStatus As Integer
                processStatus = tmpOrderAndProcess.iProcessStatus
                ' Only orders whose process status is 0 are added to the count against the
                ' maximum.
                If processStatus = 0 Then
                    Select Case tableBarCodeAndOrderDetail.iMaximumNoProcessOrderType
                        Case 1  'Cal order counting from each product per table.
                            ' Each product is keyed by its own ID, so each product has its own
                            ' counter against the limit.
                            Data_NoProcessForProduct.UpdateNoProcessForProductInList(tableBarCodeAndOrderDetail.NumberProcessForOrderList, tmpOrderAndProcess.iProductID, tmpOrderAndProcess.fAmount, tableBarCodeAndOrderDetail.iMaximumNoOfProcessOrder)
                        Case Else   'Cal order counting from total order per table.
                            ' Key 0 puts every product's amount into one shared counter for the
                            ' table.
                            Data_NoProcessForProduct.UpdateNoProcessForProductInList(tableBarCodeAndOrderDetail.NumberProcessForOrderList, 0, tmpOrderAndProcess.fAmount, tableBarCodeAndOrderDetail.iMaximumNoOfProcessOrder)
                    End Select
                End If
            Else   'This order is not attach to current barcode.
                tableBarCodeAndOrderDetail.OrderAndProcessList.RemoveAt(j)
                j = j - 1
            End If
        Next

        resultText = ""

        Return True
    End Function

    ''' <summary>
    ''' Runs only when the text setting parses as the number 1. Journals are rebuilt only when the
    ''' second setting is also 1. Otherwise the first loop still walks the rows but rebuilds
    ''' nothing, and the second pass is skipped.
    ''' </summary>
    Friend Sub MyKitchen_SetHistoryOfPrintBillDetailForReceiptWhenEndDay(ByVal clsVariable As ClassGlobalVariable, ByVal sessionDate As Date)
        Dim bRecreateEJournal As Boolean = False
        Dim bIsUseExportDataForRecreateEJournal As Boolean

        ' An empty or non-numeric text value leaves the flag False, and the sub exits.
        Dim configValue As String = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, POSTypeProgramProperty.Recreate_EJournal_When_End_Day_By_FBR_Open_Or_Not, "")
        If IsNumeric(configValue) = True Then
            If CInt(configValue) = 1 Then
                bRecreateEJournal = True
            End If
        End If
        If bRecreateEJournal = False Then
            Exit Sub    'Don't recreate EJournal
        End If

        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, POSTypeProgramProperty.Check_And_Create_EJournal_From_Receipt_When_End_Day, 0) = 1 Then
            bIsUseExportDataForRecreateEJournal = True
        Else
            bIsUseExportDataForRecreateEJournal = False
        End If

        ' Lists the transactions for the session date that have no receipt-print history. The date
        ' is formatted for MySQL before being passed in.
        Dim transactionListData As DataTable = POSTransactionSQL.ListTransactionNotPrintReceiptHistory(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate))
        Dim row As Integer
        Dim realBillPrintDate As Date
        Dim receiptHeader As String
        For row = 0 To transactionListData.Rows.Count - 1
            realBillPrintDate = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            If bIsUseExportDataForRecreateEJournal = True Then

                ' A null header is replaced in the row so that CStr passes an empty string to the
                ' header builder.
                If IsDBNull(transactionListData.Rows(row).Item("DocumentTypeHeader")) = True Then
                    transactionListData.Rows(row).Item("DocumentTypeHeader") = ""
                End If

                ' The receipt header combines the document-type prefix, receipt year, month and
                ' receipt ID of the row.
                receiptHeader = pRoMiSeUtil.pRoMiSeUtil.GetReceiptHeader(CStr(transactionListData.Rows(row).Item("DocumentTypeHeader")), transactionListData.Rows(row).Item("ReceiptYear"), transactionListData.Rows(row).Item("ReceiptMonth"), transactionListData.Rows(row).Item("ReceiptID"))
                clsVariable.clsPrintReceipt.ReCreateEJournalFromReceipt(CInt(transactionListData.Rows(row).Item("TransactionID")), CInt(transactionListData.Rows(row).Item("ComputerID")), receiptHeader, CInt(transactionListData.Rows(row).Item("SaleMode")), 1, clsUtilData.POSPrintProductNameLangIDInReceipt)

            End If

        Next

        ' A second pass over the same session date rebuilds journals for transactions the query
        ' reports as missing one, using the same header-building steps as the first pass.
        If bIsUseExportDataForRecreateEJournal = True Then
            transactionListData = POSTransactionSQL.ListTransactionWithMissingEJournal(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(sessionDate))
            For row = 0 To transactionListData.Rows.Count - 1
                realBillPrintDate = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
                If IsDBNull(transactionListData.Rows(row).Item("DocumentTypeHeader")) = True Then
                    transactionListData.Rows(row).Item("DocumentTypeHeader") = ""
                End If
                receiptHeader = pRoMiSeUtil.pRoMiSeUtil.GetReceiptHeader(CStr(transactionListData.Rows(row).Item("DocumentTypeHeader")), transactionListData.Rows(row).Item("ReceiptYear"), transactionListData.Rows(row).Item("ReceiptMonth"), transactionListData.Rows(row).Item("ReceiptID"))
                clsVariable.clsPrintReceipt.ReCreateEJournalFromReceipt(CInt(transactionListData.Rows(row).Item("TransactionID")), CInt(transactionListData.Rows(row).Item("ComputerID")), receiptHeader, CInt(transactionListData.Rows(row).Item("SaleMode")), 1, clsUtilData.POSPrintProductNameLangIDInReceipt)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sends and prints the held transaction's orders only when the setting equals the YES option
    ''' code. Any error text is collected locally and not returned.
    ''' </summary>
    Friend Sub ProcessAfterHoldTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        Dim errorText As String = ""

        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, POSTypeProgramProperty.Auto_Send_Order_When_Hold_Transaction, 0) = POSTypeAutoSendOrderWhenHoldTransaction.OptionCode.YES Then
            'Auto Send order
            Call SubmitAndPrintOrder(clsVariable, True, transDetail, errorText)
        End If

    End Sub
    ''' <summary>
    ''' Get Comment Product Type Using to show in Product Setup Form. (0,1,2 Mapping with POSTypeCommentType Enum)
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetCommentProductType(ByVal clsVariable As ClassGlobalVariable) As Integer
        ' Mapping: a stored 0 or 2 is returned unchanged. A stored 1 is refined by the same
        ' property's text value: text "1" gives 2, and any other text, including non-numeric text
        ' treated as "0", gives 1. Any other number collapses to 0.
        Dim resultValue As Integer = GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, POSTypeProgramProperty.Comment_Product_Type, 0)

        Dim configValue As String
        Select Case resultValue
            Case 0, 2
                'Do nothing

            Case 1
                configValue = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, POSTypeProgramProperty.Comment_Product_Type, "")
                If IsNumeric(configValue) = False Then
                    configValue = "0"
                End If
                If CInt(configValue) = 1 Then
                    resultValue = 2
                Else
                    resultValue = 1
                End If

            Case Else
                resultValue = 0
        End Select

        Return resultValue
    End Function

    ''' <summary>
    ''' Builds new copies of the comment departments this product may use, by comment type. Type 1
    ''' keeps only departments found in the availability query and returns an empty list when none
    ''' are found. Type 2 runs the same query but keeps every department when the query is empty.
    ''' Any other type keeps every department. Any exception returns False with the exception text.
    ''' </summary>
    Friend Function InsertAvailaleCommentDeptForProduct(ByVal clsVariable As ClassGlobalVariable, ByVal allCommentDeptList As List(Of clsProductDeptInfo), ByVal forProductID As Integer, ByVal forProductCode As String, ByRef resultCommentDeptList As List(Of clsProductDeptInfo), ByRef resultText As String) As Boolean
        Try
            resultCommentDeptList = New List(Of clsProductDeptInfo)

            Dim commentType As Integer = GetCommentProductType(clsVariable)
            Dim validateData As Boolean
            Dim availableDeptData As DataTable
            Dim isHaveToAdd As Boolean
            Dim tmpProductDeptInfo As clsProductDeptInfo

            ' The availability query is dated with the POS current date, not the machine clock.
            Dim curDateNow As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)
            Select Case commentType
                Case 1
                    availableDeptData = POSTransactionSQL.GetAvailableCommentDeptForFixComment(clsVariable.POSDBUtil, clsVariable.POSConn, curDateNow, forProductCode)
                    If availableDeptData.Rows.Count = 0 Then
                        'No Any comment
                        resultText = ""
                        Return True
                    End If

                Case 2
                    availableDeptData = POSTransactionSQL.GetAvailableCommentDeptForFixComment(clsVariable.POSDBUtil, clsVariable.POSConn, curDateNow, forProductCode)

                Case Else
                    ' An empty table makes the loop below add every department from the input
                    ' list.
                    availableDeptData = New DataTable()

            End Select

            For Each tmpProductDeptInfo In allCommentDeptList

                If availableDeptData.Rows.Count = 0 Then
                    isHaveToAdd = True
                Else
                    Dim tmpAvailableRow() As DataRow
                    ' The filter is built by joining the integer department ID into the expression
                    ' text, e.g. "ProductDeptID = 12".
                    tmpAvailableRow = availableDeptData.Select("ProductDeptID = " & tmpProductDeptInfo.iPDeptID)

                    If tmpAvailableRow.Length = 0 Then
                        isHaveToAdd = False
                    Else
                        isHaveToAdd = True
                    End If
                End If
                If isHaveToAdd = True Then
                    ' A new object is created with four copied fields, so the result list does not
                    ' share instances with allCommentDeptList.
                    Dim addProductDeptInfo As New clsProductDeptInfo()
                    addProductDeptInfo.iPGroupID = tmpProductDeptInfo.iPGroupID
                    addProductDeptInfo.iPDeptID = tmpProductDeptInfo.iPDeptID
                    addProductDeptInfo.szPDeptCode = tmpProductDeptInfo.szPDeptCode
                    addProductDeptInfo.szPDeptName = tmpProductDeptInfo.szPDeptName

                    resultCommentDeptList.Add(addProductDeptInfo)
                End If
            Next

        Catch ex As Exception
            resultText = ex.ToString()
            Return False
        End Try

        resultText = ""
        Return True
    End Function

End Module

''' <summary>
''' Source of a bill print. Each member has an explicit integer value.
''' </summary>
Friend Enum PrintBillFrom
    Front = 0           'Print From Front Position
    WebService = 1      'Print From Void From MyKitchen
    PrintManager = 2    'Print From Print Manager
End Enum
