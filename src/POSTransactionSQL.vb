Imports POSMySQL.POSControl
Imports POSTypeClass
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil

Partial Class POSTransactionSQL
    ''' <summary>
    ''' Returns the UNION of two sets. The first set is distinct front transactions in status 2 or
    ''' 11 that have a nonzero ReceiptID, were closed by closeComID and have at least one detail
    ''' line with a discount row and at least one payment row, because the inner joins drop any
    ''' transaction that lacks one of these. The second set is every status 7 or 16 transaction for
    ''' the shop and date, whatever its closing computer or sale mode. The rows are sorted by
    ''' SaleDate, ComputerID and ReceiptID.
    ''' </summary>
    Public Shared Function GetAllRemainPaidAndCombineTransactionInFrontTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal closeComID As Integer, ByVal ShopID As Integer, ByVal notIncludeSaleMode As String) As DataTable
        Dim sql As String
        Dim saleMode As String
        ' An empty list turns into a single space so the concatenated SQL stays valid. Otherwise
        ' the caller's comma-separated list goes straight into NOT IN. The filter only limits the
        ' first branch of the UNION.
        If notIncludeSaleMode = "" Then
            saleMode = " "
        Else
            saleMode = " AND ot.SaleMode NOT IN (" & notIncludeSaleMode & ") "
        End If
        ' DISTINCT is needed because the joins repeat each transaction once per detail, discount
        ' and payment combination. The plain UNION also removes rows that appear in both branches.
        sql = "Select Distinct ot.* From OrderTransactionFront ot, OrderDetailFront od, " _
        & "OrderDiscountDetailFront odd,  PayDetailFront pd Where ot.TransactionID = od.TransactionID AND " _
        & "ot.ComputerID = od.ComputerID AND  od.TransactionID = odd.TransactionID AND " _
        & "od.ComputerID = odd.ComputerID AND  od.OrderDetailID = odd.OrderDetailID AND " _
        & "ot.TransactionID = pd.TransactionID AND  ot.ComputerID = pd.ComputerID AND " _
        & "ot.TransactionStatusID IN (" & CStr(2) & ", " & CStr(11) & ") AND  " _
        & "ot.ReceiptID <> 0 AND ot.ShopID = " & CStr(ShopID) & " AND ot.SaleDate = " & saleDate & " AND  " _
        & "ot.CloseComputerID = " & CStr(closeComID) & saleMode & " UNION Select ot.* " _
        & "From OrderTransactionFront ot Where ot.TransactionStatusID IN (" & CStr(7) & ", " & CStr(16) & ") AND   " _
        & "ot.ShopID = " & CStr(ShopID) & " AND ot.SaleDate = " & saleDate _
        & " Order by SaleDate, ComputerID, ReceiptID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Deletes, one at a time through DeleteOrderTransactionFront, each paid status 2 or 11
    ''' transaction with a receipt, for this shop, date and closing computer, that has no
    ''' TableNoForOrder row with a non-null TableNo. If no rows match, the loop does nothing.
    ''' </summary>
    Public Shared Function DeleteAllRemainPaidWithNoTableLinkInFrontTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal closeComID As Integer, ByVal ShopID As Integer) As Integer
        Dim sql As String
        ' The LEFT OUTER JOIN together with "t.TableNo IS NULL" keeps two kinds of transactions:
        ' those with no matching TableNoForOrder row, and those whose matching row holds a null
        ' TableNo.
        sql = "Select Distinct ot.TransactionID, ot.ComputerID From OrderTransactionFront ot " _
        & "LEFT OUTER JOIN TableNoForOrder t ON  ot.TransactionID = t.TransactionID AND ot.ComputerID = t.ComputerID " _
        & "Where t.TableNo IS NULL AND ot.TransactionStatusID IN (" & CStr(2) & ", " & CStr(11) & ") AND  " _
        & "ot.ReceiptID <> 0 AND ot.ShopID = " & CStr(ShopID) & " AND ot.SaleDate = " & saleDate & " AND  " _
        & "ot.CloseComputerID = " & CStr(closeComID)
        Dim dTable As DataTable = dbUtil.List(sql, objCnn)
        For i As Integer = 0 To dTable.Rows.Count - 1
            DeleteOrderTransactionFront(dbUtil, objCnn, dTable.Rows(i)("TransactionID"), dTable.Rows(i)("ComputerID"))
        Next
    End Function

    ''' <summary>
    ''' Returns False when the transaction row is missing. It returns True only when
    ''' IsSplitTransaction equals 1; any other value gives False.
    ''' </summary>
    Public Shared Function IsSplitTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim sql As String
        sql = "Select IsSplitTransaction From OrderTransactionFront Where " _
        & "TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID)
        Dim dTable As DataTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then
            Return False
        End If
        If dTable.Rows(0)("IsSplitTransaction") = 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks whether the transaction appears as the child side
    ''' (SplitTransactionID/SplitComputerID) of any split record. The trailing space in each table
    ''' name is required because "Where" is appended directly after it.
    ''' </summary>
    Public Shared Function IsTransactionSplitFromOtherTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal fromTempTable As Boolean) As Boolean
        Dim sql As String
        Dim tableName As String
        If fromTempTable = False Then
            tableName = "SplitOrderTransaction "
        Else
            tableName = "SplitOrderTransactionFront "
        End If
        sql = "Select * From " & tableName & "Where " _
        & "SplitTransactionID = " & CStr(transID) & " AND SplitComputerID = " & CStr(transComID)
        Dim dTable As DataTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lists the split records that come from one original transaction, ordered by SplitNo. It
    ''' reads only the front table.
    ''' </summary>
    Public Shared Function ListSplitOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal originalTransID As Integer, ByVal originalComID As Integer) As DataTable
        Dim sql As String
        sql = " Select *  From SplitOrderTransactionFront  Where " _
        & "OriginalTransactionID = " & CStr(originalTransID) & " AND " _
        & "OriginalComputerID = " & CStr(originalComID) & " Order by SplitNo "
        Return dbUtil.List(sql, objcnn)
    End Function

    ''' <summary>
    ''' Rows come back newest OpenTime first, so row 0 is the most recently opened transaction for
    ''' this table on the sale date.
    ''' </summary>
    Public Shared Function GetTransactionForThisTable(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String, ByVal tableID As Integer) As DataTable
        'Tim transaction duoc dung de goi mon tai table nay
        Dim sql As String
        sql = "Select * From OrderTransactionFront Where TableID = " & CStr(tableID) & " AND ShopID = " & CStr(shopID) & " AND SaleDate = " & saleDate _
        & " Order By OpenTime DESC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' When isTempTable is True, the front table is read; when it is False, the persisted
    ''' OrderTransaction table is read. The row is matched on the TransactionID plus ComputerID
    ''' pair.
    ''' </summary>
    Public Shared Function GetTransactionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal isTempTable As Boolean) As DataTable
        Dim sql As String
        sql = "Select * From "
        If isTempTable Then
            sql = sql & " OrderTransactionFront "
        Else
            sql = sql & " OrderTransaction "
        End If
        sql = sql & "Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(comID)
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Counts the transactions whose CallForCheckBill lies strictly between 0 and 99 and whose
    ''' status is 1, 15 or 9. The rows are fetched and then counted in memory, so the result is
    ''' simply the number of rows returned.
    ''' </summary>
    Public Shared Function NumberOfCallForCheckBill(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer) As Integer
        Dim sql As String
        Dim dTable As DataTable
        Dim transactionStatus As String = CStr(1) & ", " & CStr(15) & ", " & CStr(9)
        sql = " Select TransactionID, ComputerID  From OrderTransactionFront  Where " _
        & "CallForCheckBill > " & CStr(0) & " AND CallForCheckBill < " & CStr(99) & " AND  " _
        & "ShopID = " & CStr(shopID) & " AND SaleDate = " & saleDate & " AND TransactionStatusID IN (" & transactionStatus & ")"
        dTable = dbUtil.List(sql, objCnn)
        Return dTable.Rows.Count
    End Function

    ''' <summary>
    ''' The flag works the opposite way round to the usual reading of the name: False reads
    ''' OrderTransaction and True reads OrderTransactionFront. A missing row yields 0.
    ''' </summary>
    Public Shared Function GetNoPrintBillDetailInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
        Dim sql As String
        sql = "Select NoPrintBillDetail From "
        If isFrontTable = False Then
            sql &= "OrderTransaction "
        Else
            sql &= "OrderTransactionFront "
        End If
        sql &= " Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID)
        Dim dTable As DataTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then
            Return 0
        End If
        Return dTable.Rows(0)("NoPrintBillDetail")
    End Function

    ''' <summary>
    ''' strOrderID must be a non-empty, comma-separated list of OrderDetailID values, because it is
    ''' inserted directly into the IN clause. Only detail lines of the given transaction and
    ''' computer are updated.
    ''' </summary>
    Public Shared Function SetProductSetTypeInOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal strOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal productSetType As Integer) As Integer
        Dim sql As String
        sql = "Update OrderDetailFront Set ProductSetType = " & CStr(productSetType) & " Where" _
        & " TransactionID = " & CStr(transID) & " AND ComputerID = " _
        & CStr(transComID) & " AND  OrderDetailID IN (" & strOrderID & ") "
        dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Hands out the next RecordID from a one-row counter table. On first use the table is empty,
    ''' so it inserts 1 and returns 1.
    ''' </summary>
    Public Shared Function GetNewRecordOrderTransactionID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As Integer
        Dim sql As String
        Dim dTable As DataTable
        sql = "Select MaxRecordID From MaxRecordOrderTransactionID "
        dTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then
            sql = "Insert INTO MaxRecordOrderTransactionID(MaxRecordID) VALUES(1) "
            dbUtil.sqlExecute(sql, objCnn)
            Return 1
        End If
        ' LAST_INSERT_ID(expr) both stores the incremented value and records it as this
        ' connection's LAST_INSERT_ID. The SELECT that follows therefore reads the value this
        ' connection wrote, even if other connections increment the counter in between; for
        ' example, a stored 41 becomes 42 and 42 is returned. The UPDATE has no WHERE clause, so
        ' every row is incremented, which is why the table is expected to hold one row. These
        ' statements run outside any caller transaction.
        sql = "Update MaxRecordOrderTransactionID Set MaxRecordID = LAST_INSERT_ID(MaxRecordID + 1)"
        dbUtil.sqlExecute(sql, objCnn)
        dTable = dbUtil.List("Select LAST_INSERT_ID() AS MaxRecordID", objCnn)
        Return CInt(dTable.Rows(0)("MaxRecordID"))
    End Function

    ''' <summary>
    ''' Writes one header snapshot into RecordOrderTransaction for the given RecordID. The value of
    ''' noPrintBillDetail is stored in the CurrentNoPrintBillDetail column. receiptNumber is the
    ''' only text value; it goes through ReplaceSuitableStringForSQL and is wrapped in quotes.
    ''' </summary>
    Public Shared Function InsertNewRecordTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal recordID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal frontFunctionID As Integer, ByVal saleDate As String, ByVal shopID As Integer, ByVal tableID As Integer, ByVal serviceCharge As Decimal, ByVal serviceChargeVAT As Decimal, ByVal transExcludeVAT As Decimal, ByVal isCalculateServiceCharge As Integer, ByVal serviceChargePercent As Decimal, ByVal VATPercent As Decimal, ByVal otherAmountDiscount As Decimal, ByVal totalProductAmount As Decimal, ByVal totalPayAmount As Decimal, ByVal receiptNumber As String, ByVal noPrintBillDetail As Integer, ByVal recordStaffID As Integer, ByVal recordComID As Integer, ByVal recordDateTime As String) As Integer
        Dim sql As String
        sql = "Insert INTO RecordOrderTransaction(RecordID, TransactionID, ComputerID, " _
        & "FrontFunctionID, SaleDate, ShopID, TableID, ServiceCharge, " _
        & "ServiceChargeVAT, TransactionExcludeVAT, IsCalculateServiceCharge, " _
        & "ServiceChargePercent, VATPercent, OtherAmountDiscount, " _
        & "TotalProductAmount, TotalPayAmount, ReceiptNumber, CurrentNoPrintBillDetail, RecordStaffID, " _
        & "RecordComputerID, RecordDateTime) VALUES(" & CStr(recordID) & ", " & CStr(transID) & ", " & CStr(transComID) & ", " _
        & CStr(frontFunctionID) & ", " & saleDate & ", " & CStr(shopID) & ", " _
        & CStr(tableID) & ", " & serviceCharge & ", " _
        & CStr(serviceChargeVAT) & ", " & CStr(transExcludeVAT) & ", " & CStr(isCalculateServiceCharge) _
        & ", " & CStr(serviceChargePercent) & ", " & CStr(VATPercent) & ", " & CStr(otherAmountDiscount) _
        & ", " & CStr(totalProductAmount) & ", " & CStr(totalPayAmount) & ", '" & ReplaceSuitableStringForSQL(receiptNumber) & "', " & CStr(noPrintBillDetail) & ", " _
        & CStr(recordStaffID) & ", " & CStr(recordComID) & ", " & recordDateTime & ");"
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' The WHERE clause has no RecordID, so the receipt number is overwritten on every record row
    ''' of this transaction, not only the latest one.
    ''' </summary>
    Public Shared Function UpdateReceiptNumberInRecordTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal receiptNumber As String) As Integer
        Dim sql As String
        sql = "Update RecordOrderTransaction Set ReceiptNumber = '" & ReplaceSuitableStringForSQL(receiptNumber) & "'" _
        & " Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID)
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Inserts a single detail snapshot from explicit values. Unlike the overload below, it does
    ''' not set OrderStatusID.
    ''' </summary>
    Public Shared Function InsertNewRecordOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal recordID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal productID As Integer, ByVal otherProductName As String, ByVal productSetType As Integer, ByVal amount As Decimal, ByVal pricePerUnit As Decimal, ByVal totalRetailPrice As Decimal, ByVal totalPrice As Decimal, ByVal salePrice As Decimal, ByVal hasServiceCharge As Integer, ByVal VATType As Integer, ByVal memberDiscount As Decimal, ByVal staffDiscount As Decimal, ByVal couponDiscount As Decimal, ByVal voucherDiscount As Decimal, ByVal otherDiscount As Decimal, ByVal priceDiscount As Decimal, ByVal NPriceDiscount As Decimal, ByVal promoID As Integer, ByVal NPromoID As Integer) As Integer
        Dim sql As String
        sql = "Insert INTO RecordOrderDetail(RecordID, TransactionID, ComputerID, " _
        & "OrderDetailID, ProductID, OtherProductName, ProductSetType, Amount, " _
        & "PricePerUnit, TotalRetailPrice, TotalPrice, SalePrice, HasServiceCharge, VATType, " _
        & "MemberDiscount, StaffDiscount, CouponDiscount, VoucherDiscount, OtherDiscount, " _
        & "PriceDiscount, NPriceDiscount, PricePromoID, PriceNPromoID) VALUES(" & CStr(recordID) & ", " & CStr(transID) & ", " & CStr(transComID) & ", " _
        & CStr(orderID) & ", " & CStr(productID) & ", '" & ReplaceSuitableStringForSQL(otherProductName) & "', " & CStr(productSetType) & ", " _
        & CStr(amount) & ", " & CStr(pricePerUnit) & ", " & CStr(totalRetailPrice) & ", " _
        & CStr(totalPrice) & ", " & CStr(salePrice) & ", " & CStr(hasServiceCharge) & ", " & CStr(VATType) & ", " _
        & CStr(memberDiscount) & ", " & CStr(staffDiscount) & ", " & CStr(couponDiscount) & ", " & CStr(voucherDiscount) & ", " _
        & CStr(otherDiscount) & ", " & CStr(priceDiscount) & ", " & CStr(NPriceDiscount) & ", " _
        & CStr(promoID) & ", " & CStr(NPromoID) & ");"
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Copies every detail line of the transaction into RecordOrderDetail in one INSERT ... SELECT.
    ''' A line is copied only if OrderDetailPriceCalculateTemp holds a row for it, matched on
    ''' OrderDetailID = OrderID. The columns are mapped as follows: Price fills PricePerUnit,
    ''' CalculatePrice fills SalePrice, and OtherDiscount is the sum of OtherPercentDiscount and
    ''' EachProductOtherDiscount. PriceDiscount starts at 0 and NPriceDiscount takes
    ''' PricePromotionDiscount.
    ''' </summary>
    Public Shared Function InsertNewRecordOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal recordID As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        '(9)(0.6) 28-Jan-2012 Product Set
        Dim sql As String
        sql = "Insert INTO RecordOrderDetail(RecordID, TransactionID, ComputerID, " _
        & "OrderDetailID, ProductID, OtherProductName, ProductSetType, OrderStatusID, Amount, " _
        & "PricePerUnit, TotalRetailPrice, TotalPrice, SalePrice, HasServiceCharge, VATType, " _
        & "MemberDiscount, StaffDiscount, CouponDiscount, VoucherDiscount, OtherDiscount, " _
        & "PriceDiscount, NPriceDiscount, PricePromoID, PriceNPromoID) " _
        & "Select " & CStr(recordID) & ", od.TransactionID, od.ComputerID, " _
        & "od.OrderDetailID, od.ProductID, od.OtherFoodName, od.ProductSetType, od.OrderStatusID, " _
        & "od.Amount, od.Price, odd.FoodRetailPrice, " _
        & "odd.FoodTotalPrice, odd.CalculatePrice, od.HasServiceCharge, od.VATType, odd.MemberDiscount, " _
        & "odd.StaffDiscount, odd.CouponDiscount, odd.VoucherDiscount, (odd.OtherPercentDiscount + " _
        & "odd.EachProductOtherDiscount), 0, odd.PricePromotionDiscount, od.PromotionPriceID, od.PromotionNPriceID From OrderDetailFront od, " _
        & "OrderDetailPriceCalculateTemp odd Where od.TransactionID = " & CStr(transID) & " AND " _
        & "od.ComputerID = " & CStr(transComID) & " AND  " _
        & "od.TransactionID = odd.TransactionID AND od.ComputerID = odd.ComputerID AND  " _
        & "od.OrderDetailID = odd.OrderID "
        dbUtil.sqlExecute(sql, objCnn, objTrans)
        'End (9)(0.6) 28-Jan-2012 Product Set

        'Update PriceDiscount
        sql = "Update RecordOrderDetail Set PriceDiscount = TotalRetailPrice - TotalPrice Where " _
        & "TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID) & " AND  " _
        & "((ProductSetType >= 0 AND ProductSetType <> 6) OR (ProductSetType = 6 AND TotalPrice > 0)) "
        ' Sets PriceDiscount to TotalRetailPrice minus TotalPrice; for example, retail 120 and
        ' total 100 give 20. This applies to lines whose ProductSetType is 0 or more and not 6,
        ' and to type 6 lines only when TotalPrice > 0. Lines with a negative set type, and type 6
        ' lines with no price, keep 0. The statement has no RecordID filter, so record rows
        ' written earlier for the same transaction are recalculated as well.
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Writes one promotion or discount snapshot row under the given RecordID. promoLinkID is
    ''' stored in the LinkID column, and discountPrice is stored in TotalDiscount.
    ''' </summary>
    Public Shared Function InsertNewRecordPromotionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal recordID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountID As Integer, ByVal discountTypeID As Integer, ByVal promoLinkID As Integer, ByVal voucherID As Integer, ByVal priceGroupID As Integer, ByVal discountPrice As Decimal, ByVal otherPercentDiscount As Decimal, ByVal otherAmountDiscount As Decimal) As Integer
        'chu thich:
        '(1)(0.6) 12-Jul-2011 Them PriceGroupID
        Dim sql As String
        'DiscountID: id discount(customerOftenBuy, family, ...)
        'LinkID: (for customerOftenBuy: customerID. for Family: FamilyID
        '(1)(0.6) 12-Jul-2011 Them PriceGroup vao
        sql = "Insert INTO RecordPromotionDetail(RecordID, TransactionID, ComputerID, DiscountID, " _
        & "DiscountTypeID, LinkID, VoucherID, PriceGroupID, " _
        & "TotalDiscount, OtherPercentDiscount, OtherAmountDiscount) VALUES(" & CStr(recordID) & ", " & CStr(transID) & ", " & CStr(transComID) & ", " _
        & CStr(discountID) & ", " & CStr(discountTypeID) & ", " & CStr(promoLinkID) & ", " & CStr(voucherID) & ", " & CStr(priceGroupID) & ", " _
        & CStr(discountPrice) & ", " & CStr(otherPercentDiscount) & ", " & CStr(otherAmountDiscount) & ");"
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Maps the table's Status column to a TableStatus value. A missing row and Status 0 both give
    ''' TABLE_NOT_BE_USED, Status 2 gives TABLE_NEED_TO_CHECK, and Status 3 gives TABLE_DIRTY. Only
    ''' Status 1 leads to further queries, which inspect the table's current front transaction.
    ''' </summary>
    Public Shared Function GetTableStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal shopID As Integer) As TableStatus
        Dim sql As String
        sql = "Select Status From TableNo Where TableID = " & CStr(tableID)
        Dim dTable As DataTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then 'khong ton tai va xoa ma khong trao doi du lieu voi server
            Return TableStatus.TABLE_NOT_BE_USED
        End If
        Dim status As Object = dTable.Rows(0)("Status")
        If status = 0 Then
            Return TableStatus.TABLE_NOT_BE_USED
        ElseIf status = 1 Then
            ' shopID is used only in this lookup; the TableNo query above filters on tableID
            ' alone. If no current transaction is found, the table counts as ready to use but with
            ' nothing to show.
            dTable = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(dbUtil, objCnn, tableID, 1, shopID)
            If dTable.Rows.Count = 0 Then Return TableStatus.TABLE_READY_TO_USE_BUT_NO_TRANSACTION_SHOW 'van chua co nguoi nao ngoi
            Dim transID As Integer
            ' A null TransactionID or ComputerID becomes 0 so that the following query can still
            ' be built; in that case it looks for a front row keyed 0/0.
            If IsDBNull(dTable.Rows(0)("TransactionID")) = False Then
                transID = dTable.Rows(0)("TransactionID")
            Else
                transID = 0
            End If
            Dim comID As Integer
            If IsDBNull(dTable.Rows(0)("ComputerID")) = False Then
                comID = dTable.Rows(0)("ComputerID")
            Else
                comID = 0
            End If
            sql = "Select HasOrder, NoPrintBillDetail, OpenTime, BeginTime From OrderTransactionFront Where TransactionID = " & CStr(transID) & " AND       " _
            & "ComputerID = " & CStr(comID)
            dTable = dbUtil.List(sql, objCnn)
            If dTable.Rows.Count = 0 Then Return TableStatus.TABLE_READY_TO_USE_BUT_NO_TRANSACTION_SHOW
            ' Or evaluates both comparisons, so the check works whether HasOrder comes back as a
            ' number or as a boolean. A transaction without orders is reported the same way as an
            ' empty table.
            If dTable.Rows(0)("HasOrder") = 0 Or dTable.Rows(0)("HasOrder") = False Then
                Return TableStatus.TABLE_READY_TO_USE_BUT_NO_TRANSACTION_SHOW
            Else  'Table dang co nguoi ngoi
                ' Once the transaction has orders, a NoPrintBillDetail value above 0 gives
                ' TABLE_BUSY; a value of 0 gives TABLE_READY_TO_USE.
                If dTable.Rows(0)("NoPrintBillDetail") > 0 Then Return TableStatus.TABLE_BUSY
                Return TableStatus.TABLE_READY_TO_USE
            End If
        ElseIf status = 2 Then
            Return TableStatus.TABLE_NEED_TO_CHECK
        ElseIf status = 3 Then
            Return TableStatus.TABLE_DIRTY
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the transaction row is missing. Otherwise it returns the stored
    ''' CurrentAccessComputer value, converted from the data row.
    ''' </summary>
    Public Shared Function GetCurrentAccessComputerInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim sql As String
        Dim dTable As DataTable
        sql = "Select CurrentAccessComputer From OrderTransactionFront Where TransactionID = " & CStr(transID) & " AND " _
        & "ComputerID = " & CStr(transComID)
        dTable = dbUtil.List(sql, objCnn)
        If dTable.Rows.Count = 0 Then Return 0
        Return dTable.Rows(0)("CurrentAccessComputer")
    End Function

End Class
