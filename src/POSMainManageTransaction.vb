' Acts as a facade over a POS transaction: each public method hands the work to TransactionModule,
' ManageTransactionForWebServiceModule, ManageTableModule or the order manager held in
' clsVariable. Most order-changing methods first ask TransactionModule.CanUseThisFunction whether
' the operation is allowed on the current transaction. The Data_TransactionDetail passed ByRef is
' the state carried between calls and updated by the lower modules, and resultText is the message
' returned to the caller. The product-adding overloads fill in default seat, order group and sale
' mode, then funnel into one overload per input kind that reads the product row and calls
' AddNewProductProcess. SelectTableToAccess records this computer as the table's current accessor,
' and LeaveTableAfterAccess clears that record or closes the table after payment.
Imports System.Data.SqlClient
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports FrontCenterObjectLib
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSTypeClass
Partial Public Class POSMainManageTransaction

    ''' <summary>
    ''' Context shared by every method: database helper, connection, web-service flag and the order
    ''' manager (clsManageOrder). The constructors create it, and it is never replaced afterwards.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Builds the shared context from the caller's database helper and open MySQL connection. The
    ''' isFromWebService flag is stored there for the lower modules to read.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
        clsVariable = New ClassGlobalVariable(dbUtil, conn, isFromWebService)
    End Sub
    ''' <summary>
    ''' Desktop constructor: chains to the main constructor with isFromWebService = False.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        Me.New(dbUtil, conn, False)
    End Sub
#Region "Refresh Transaction"
    ''' <summary>
    ''' Refresh รายการอาหารของ โดยจะทำการlock เพื่อให้หลายเทอมินอลสามารถทำงานพร้อมกันโดยข้อมูลไม่ถูกทับ
    ''' </summary>
    ''' <param name="tableID"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultText"></param>
    ''' <returns>[True] : Refresh รายการอาหารได้สำเร็จ</returns>
    ''' <remarks></remarks>
    Public Function RefreshTransactionDetail(ByVal tableID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                             ByRef resultText As String) As Boolean
        ' Refresh by table: passes a fixed 0 in the same argument position as the transaction-ID
        ' overload below, so both refreshes use the same setting.
        Return TransactionModule.RefreshTransactionDetail(clsVariable, tableID, transDetail, 0, resultText)
    End Function
    ''' <summary>
    ''' Refresh Transaction Detail
    ''' </summary>
    ''' <param name="transID"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultText"></param>
    ''' <returns>[true] : success refresh transaction detail</returns>
    Public Function RefreshTransactionDetail(ByVal transID As Integer, ByVal transComID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                             ByRef resultText As String) As Boolean
        ' Same refresh, but the transaction is identified by its ID plus the computer ID that
        ' created it, not by table.
        Return TransactionModule.RefreshTransactionDetail(clsVariable, transID, transComID, transDetail, 0, resultText)
    End Function
#End Region

#Region "WebService"
    Public Function WebService_GetTableBarCodeAndTransactionOrderDetail(ByVal tableBarCode As String, _
                                                                         ByRef tableBarCodeOrderAndProcessDetail As POSTypeClass.Data_TableBarCodeAndTransactionOrderDetail, _
                                                                         ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Loads the orders and processing detail linked to a table barcode; failure is reported
        ' through resultID and resultText.
        Return TransactionModule.GetTransactionOrderAndProcessDetailFromTableBarCode(clsVariable, tableBarCode, tableBarCodeOrderAndProcessDetail, resultID, resultText)
    End Function
    Public Function WebService_GetCurrentNoOfProcessOrderFromTableBarCodeID(ByVal transID As Integer, ByVal transComID As Integer, ByVal tableBarCodeID As Integer) As Integer
        ' Returns the count directly with no message channel; the trailing True is fixed for every
        ' web-service caller.
        Return clsVariable.clsManageOrder.GetCurrentNoProcessOrderForTableBarCodeID(transID, transComID, tableBarCodeID, True)
    End Function
    ''' <summary>
    ''' Refresh Transaction Detail สำหรับ Webservice ที่จะต้องใช้เวลานาน ในการ Calcute Discount ต่าง เพื่อให้ Lock เหมือนปกติของ Refresh Transaction
    ''' </summary>
    ''' <param name="tableID"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultID"></param>
    ''' <param name="resultText"></param>
    ''' <returns>
    ''' <para>[ True ] : ทำกับการ Refresh  สำเร็จ</para>
    ''' <para>[ False ] : ทำการ Refresh ไม่สำเร็จ (อาจเกิดจาก resultID)</para>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function WebService_RefreshTransactionDetail(ByVal tableID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                             ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Passes False as the flag that separates a plain refresh from a discount calculation;
        ' WebService_CalculateTransactionCurrentDiscount calls this same function with True.
        Return ManageTransactionForWebServiceModule.WebService_RefreshTransactionDetail(clsVariable, tableID, False, transDetail, tableInfo, resultID, resultText)
    End Function
    ''' <summary>
    ''' Refresh Transaction Detail สำหรับ Webservice ที่จะต้องใช้เวลานาน ในการ Calcute Discount ต่าง เพื่อให้ Lock เหมือนปกติของ Refresh Transaction
    ''' </summary>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultID"></param>
    ''' <param name="resultText"></param>
    ''' <returns>
    ''' <para>[ True ] : ทำกับการ Refresh  สำเร็จ</para>
    ''' <para>[ False ] : ทำการ Refresh ไม่สำเร็จ (อาจเกิดจาก resultID)</para>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function WebService_RefreshTransactionDetail(ByVal transID As Integer, ByVal transComID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                        ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Transaction-ID form of the refresh above, again with the flag set to False.
        Return ManageTransactionForWebServiceModule.WebService_RefreshTransactionDetail(clsVariable, transID, transComID, False, transDetail, tableInfo, resultID, resultText)
    End Function
    Public Function WebService_CalculateTransactionCurrentDiscount(ByVal transID As Integer, ByVal transComID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                       ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Discount calculation is the web-service refresh with the flag set to True, so any change
        ' to WebService_RefreshTransactionDetail also changes this method.
        Return ManageTransactionForWebServiceModule.WebService_RefreshTransactionDetail(clsVariable, transID, transComID, True, transDetail, tableInfo, resultID, resultText)
    End Function
    Public Function WebService_CalculateTransactionCurrentDiscount(ByVal tableID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                       ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Table-ID form of the discount calculation; like the line above, it differs from the
        ' plain refresh only in the True flag.
        Return ManageTransactionForWebServiceModule.WebService_RefreshTransactionDetail(clsVariable, tableID, True, transDetail, tableInfo, resultID, resultText)
    End Function
    Public Function WebService_AppliedPromotionToTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal promotionID() As Integer, ByVal referenceNo() As String, ByVal isClearPromotionAfterApplied As Boolean, ByRef transDetail As POSTypeClass.Data_TransactionDetail, _
                                                       ByRef tableInfo As POSTypeClass.Data_TableDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Applies the given promotion IDs and reference numbers through the mobile-POS path.
        ' transDetail and tableInfo come back refreshed, and failures are reported through
        ' resultID and resultText.
        Return ManageTransactionForWebServiceModule.AppliedPromotionToTransactionForMobileMPOS(clsVariable, transID, transComID, promotionID, referenceNo, isClearPromotionAfterApplied, transDetail, tableInfo, resultID, resultText)
    End Function
    Public Function WebService_GetDiscountButtonList(ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                     ByRef discountButtonList As List(Of POSTypeClass.Data_DiscountButtonForMobilePOS), ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Fills discountButtonList, which is ByRef, with the discount buttons available to this
        ' transaction and computer.
        Return ManageTransactionForWebServiceModule.GetDiscountButtonListForMobileMPOS(clsVariable, transactionID, computerID, discountButtonList, resultID, resultText)
    End Function
#End Region

#Region "Manage Order For Webservice"
    ''' <summary>
    ''' เพิ่ม comment 1 บรรทัดของรายการอาหารจากป้อนภายใน ของมือถือ
    ''' <para>ใช้สำหรับ Webservice</para>
    ''' </summary>
    ''' <param name="orderID"></param>
    ''' <param name="addCommentList"></param>
    ''' <param name="commentText"></param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <para>[Create 10/07/2013]</para>
    ''' </remarks>
    Public Function AddCommentToOrder(ByVal orderID As Integer, ByVal addCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByVal commentText As String, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' errorID receives the check result code but is not passed back; only the Boolean and
        ' resultText reach the caller.
        Dim errorID As Integer
        ' The permission check comes first, so a transaction that may not be edited is rejected
        ' before the order list is searched.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.AddComment, errorID, resultText) = False Then Return False
        ' An empty order list returns False without setting resultText, so the caller keeps
        ' whatever text was already there.
        If transDetail.OrderList.Count = 0 Then Return False

        ' orderDetail is overwritten by each list entry during the search. If nothing matches it
        ' holds the last entry, which is why the separate isFoundOrder flag decides the outcome.
        Dim orderDetail As New POSTypeClass.Data_OrderDetail
        Dim isFoundOrder As Boolean = False
        Dim index As Integer
        ' Linear search on iOrderID; the first matching entry wins.
        For index = 0 To transDetail.OrderList.Count - 1
            orderDetail = transDetail.OrderList(index)
            If orderDetail.iOrderID = orderID Then
                isFoundOrder = True
                Exit For
            End If
        Next
        If Not isFoundOrder Then
            resultText = POSLanguageFunction.GetLanguageText(1, 1, "ไม่พบรายการที่ต้องการเพิ่ม comment")
            Return False
        End If
        ' Gate on the order's status. Orders that were sent to the kitchen or printed on a bill
        ' may still get comments unless the rule on the next line blocks them. AuthorizePermission
        ' and CancelFromKitchen pass freely, and every other status fails with an empty
        ' resultText.
        Select Case orderDetail.iOrderStatus
            Case POSTypeClass.OrderStatus.SendToKitchen, POSTypeClass.OrderStatus.CreatePrintBill
                ' Both conditions must hold to block the edit. For example, AllowEditPrintedOrder
                ' = 0 with PrintToKitchen = 1 is rejected, while PrintToKitchen = 0 lets the
                ' comment through. VB's And evaluates both properties every time.
                If clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 0 And clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 2, "รายการที่ต้องเพิ่มมีการพิมพ์ไปแล้ว ไม่สามารถแก้ไขรายการได้")
                    Return False
                End If
            Case POSTypeClass.OrderStatus.AuthorizePermission, POSTypeClass.OrderStatus.CancelFromKitchen
                'Otherwise normal
            Case Else
                resultText = ""
                Return False
        End Select
        ' Gate on the product-set type. Free related details and comment products are redirected
        ' to the order they belong to; combo and flexible products are refused.
        Select Case orderDetail.iProductSetType
            Case POSTypeClass.ProductSetType.DetailRelatedFree, POSTypeClass.ProductSetType.CommentProduct
                ' Looks up the order that owns this comment or related row, using the transaction
                ' ID, computer ID and this order's ID. Only the first returned row is used.
                Dim relateProductDT As DataTable = POSTransactionSQL.GetOrderDetailFromCommentID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDetail.iOrderID)
                If relateProductDT.Rows.Count = 0 Then
                    resultText = POSLanguageFunction.GetLanguageText(1, 1, "ไม่พบรายการที่ต้องการเพิ่ม comment")
                    Return False
                End If
                ' Recursive call with the owning order's ID. It repeats the permission, status and
                ' set-type checks on that order, and keeps climbing while the owner is itself a
                ' comment or related row.
                Return AddCommentToOrder(CInt(relateProductDT.Rows(0)("OrderDetailID")), addCommentList, commentText, transDetail, resultText)
            Case POSTypeClass.ProductSetType.ComboGroupProduct, POSTypeClass.ProductSetType.FlexibleProduct, POSTypeClass.ProductSetType.FlexibleProductGroup
                resultText = POSLanguageFunction.GetLanguageText(1, 3, "รายการที่เลือกไม่สามารถให้เพิ่ม comment ได้")
                Return False
            Case Else
                'Can add comment
        End Select

        ' The order that reaches this point has passed every check; the order manager attaches the
        ' comment list and free text to it and updates transDetail.
        Return clsVariable.clsManageOrder.AddCommentToOrder(orderDetail, addCommentList, commentText, transDetail, resultText)
    End Function
    Public Function AddTransactionComment(ByVal addTransactionCommentList As List(Of POSTypeClass.Data_CommentForOrder), ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim errorID As Integer
        ' Transaction-level comments need their own AddTransactionComment permission. There is no
        ' order lookup, because the comments are attached to the transaction as a whole.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.AddTransactionComment, errorID, resultText) = False Then Return False
        Return clsVariable.clsManageOrder.AddTransactionComment(addTransactionCommentList, transDetail, resultText)
    End Function
#End Region

#Region "Manage Order"
    ''' <summary>
    ''' เพิ่มสินค้าที่เลือก เข้าสู่รายการของโต๊ะที่เปิดอยู่
    ''' </summary>
    ''' <param name="addProductID">รหัสสินค้าที่ต้องการเพิ่ม</param>
    ''' <param name="addAmount">จำนวนสินค้าที่ต้องการเพิ่ม</param>
    ''' <param name="currentSplitNo">เลขที่ set ของโต๊ะปัจจุบัน</param>
    ''' <param name="transDetail">ข้อมูล transaction</param>
    ''' <param name="resultText">ข้อความในการผลการทำงาน</param>
    ''' <returns>[true] : สามารถเพิ่มสินค้าที่ต้องการได้</returns>
    Public Function AddNewProduct(ByVal addProductID As Integer, ByVal addAmount As Decimal, ByVal currentSplitNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Shortest overload: takes the sale mode from the transaction itself and uses seat 0, then
        ' goes on to order group 0.
        Return AddNewProduct(addProductID, addAmount, transDetail.SaleMode, currentSplitNo, 0, transDetail, resultText)
    End Function

    ''' <summary>
    ''' เพิ่มสินค้าเข้ารายการที่สั่งสินค้า
    ''' </summary>
    ''' <param name="addProductID">ID ของสินค้าที่ต้องการเพิ่ม</param>
    ''' <param name="addAmount">จำนวนสินค้าที่เพิ่ม</param>
    ''' <param name="addSaleMode">Sale Mode ของสินค้าที่เพิ่ม</param>
    ''' <param name="currentSplitNo">Split No ของสินค้าที่เพิ่ม</param>
    ''' <param name="transDetail">ข้อมูลของ Transaction ปัจจุบัน(ที่จะเปลี่ยนแปลง)</param>
    ''' <param name="resultText">ข้อความผลลัพธ์ของการทำงาน</param>
    ''' <returns>true : ทำการเพิ่มข้อมูลสินค้าสำเร็จ</returns>
    Public Function AddNewProduct(ByVal addProductID As Integer, ByVal addAmount As Decimal, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Caller supplies the sale mode; seat defaults to 0.
        Return AddNewProduct(addProductID, addAmount, addSaleMode, currentSplitNo, 0, transDetail, resultText)
    End Function
    Public Function AddNewProduct(ByVal addProductID As Integer, ByVal addAmount As Decimal, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Order group defaults to 0, which completes the chain into the full overload.
        Return AddNewProduct(addProductID, addAmount, addSaleMode, currentSplitNo, addSeatID, 0, transDetail, resultText)
    End Function
    Public Function AddNewProduct(ByVal addProductID As Integer, ByVal addAmount As Decimal, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByVal addOrderGroupNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Cleared up front so that the early successful returns give back an empty message.
        resultText = ""

        ' An amount of 0 is a no-op success and returns before the permission check. Negative
        ' amounts are not stopped here and go on to AddNewProductProcess.
        If addAmount = 0 Then Return True

        Dim errorID As Integer
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.AddProduct, errorID, resultText) = False Then Return False

        'ดึงข้อมูลสินค้ามา
        If clsUtilData.POSSaveToLogFile = True Then
            ' When file logging is on, a blank entry is written first as a visual separator before
            ' the product lookup message.
            clsUtilData.WriteDataToLogFile("", " ")
            clsUtilData.WriteDataToLogFile("Add New Product : Get Product Detail(ProductID = " & addProductID & ").", "")
        End If
        ' Fetches the product by ID; the first row supplies every field passed on below.
        Dim productData As DataTable = POSDBSQLFront.POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, addProductID)
        ' An unknown product ID is reported as not found, and the transaction is left unchanged.
        If productData.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 4, "ไม่พบสินค้าดังกล่าว")
            Return False
        End If

        'Lang
        Dim productExpire As POSTypeClass.ProductEnableExpireForAdd_Data = POSTypeClass.ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(productData.Rows(0))
        ' If the second product name is NULL it is filled with the primary name. The change is
        ' made to the in-memory row only, so the later call never receives DBNull for
        ' ProductName1.
        If IsDBNull(productData.Rows(0)("ProductName1")) = True Then productData.Rows(0)("ProductName1") = productData.Rows(0)("ProductName")

        ' Passes the raw row values, including ProductSet, VATType, DurationTime,
        ' HasServiceCharge, PrinterID and IsOutOfStock, with a fixed True argument; the order
        ' manager then creates the order lines and updates transDetail.
        Return clsVariable.clsManageOrder.AddNewProductProcess(currentSplitNo, addSeatID, addOrderGroupNo, addSaleMode, productData.Rows(0)("ProductSet"), productData.Rows(0)("ProductID"), productData.Rows(0)("ProductCode"), productData.Rows(0)("ProductName"), productData.Rows(0)("ProductName1"), productData.Rows(0)("VATType"), addAmount, productData.Rows(0)("DurationTime"), productData.Rows(0)("HasServiceCharge"), productData.Rows(0)("PrinterID"), productData.Rows(0)("IsOutOfStock"), productExpire, True, transDetail, resultText)
    End Function


    ''' <summary>
    ''' เพิ่มสินค้าเข้าสู่ order โดยการดึงข้อมูลจาก ข้อมูล barcode ที่อ่านได้จาก scanner
    ''' </summary>
    ''' <param name="productBarCode">barcode ของสินค้าที่อ่านได้ โดยเป็น string ที่สแกนได้จาก scanner</param>
    ''' <param name="addSaleMode">Sale Mode ของสินค้าที่เพิ่ม</param>
    ''' <param name="currentSplitNo">Split No ของสินค้าที่เพิ่ม</param>
    ''' <param name="transDetail">ข้อมูลของ Transaction ปัจจุบัน(ที่จะเปลี่ยนแปลง)</param>
    ''' <param name="resultText">ข้อความผลลัพธ์ของการทำงาน</param>
    ''' <returns>true : ทำการเพิ่มข้อมูลสินค้าสำเร็จ</returns>
    ''' <remarks></remarks>
    Public Function AddNewProductFromBarCode(ByVal productBarCode As String, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Barcode overload with seat 0 and, through the next overload, order group 0.
        Return AddNewProductFromBarCode(productBarCode, addSaleMode, currentSplitNo, 0, transDetail, resultText)
    End Function

    Public Function AddNewProductFromBarCode(ByVal productBarCode As String, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Adds the default order group 0 before reaching the full barcode overload.
        Return AddNewProductFromBarCode(productBarCode, addSaleMode, currentSplitNo, addSeatID, 0, transDetail, resultText)
    End Function
    Public Function AddNewProductFromBarCode(ByVal productBarCode As String, ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByVal addOrderGroupNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Cleared so that the silent successful returns below give back an empty message.
        resultText = ""

        ' A blank or whitespace-only barcode is treated as a successful no-op.
        If Trim(productBarCode) = "" Then Return True

        Dim errorID As Integer
        ' The same AddProduct permission used by the ID-based overloads.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.AddProduct, errorID, resultText) = False Then Return False

        ' Both values start at 0. They are filled only on the scanner path, by the barcode parser.
        Dim amount As Decimal = Nothing   '----- จำนวน
        Dim price As Decimal = Nothing    '----- ราคา(ถ้าเป็นวัตถุดิบ)
        Dim isReadFromScanner As Boolean
        ' A CodeStartPosition of -1 selects the scanner path, where the string is parsed into a
        ' code and quantity. Any other value treats the whole input as a product code.
        If clsUtilData.POSBarcodeReadingSetting.CodeStartPosition <> -1 Then
            'scan จาก keyboard
            isReadFromScanner = False
        Else
            'scan จาก scanner 
            isReadFromScanner = True
        End If


        'เตรียม Barcode สำหรับ ทำการแกะ BarCode ของสินค้า
        Dim productCode As String = productBarCode
        ' The first lookup always uses the whole raw string as the code, filtered by shop, sale
        ' mode and the current POS date.
        Dim productData As DataTable = POSDBSQLFront.POSProductSQL.GetProductDetailByCode(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, productCode, addSaleMode, clsUtilData.POSCurrentDate)

        '----- ไม่พบ barcode ของ สินค้า ---------
        If productData.Rows.Count = 0 And isReadFromScanner = False Then
            resultText = POSLanguageFunction.GetLanguageText(1, 4, "ไม่พบสินค้าดังกล่าว")  '---- ไม่พบสินค้าดังกล่าว
            Return False
        End If

        ' The scanner path always re-queries, replacing any row the raw-string lookup returned.
        If isReadFromScanner = True Then
            'ข้อมูลมาจาก Barcode Scanner
            productCode = ""
            ' If parsing fails the method returns True with an empty message, so nothing is added
            ' and no error is shown.
            If pRoMiSeUtil.pRoMiSeUtil.MaterialParsingToCodeAmountAndPrice(clsUtilData.POSBarcodeReadingSetting, productBarCode, productCode, amount, price) = False Then Return True

            '----- ดึงข้อมูลของสินค้าดังกล่าว
            productData = POSDBSQLFront.POSProductSQL.GetProductDetailByCode(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, productCode, addSaleMode, clsUtilData.POSCurrentDate)

            '----- ไม่พบ barcode ของ สินค้า ---------
            If productData.Rows.Count = 0 Then
                resultText = POSLanguageFunction.GetLanguageText(1, 4, "ไม่พบสินค้าดังกล่าว")  '---- ไม่พบสินค้าดังกล่าว
                Return False
            End If
        End If

        'ถ้าไม่มีการ Scan น้ำหนักมาให้ใช้ค่า default คือ 1
        If amount = 0 Then amount = 1
        Dim productExpire As POSTypeClass.ProductEnableExpireForAdd_Data = POSTypeClass.ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(productData.Rows(0))
        If IsDBNull(productData.Rows(0)("ProductName1")) = True Then productData.Rows(0)("ProductName1") = productData.Rows(0)("ProductName")
        ' Same hand-off as the ID-based overload, but with the parsed or default quantity in place
        ' of a caller-supplied amount.
        Return clsVariable.clsManageOrder.AddNewProductProcess(currentSplitNo, addSeatID, addOrderGroupNo, addSaleMode, productData.Rows(0)("ProductSet"), productData.Rows(0)("ProductID"), productData.Rows(0)("ProductCode"), productData.Rows(0)("ProductName"), productData.Rows(0)("ProductName1"), productData.Rows(0)("VATType"), amount, productData.Rows(0)("DurationTime"), productData.Rows(0)("HasServiceCharge"), productData.Rows(0)("PrinterID"), productData.Rows(0)("IsOutOfStock"), productExpire, True, transDetail, resultText)

    End Function


    ''' <summary>
    ''' เพิ่มสินค้าแบบ ไม่ระบุ ให้แก่ รายการของโต๊ะที่ระบุ
    ''' </summary>
    ''' <param name="addSaleMode">Sale Mode ของสินค้าที่เพิ่ม</param>
    ''' <param name="currentSplitNo">Split No ของสินค้าที่เพิ่ม</param>
    ''' <param name="transDetail">ข้อมูลของ Transaction ปัจจุบัน(ที่จะเปลี่ยนแปลง)</param>
    ''' <param name="resultText">ข้อความผลลัพธ์ของการทำงาน</param>
    ''' <returns>true : ทำการเพิ่มข้อมูลสินค้าสำเร็จ</returns>
    ''' <remarks></remarks>
    Public Function AddOtherProduct(ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Adds a product that is not in the catalogue, using seat 0 and order group 0 through the
        ' overload chain.
        Return AddOtherProduct(addSaleMode, currentSplitNo, 0, transDetail, resultText)
    End Function

    Public Function AddOtherProduct(ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Adds the default order group 0 before the full overload.
        Return AddOtherProduct(addSaleMode, currentSplitNo, addSeatID, 0, transDetail, resultText)
    End Function
    Public Function AddOtherProduct(ByVal addSaleMode As Integer, ByVal currentSplitNo As Integer, ByVal addSeatID As Integer, ByVal addOrderGroupID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim authorizeStaffID As Integer
        ' Uses the separate AddOtherProduct permission rather than AddProduct, so this can be
        ' allowed or refused on its own.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.AddOtherProduct, authorizeStaffID, resultText) = False Then Return False
        ' The order manager builds the unlisted product line itself; no product row is read here.
        Return clsVariable.clsManageOrder.AddOtherProductInTransaction(currentSplitNo, addSeatID, addOrderGroupID, addSaleMode, transDetail, resultText)
    End Function


    ''' <summary>
    ''' แก้ไข order detail 
    ''' ใช้สำหรับการแก้ไข discount หรือ ประเภท vat
    ''' </summary>
    ''' <param name="editOrderID"></param>
    ''' <param name="editAmount">ไม่ใช้แล้ว ให้ใส่ Nothing </param>
    ''' <param name="transDetail"></param>
    ''' <param name="resultText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EditOrderDetail(ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim errorID As Integer
        ' Editing an order's detail uses the EditProduct permission.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.EditProduct, errorID, resultText) = False Then Return False
        ' editAmount is not forwarded, so only the order ID reaches the order manager and any
        ' amount value may be passed in.
        Return clsVariable.clsManageOrder.EditOrderDetail(editOrderID, transDetail, resultText)
    End Function

    ''' <summary>
    ''' Flexible-product edits share the EditProduct permission with the other edit methods but go
    ''' through their own manager routine.
    ''' </summary>
    Public Function EditOrderForFlexibleProduct(ByVal editOrderID As Integer, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim errorID As Integer
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.EditProduct, errorID, resultText) = False Then Return False
        Return clsVariable.clsManageOrder.EditAmountOrDetailOfFlexibleProduct(editOrderID, transDetail, resultText)
    End Function

    ''' <summary>
    ''' ปรับจำนวนของสินค้าตาม parameter ที่กำหนดมาให้
    ''' </summary>
    ''' <param name="editOrderID">รหัส Order ที่ต้องการปรับจำนวน</param>
    ''' <param name="editAmount">จำนวนสินค้าที่ต้องการปรับ</param>
    ''' <param name="transDetail">ข้อมูลของ Transaction ปัจจุบัน(ที่จะเปลี่ยนแปลง)</param>
    ''' <param name="resultText">ข้อความผลลัพธ์ของการทำงาน</param>
    ''' <returns>true : ทำการปรับ จำนวนสินค้าสำเร็จ</returns>
    ''' <remarks></remarks>
    Public Function EditOrderAmount(ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim errorID As Integer
        ' The same EditProduct permission check as the other edit paths.
        If TransactionModule.CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.EditProduct, errorID, resultText) = False Then Return False
        ' Unlike EditOrderDetail, the new amount is passed through to the order manager here.
        Return clsVariable.clsManageOrder.EditOrderAmount(editOrderID, editAmount, transDetail, resultText)
    End Function
#End Region

#Region "Manage Table"
    ''' <summary>
    ''' ปิดโต๊ะ
    ''' </summary>
    ''' <param name="tableID">รหัสของโต๊ะ</param>
    ''' <returns>true : สามารถปิดโต๊ะได้สำเร็จ</returns>
    ''' <remarks></remarks>
    Public Function CloseTable(ByVal tableID As Integer, ByRef resultText As String) As Boolean
        ' Closing is handled entirely by ManageTableModule; no permission check is made in this
        ' class.
        Return ManageTableModule.CloseTable(clsVariable, tableID, resultText)
    End Function

#End Region

#Region "Access Table"
    Public Function SelectTableToAccess(ByVal tableID As Integer, ByRef resultText As String) As Boolean
        ' Reads the table's status for the current shop; only the statuses listed below let a
        ' computer open the table.
        Dim status As POSTypeClass.TableStatus = POSTransactionSQL.GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSShopID)

        Select Case status
            ' Only tables that are in use, have an open bill, or are set to pay first can be
            ' opened.
            Case POSTypeClass.TableStatus.InUse, TableStatus.OpenBill, TableStatus.PayFirst
                '------- สามารถใช้งานได้
                If ManageTableModule.IsTableAlreadyAccessByOtherComputer(clsVariable, tableID, resultText) = True Then
                    Return False
                End If

                ' Looks for an active transaction on the table. Finding none means the table
                ' status is out of step with the transactions.
                Dim currentTransactionDT As DataTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, TransactionStatus.Active, clsUtilData.POSShopID)
                If currentTransactionDT.Rows.Count = 0 Then
                    ' Shows a dialog straight from this layer, then closes the table using the
                    ' OpenBill status. resultText is not reset in this branch, so it keeps what
                    ' the earlier access check wrote.
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(1, 56, "ไม่พบรายการของโต๊ะที่เลือก อาจเป็นไปได้ที่รายการของโต๊ะตัวนี้ถูกปิดโดยเครื่องอื่น หรือสถานะของโต๊ะค้างไว้ โปรแกรมจะทำการปิดโต๊ะตัวนี้"), POSLanguageFunction.GetLanguageText(1, 57, "ไม่สามารถเลือกโต๊ะได้"), MessageBoxIcon.Information)
                    ManageTableModule.CloseSelectTableInThisTransaction(clsVariable, TableStatus.OpenBill, tableID)
                    Return False
                End If

                ' Records this computer as the table's current accessor; LeaveTableAfterAccess
                ' clears that record.
                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, clsUtilData.POSComputerID, True)
                resultText = ""
                Return True

            ' Any other status, such as available or already paid, is refused with a message
            ' asking for another table.
            Case Else
                'ให้ ทำการ refresh screen เหมือน เครื่องอื่นส่ง message แจ้ง 
                resultText = POSLanguageFunction.GetLanguageText(1, 58, "โต๊ะตัวนี้ไม่มีมีคนนั่งหรือจ่ายเงินแล้วจึงไม่สามารถให้เลือกโต๊ะได้ กรุณาเลือกโต๊ะตัวอื่น")
                Return False
        End Select
    End Function

    Public Function LeaveTableAfterAccess(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try
            ' A finished payment closes the tables and the transaction; otherwise the method only
            ' releases this computer's hold on the table.
            If transDetail.IsPaymentComplete Then
                Dim transStatus As Short
                ' The closing status depends on whether the transaction is an other-receipt, which
                ' changes the status stored by CloseTransactionOrder.
                If transDetail.IsOtherReceipt = True Then
                    transStatus = TransactionStatus.OtherReceiptPaidSuccess
                Else
                    transStatus = TransactionStatus.PaySuccess
                End If

                '#### Update End DateTime
                Dim currentDateTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

                ' Every table row linked to this transaction is processed in turn.
                Dim tableDT As DataTable = POSDBSQLFront.POSManageTransaction.GetTableNoForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
                Dim index As Short
                For index = 0 To tableDT.Rows.Count - 1
                    ' With AutoCloseTransactionAfterPaid = 1 each table goes straight back to
                    ' Available. Otherwise it is marked ServedClosed and its accessor is cleared.
                    If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 1 Then
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableDT.Rows(index)("TableID"), TableStatus.Available, "", TableSetTransaction.NoAction)
                        Try
                            ' Dummy tables are flagged as deleted. Any error while reading IsDummy
                            ' or deleting is swallowed, so the loop goes on to the remaining
                            ' tables.
                            If tableDT.Rows(index)("IsDummy") = 1 Then

                                POSTransactionSQL.SetDeletedForDummyTable(clsVariable.POSDBUtil, clsVariable.POSConn, tableDT.Rows(index)("TableID"), 1)
                            End If
                        Catch ex As Exception
                            '---- in case ผิดพลาด ไม่ทำอะไรทั้งนั้น -------
                        End Try
                        ' QR-ordering codes for the table are removed only when the web-API
                        ' ordering feature is on.
                        If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                            POSDBSQLFront.POSManageTransaction.OrderFromWebAPI_DeleteOrderingCodeForQROrdering(clsVariable.POSDBUtil, clsVariable.POSConn, tableDT.Rows(index)("TableID"))
                        End If
                    Else
                        POSTransactionSQL.UpdateTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, tableDT.Rows(index)("TableID"), POSTypeClass.TableStatus.ServedClosed)
                        POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, tableDT.Rows(index)("TableID"), 0, False)
                    End If
                    ' The table-to-order link is closed for every table, whichever status branch
                    ' was taken.
                    POSTransactionSQL.CloseTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, tableDT.Rows(index)("TableID"))
                Next
                ' A split transaction with no linked table rows still releases the hold on the
                ' transaction's own TableID.
                If tableDT.Rows.Count = 0 And transDetail.IsSplitTransaction = True Then
                    POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID, 0, True)
                End If


                ' On auto-close, the table ID is copied into the order transaction before the
                ' table link is removed, and the order is then closed with the chosen status and
                ' timestamp.
                If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") = 1 Then
                    POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TableID)
                    POSTransactionSQL.RemoveThisTransactionFromTableForOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

                    POSTransactionSQL.CloseTransactionOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transStatus, currentDateTime)
                End If
                ' Runs on every paid path, whatever the auto-close setting.
                TransactionModule.CompleteTransaction(clsVariable, transDetail, currentDateTime)

            Else
                ' Unpaid: the table status is left as it is, and only this computer's hold on it
                ' is cleared.
                POSTransactionSQL.UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TableID, 0, True)
            End If
        Catch ex As Exception
            ' Any exception returns the full exception text and False. This method does no
            ' rollback of updates made before the exception.
            resultText = ex.ToString
            Return False
        End Try
        ' Reached only after a successful paid or unpaid path; the message is cleared.
        resultText = ""
        Return True
    End Function

    Public Function CancelAllOrderInTransaction(ByRef transDetail As POSTypeClass.Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Cancels every current sale order in the transaction through TransactionModule, with no
        ' permission check in this class.
        Return TransactionModule.CancelCurrentAllSaleOrder(clsVariable, transDetail, resultText)
    End Function


#End Region



End Class
