Option Explicit On

Imports System.Data
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil

''' <summary>
''' Holds no state: every method is Shared and takes the CDBUtil helper and an open MySqlConnection
''' from the caller, builds MySQL text by string concatenation, and hands it to dbUtil.List for
''' reads or dbUtil.sqlExecute for writes.
''' </summary>
Public Class DepositTransactionSQL
    ''' <summary>
    ''' Returns a shop's deposits in an inclusive date range, joined to their order, document type,
    ''' delivery detail, province and paying staff. depositStatus is spliced verbatim into an IN
    ''' clause, so the caller must pass a non-empty comma-separated list such as "1, 3".
    ''' </summary>
    Public Shared Function SearchListOfDepositByDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, ByVal endDate As Date, _
                                                 ByVal curShopID As Integer, ByVal langID As Integer, ByVal fSystemType As Integer, ByVal depositStatus As String, ByVal searchFromPickupDate As Boolean) As DataTable
        Dim condDepositDate As String
        Dim sql As String
        Dim condComputerID As String

        ' fSystemType picks which DocumentType rows may join. 0 keeps the rows with ComputerID 0,
        ' and 1 keeps the row for the computer that closed the order. Any other value adds no
        ' filter, so an order can come back once for each DocumentType row with its DocType and
        ' LangID 1.
        If fSystemType = 0 Then
            condComputerID = " AND dt.ComputerID = 0 "
        ElseIf fSystemType = 1 Then
            condComputerID = " AND dt.ComputerID = ot.CloseComputerID "
        Else
            condComputerID = ""
        End If

        ' Both bounds are inclusive. FormatDateForMySQL's result is concatenated with nothing
        ' around it, so it has to yield a complete SQL date literal.
        If searchFromPickupDate Then
            condDepositDate = " AND ddt.PickupDate >= " & FormatDateForMySQL(startDate) & " AND ddt.PickupDate <= " & FormatDateForMySQL(endDate)
        Else
            condDepositDate = " AND ddt.DepositDate >= " & FormatDateForMySQL(startDate) & " AND ddt.DepositDate <= " & FormatDateForMySQL(endDate)
        End If


        ' Only orders with a nonzero ReceiptYear and ReceiptMonth are listed. The INNER JOIN to
        ' OrderTransactionDeliveryDetail drops deposits that have no delivery row. The LEFT joins
        ' keep rows whose province or paying staff is missing, leaving ProvinceName and the staff
        ' columns null. Document type text is always taken for LangID 1, while province names
        ' follow langID.
        sql = "Select DocumentTypeHeader, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID, " _
                    & "ddt.*, s.StaffCode, s.StaffFirstName, s.StaffLastName, otd.MemberID, " _
                    & " otd.DeliveryAddress1, otd.DeliveryAddress2, otd.DeliveryCity, otd.DeliveryProvince, p.ProvinceName, otd.DeliveryZipCode, " _
                    & " otd.DeliveryTelephone, otd.DeliveryMobile, otd.DeliveryNote, ot.PaidTime, ot.PaidStaffID, ot.MemberDiscountID From OrderTransaction ot INNER JOIN DepositTransaction ddt ON ot.TransactionID = ddt.TransactionID AND ot.ComputerID = ddt.ComputerID " _
                    & " INNER JOIN DocumentType dt ON ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 " _
                    & " INNER JOIN OrderTransactionDeliveryDetail otd ON ot.TransactionID = otd.TransactionID AND ot.ComputerID = otd.ComputerID " _
                    & " LEFT OUTER JOIN Provinces p ON p.ProvinceID = otd.DeliveryProvince AND p.LangID = " & CStr(langID) _
                    & "  LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID" _
                    & " Where ddt.DepositStatus IN (" & depositStatus & ") AND " _
                    & " ot.ReceiptYear <> 0 AND ot.ReceiptMonth <> 0 AND " _
                    & " ot.ShopID = " & CStr(curShopID) & condDepositDate & condComputerID
        ' Rows are sorted by the same date column the filter used, then by receipt year, month and
        ' number within each date.
        If searchFromPickupDate Then
            sql = sql & "Order by PickupDate, ReceiptYear, ReceiptMonth, ReceiptID "
        Else
            sql = sql & "Order by DepositDate, ReceiptYear, ReceiptMonth, ReceiptID "
        End If
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Totals ordered quantities per date and product for a shop, in two halves joined by UNION.
    ''' The first half covers catalogued lines (ProductID not 0) and takes code and name from
    ''' Products. The second covers free-text lines (ProductID 0), with an empty code and
    ''' OtherProductName. The result columns take their names from the first SELECT, so
    ''' OtherProductName comes back as ProductName and the final ORDER BY sorts both halves
    ''' together. For example, two deposits on the same date, each with 2 of product 5 and the same
    ''' ProductSetType, give one row with TotalAmount 4.
    ''' </summary>
    Public Shared Function SearchListOfDepositByProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, ByVal endDate As Date, _
                            ByVal curShopID As Integer, ByVal depositStatus As String, ByVal searchFromPickupDate As Boolean) As DataTable
        Dim condDepositDate As String
        Dim sql As String
        Dim viewDate As String
        Dim discountSQL As String

        ' The date column used in the filter is also selected as ViewDate and used for grouping,
        ' so each bucket is a date that passed the range test.
        If searchFromPickupDate Then
            condDepositDate = " AND PickupDate >= " & FormatDateForMySQL(startDate) & " AND PickupDate <= " & FormatDateForMySQL(endDate)
        Else
            condDepositDate = " AND DepositDate >= " & FormatDateForMySQL(startDate) & " AND DepositDate <= " & FormatDateForMySQL(endDate)
        End If
        If searchFromPickupDate Then
            viewDate = "PickupDate"
        Else
            viewDate = "DepositDate"
        End If
        ' discountSQL becomes "14, 15, 16", and lines with any of these ProductSetType values are
        ' left out of both halves.
        discountSQL = CStr(14) & ", " _
                        & CStr(15) & ", " _
                        & CStr(16)
        sql = "Select " & viewDate & " as ViewDate, p.ProductID, p.ProductCode, p.ProductName, " _
                    & "od.ProductSetType, Sum(od.Amount) as TotalAmount From DepositTransaction ot, DepositOrderDetail od, Products p" _
                    & " Where ot.DepositStatus IN (" & depositStatus & ") AND" _
                    & " od.ProductSetType NOT IN (" & discountSQL & ") AND " _
                    & " ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID AND" _
                    & " od.ProductID = p.ProductID AND " _
                    & " od.ProductID <> 0 AND" _
                    & " ot.ShopID = " & CStr(curShopID) & condDepositDate _
                    & " Group By " & viewDate & ", p.ProductID, p.ProductCode, p.ProductName, od.ProductSetType " _
                    & " UNION " _
                    & "Select " & viewDate & " as ViewDate, od.ProductID, '' as ProductCode, od.OtherProductName, " _
                    & "od.ProductSetType, Sum(od.Amount) as TotalAmount From DepositTransaction ot, DepositOrderDetail od" _
                    & " Where ot.DepositStatus IN (" & depositStatus & ") AND" _
                    & " od.ProductSetType NOT IN (" & discountSQL & ") AND " _
                    & " ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID AND" _
                    & " od.ProductID = 0 AND" _
                    & " ot.ShopID = " & CStr(curShopID) & condDepositDate _
                    & " Group By " & viewDate & ", od.ProductID, od.OtherProductName, od.ProductSetType " _
                    & "Order by ViewDate, ProductCode, ProductName "
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Runs the same projection and joins as SearchListOfDepositByDate for one transaction, keyed
    ''' by TransactionID and ComputerID. There is no status, shop, date or receipt filter here, so a
    ''' deposit whose order has no receipt number is still returned. The fSystemType rule is the
    ''' same as in the search.
    ''' </summary>
    Public Shared Function GetDepositTransactionFullDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal depositTransID As Integer, _
                                                    ByVal depositComID As Integer, ByVal langID As Integer, ByVal fSystemType As Integer) As DataTable
        Dim sql As String
        Dim condComputerID As String
        If fSystemType = 0 Then
            condComputerID = " AND dt.ComputerID = 0 "
        ElseIf fSystemType = 1 Then
            condComputerID = " AND dt.ComputerID = ot.CloseComputerID "
        Else
            condComputerID = ""
        End If

        sql = "Select DocumentTypeHeader, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID, " _
                & " ddt.*, s.StaffCode, s.StaffFirstName, s.StaffLastName, otd.MemberID, " _
                & " otd.DeliveryAddress1, otd.DeliveryAddress2, otd.DeliveryCity, otd.DeliveryProvince, p.ProvinceName, otd.DeliveryZipCode, " _
                & " otd.DeliveryTelephone, otd.DeliveryMobile, otd.DeliveryNote, ot.PaidTime, ot.PaidStaffID, ot.MemberDiscountID From OrderTransaction ot INNER JOIN DepositTransaction ddt ON ot.TransactionID = ddt.TransactionID AND ot.ComputerID = ddt.ComputerID " _
                & " INNER JOIN DocumentType dt ON ot.DocType = dt.DocumentTypeID AND dt.LangID = 1 " _
                & " INNER JOIN OrderTransactionDeliveryDetail otd ON ot.TransactionID = otd.TransactionID AND ot.ComputerID = otd.ComputerID " _
                & " LEFT OUTER JOIN Provinces p ON p.ProvinceID = otd.DeliveryProvince AND p.LangID = " & CStr(langID) _
                & "  LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID" _
                & " Where ot.TransactionID = " & CStr(depositTransID) _
                & " AND ot.ComputerID = " & CStr(depositComID) & condComputerID
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Finds orders that were created from a deposit through their FromDepositTransactionID and
    ''' FromDepositComputerID. AddNewTransactionFromDepositTransaction writes these keys into
    ''' OrderTransactionFront. The trailing space in each table name is needed because the Where
    ''' text that follows has no leading space.
    ''' </summary>
    Public Shared Function GetTransactionFromDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal depositTransID As Integer, _
                                ByVal depositComID As Integer, ByVal searchInTempTable As Boolean) As DataTable
        Dim sql As String
        Dim otName As String

        If searchInTempTable Then
            otName = "OrderTransactionFront "
        Else
            otName = "OrderTransaction "
        End If

        sql = "Select * From " & otName _
                    & "Where FromDepositTransactionID = " & CStr(depositTransID) _
                    & " AND FromDepositComputerID = " & CStr(depositComID)
        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Copies a deposit into a new open order in the front tables, all within objTrans, so the
    ''' caller decides whether to commit or roll back. The steps are: work out an amount discount,
    ''' copy the header, copy the detail lines, re-enable discounts where prices differ, set print
    ''' status, copy the comment links, product links and vouchers, retag ProductSetType, and
    ''' finally link the deposit to the new order. The outcome is carried by the written rows and by
    ''' hasToRefreshDiscount, not by the Integer return. openTime is concatenated raw, so it must be
    ''' a complete SQL literal.
    ''' </summary>
    Public Shared Function AddNewTransactionFromDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                        ByVal newTransID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal fromComID As Integer, ByVal saleMode As Integer, _
                        ByVal saleDate As DateTime, ByVal openTime As String, ByVal depositTransID As Integer, ByVal depositComID As Integer, ByVal discountAllow As Integer, _
                        ByVal addOrderStatus As Integer, ByVal printToKitchen As Integer, ByRef hasToRefreshDiscount As Boolean) As Integer
        Dim i As Integer, j As Integer
        Dim sql As String
        Dim orderID As String
        Dim updatePrintStatus As Integer
        Dim dt As DataTable
        Dim otherPercentDiscount As Decimal

        hasToRefreshDiscount = False

        ' An aggregate without GROUP BY returns one row, holding NULL when no discount rows match.
        ' That NULL is turned into 0 before the conversion. For example, matching DiscountPrice
        ' rows of 20.5 and 9.5 give 30, which the header insert writes into OtherAmountDiscount.
        sql = "Select Sum(DiscountPrice) as EachProductDiscount From DepositOrderPromotionDiscountDetail" _
                 & " Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositComID) _
                 & " AND DiscountNo = 99 AND TypeID = " & CStr(6)
        dt = dbUtil.List(sql, objCnn, objTrans)
        If dt.Rows.Count <> 0 Then
            If IsDBNull(dt.Rows(0).Item("EachProductDiscount")) Then
                dt.Rows(0).Item("EachProductDiscount") = 0
            End If
            otherPercentDiscount = CDec(dt.Rows(0).Item("EachProductDiscount"))
        Else
            otherPercentDiscount = 0
        End If

        ' INSERT...SELECT takes the name and shop from DepositTransaction, and the customer count,
        ' member and staff discounts, price groups, percent discount and note from the deposit's
        ' OrderTransaction row with the same keys. If that pair of rows does not exist, nothing is
        ' inserted and no error is raised. TransactionStatusID is written as 1. The FromDeposit
        ' keys are what GetTransactionFromDepositTransaction later searches on.
        sql = "Insert INTO OrderTransactionFront(TransactionID, ComputerID, OpenStaffID, " _
                & " OpenTime, TransactionName, TransactionStatusID, SaleMode, NoCustomer, SaleDate, ShopID, MemberDiscountID, MemberPriceGroupID, " _
                & " StaffDiscountID, StaffPriceGroupID, OtherPercentDiscount, OtherAmountDiscount, TransactionNote, " _
                & " FromDepositTransactionID, FromDepositComputerID) Select " _
                & CStr(newTransID) & ", " _
                & CStr(transComID) & ", " _
                & CStr(staffID) & ", " _
                & openTime & ", ddt.TransactionName, " _
                & CStr(1) & ", " _
                & CStr(saleMode) & ", ot.NoCustomer, " _
                & FormatDateForMySQL(saleDate) & ", ddt.ShopID, ot.MemberDiscountID, ot.MemberPriceGroupID, ot.StaffDiscountID, ot.StaffPriceGroupID, ot.OtherPercentDiscount, " _
                & CStr(otherPercentDiscount) & ", ot.TransactionNote, " _
                & CStr(depositTransID) & ", " _
                & CStr(depositComID) & " From DepositTransaction ddt, OrderTransaction ot Where ot.TransactionID = " _
                & CStr(depositTransID) & " AND ot.ComputerID = " & CStr(depositComID) _
                & " AND ddt.TransactionID = ot.TransactionID AND " _
                & " ddt.ComputerID = ot.ComputerID "

        dbUtil.sqlExecute(sql, objCnn, objTrans)

        ' Each DepositOrderDetail row becomes one OrderDetailFront row whose OrderDetailID equals
        ' the DepositOrderID. The link copies and IN lists below use deposit-side IDs and rely on
        ' this equality to reach the new rows. RetailPrice is a per-unit price: TotalRetailPrice
        ' 300 with Amount 3 gives 100. OrderTableID is 0, and openTime is reused as
        ' SubmitOrderDateTime.
        sql = "Insert INTO OrderDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductSetType, " _
                 & "  OrderStatusID, SaleMode, Amount, Price, RetailPrice, MinimumPrice, Comment, OtherFoodName, OtherProductGroupID, " _
                 & "  DiscountAllow, LastTransactionID, LastComputerID, PrinterID, PrintGroup, " _
                 & "  PromotionPriceID, PromotionNPriceID, OrderStaffID, OrderComputerID, OrderTableID, " _
                 & "  SubmitOrderDateTime, VoidStaffID, VATType,  HasServiceCharge) SELECT DepositOrderID, " _
                 & CStr(newTransID) & ", " _
                 & CStr(transComID) & ", ProductID, ProductSetType, " _
                 & CStr(addOrderStatus) & "," _
                 & CStr(saleMode) & ", Amount, Price, TotalRetailPrice/Amount, 0, '', OtherProductName, " _
                 & "  0, " & CStr(discountAllow) & ", 0, 0, '', 0, PromotionPriceID, PromotionNPriceID, " _
                 & CStr(staffID) & ", " & CStr(fromComID) & ", 0, " & openTime & ", VoidStaffID, VATType, HasServiceCharge FROM DepositOrderDetail od Where TransactionID = " & CStr(depositTransID) _
                 & " AND ComputerID = " & CStr(depositComID)

        dbUtil.sqlExecute(sql, objCnn, objTrans)

        ' Any deposit line whose SalePrice differs from its TotalPrice sets hasToRefreshDiscount.
        ' When the caller passed discountAllow 0, these lines are switched back to DiscountAllow
        ' 1. IDs 4 and 7 build "4, 7, ", and Mid with Len minus 2 trims that to "4, 7".
        sql = "Select DepositOrderID FROM DepositOrderDetail Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositComID) _
                        & " AND SalePrice <> TotalPrice "
        dt = dbUtil.List(sql, objCnn, objTrans)

        If dt.Rows.Count > 0 Then
            hasToRefreshDiscount = True
            If discountAllow = 0 Then
                orderID = ""
                For i = 0 To dt.Rows.Count - 1
                    orderID = orderID & dt.Rows(i).Item("DepositOrderID") & ", "
                Next
                If orderID <> "" Then
                    sql = "Update OrderDetailFront Set DiscountAllow = 1 Where TransactionID = " & CStr(newTransID) & " And ComputerID = " & CStr(transComID) _
                            & " AND OrderDetailID IN (" & Mid(orderID, 1, Len(orderID) - 2) & ")"
                    dbUtil.sqlExecute(sql, objCnn, objTrans)
                End If

            End If
        End If

        ' PrintStatus is not in the detail insert's column list, so these two updates work on the
        ' column's default. Rows at 0 or 3 end at 3, rows at 1 or 2 end at 2, and any other value
        ' is left alone. The two row sets do not overlap, so the order of the updates does not
        ' change the result.
        updatePrintStatus = 3
        j = 2

        sql = "Update OrderDetailFront Set PrintStatus = " & CStr(updatePrintStatus) _
                                          & " Where TransactionID = " & CStr(newTransID) & " AND ComputerID = " & CStr(transComID) _
                                          & " AND PrintStatus IN (3,0)"
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        sql = "Update OrderDetailFront Set PrintStatus = " & CStr(j) _
                                           & " Where TransactionID = " & CStr(newTransID) & " AND ComputerID = " & CStr(transComID) _
                                           & " AND PrintStatus IN (1,2)"
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        ' Comment links keep their deposit-side OrderDetailID, which matches the copied detail
        ' rows because those rows kept DepositOrderID.
        sql = "Insert INTO OrderCommentLinkFront(OrderDetailID, TransactionID, ComputerID, ProductID, ProductCode, Amount, ProductSetType, " _
                & " ShopID, CommentForOrderID) SELECT OrderDetailID, " _
                & CStr(newTransID) & ", " _
                & CStr(transComID) & ", ProductID, ProductCode, Amount, ProductSetType, ShopID, CommentForOrderID FROM DepositOrderCommentDetailLink Where TransactionID = " & CStr(depositTransID) _
                & " AND ComputerID = " & CStr(depositComID)
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        sql = "Insert INTO OrderProductSetLinkDetailFront(OrderDetailID, TransactionID, ComputerID, ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT, PGroupID, SetGroupNo, AmountInFlexiblePerUnit) SELECT OrderDetailID, " _
                & CStr(newTransID) & ", " _
                & CStr(transComID) & ", ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT, PGroupID, SetGroupNo, AmountInFlexiblePerUnit FROM DepositOrderProductLinkDetail Where TransactionID = " & CStr(depositTransID) _
                & " AND ComputerID = " & CStr(depositComID)
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        ' VoucherComputerID is set to depositComID for every copied voucher, not read from
        ' DepositPayByvoucher.
        sql = "Insert INTO PayByVoucherFront(TransactionID, ComputerID, VoucherID, VoucherTypeID, VoucherComputerID, CouponVoucherNo, ReferenceNo," _
                & " AuthorizeStaffID, AuthorizeReason, OriginalAmount, UsedAmount, IsSale, PriceGroupID, TypeID) SELECT " _
                & CStr(newTransID) & ", " _
                & CStr(transComID) & ", VoucherID, VoucherTypeID, " _
                & CStr(depositComID) & ", CouponVoucherNo, ReferenceNo, AuthorizeStaffID, AuthorizeReason, OriginalAmount, UsedAmount, IsSale, PriceGroupID, TypeID FROM DepositPayByvoucher Where TransactionID = " & CStr(depositTransID) _
                & " AND ComputerID = " & CStr(depositComID)
        dbUtil.sqlExecute(sql, objCnn, objTrans)

        'Start Set ProductSetType for ServiceChargeLink
        sql = "Select OrderDetailID, ProductSetType From DepositOrderCommentDetailLink Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositComID) _
                        & " AND ProductSetType = " & CStr(15)
        ' Collects the OrderDetailIDs from the deposit comment links whose ProductSetType is 15,
        ' and gives the matching new detail rows that same type. If there are none, no update
        ' runs.
        dt = dbUtil.List(sql, objCnn, objTrans)
        orderID = ""
        For i = 0 To dt.Rows.Count - 1
            orderID = orderID & dt.Rows(i).Item("OrderDetailID") & ", "
        Next
        If orderID <> "" Then
            orderID = Mid(orderID, 1, Len(orderID) - 2)
            sql = "Update OrderDetailFront Set ProductSetType = " & CStr(15) & " Where TransactionID = " & CStr(newTransID) _
                        & " AND ComputerID = " & CStr(transComID) & " AND OrderDetailID IN (" & orderID & ")"
            dbUtil.sqlExecute(sql, objCnn, objTrans)
        End If
        'End Set ProductSetType for ServiceChargeLink

        'Start Set ProductSetType for FullDepositLink
        sql = "Select OrderDetailID From DepositOrderProductLinkDetail Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositComID)
        ' No type filter is used here: every OrderDetailID in the deposit's product link detail is
        ' retagged to -6. Repeated IDs in the IN list do no harm.
        dt = dbUtil.List(sql, objCnn, objTrans)
        orderID = ""
        For i = 0 To dt.Rows.Count - 1
            orderID = orderID & dt.Rows(i).Item("OrderDetailID") & ", "
        Next
        If orderID <> "" Then
            orderID = Mid(orderID, 1, Len(orderID) - 2)
            sql = "Update OrderDetailFront Set ProductSetType = " & CStr(-6) & " Where TransactionID = " & CStr(newTransID) _
                        & " AND ComputerID = " & CStr(transComID) & " AND OrderDetailID IN (" & orderID & ")"
            dbUtil.sqlExecute(sql, objCnn, objTrans)
        End If
        'End Set ProductSetType for FullDepositLink

        sql = "Update DepositTransaction Set DepositStatus = " & CStr(3) _
                  & ", UpdateStaffID = " & CStr(staffID) & ", UpdateDate = " & openTime _
                  & ", DepositToTransactionID = " & CStr(newTransID) & ", DepositToComputerID = " & CStr(transComID) _
                  & " Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositComID)
        ' This runs last in the transaction. It writes status 3 to the deposit and points
        ' DepositToTransactionID and DepositToComputerID at the new order.
        ' SetDepositTransactionStatus with isResetDepositToTransaction True clears those two
        ' fields again.
        dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' viewDate must already be a SQL date literal. The test is exact equality, not a range.
    ''' Count(*) always yields one row, so Rows(0) exists, and its value is converted implicitly to
    ''' the Integer result.
    ''' </summary>
    Public Shared Function NumberOfDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal isFromPickupDate As Boolean, _
                                               ByVal viewDate As String, ByVal shopID As Integer, ByVal depositStatus As String) As Integer
        Dim condDate As String
        If isFromPickupDate Then
            condDate = " AND PickupDate = " & viewDate
        Else
            condDate = " AND DepositDate = " & viewDate
        End If
        Dim sql As String = " Select Count(*) as NumberOfDeposit " _
                                   & " From DepositTransaction " _
                                   & " Where DepositStatus IN (" & depositStatus & ")" _
                                   & " AND ShopID = " & CStr(shopID) & condDate
        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        Return dt.Rows(0).Item("NumberOfDeposit")
    End Function

    ''' <summary>
    ''' Sets the front order's TransactionStatusID to 4, records the void staff and time, and zeroes
    ''' the FromDeposit keys, after which GetTransactionFromDepositTransaction no longer finds the
    ''' order. This runs outside any transaction. updateDate is concatenated raw.
    ''' </summary>
    Public Shared Function ReSetFromtDepositTransactionInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                        ByVal updateStaffID As Integer, ByVal updateDate As String) As Integer
        Dim sql As String

        sql = "Update OrderTransactionFront Set TransactionStatusID = " & CStr(4) _
                  & ", VoidStaffID = " & CStr(updateStaffID) & ", VoidTime = " & updateDate _
                  & ", FromDepositTransactionID = 0, FromDepositComputerID = 0 " _
                  & " Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID)
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Writes a new status and update stamp for one deposit. When isResetDepositToTransaction is
    ''' True, it also zeroes the link fields set by AddNewTransactionFromDepositTransaction. The
    ''' single space in the other branch keeps Where separated from UpdateDate.
    ''' </summary>
    Public Shared Function SetDepositTransactionStatus(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal depositTransID As Integer, ByVal depositTransComID As Integer, _
                        ByVal depositStatus As Integer, ByVal updateStaffID As Integer, ByVal updateDate As String, ByVal isResetDepositToTransaction As Boolean) As Integer
        Dim sql As String
        Dim sqlReset As String

        If isResetDepositToTransaction Then
            sqlReset = ", DepositToTransactionID = 0, DepositToComputerID = 0 "
        Else
            sqlReset = " "
        End If
        sql = "Update DepositTransaction Set DepositStatus = " & CStr(depositStatus) _
                 & ", UpdateStaffID = " & CStr(updateStaffID) & ", UpdateDate = " & updateDate & sqlReset _
                 & " Where TransactionID = " & CStr(depositTransID) & " AND ComputerID = " & CStr(depositTransComID)
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Flips the sign of OrderStatusID on every line of the front order except lines with
    ''' depositProductID. Calling it with True and then with False restores the original values: 2
    ''' and 90 become -2 and -90, then 2 and 90 again. Lines with status 0 match neither filter and
    ''' never change.
    ''' </summary>
    Public Shared Function SetOrderStatusInOrderDetailForDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                        ByVal forDepositTransaction As Boolean, ByVal depositProductID As Integer) As Integer
        Dim OStatus As String
        Dim sql As String
        If forDepositTransaction Then
            OStatus = " AND OrderStatusID > 0 " ' Means cancel from pickup and has to set it to -1 * current status, to revert PickupStatus
        Else
            OStatus = " AND OrderStatusID < 0 " ' IF not from OrderTransactionCancel from DepositTransaction and Pickup has to set it to positive status, eg. -90 to 90 to revert pickup status
        End If
        sql = "Update OrderDetailFront Set OrderStatusID = -1 * OrderStatusID " _
                  & " Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID) & " AND ProductID <> " & CStr(depositProductID) _
                  & OStatus
        dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' resetOrderID goes straight into an IN list, so it must be a non-empty comma-separated ID
    ''' list in the same "4, 7" form that AddNewTransactionFromDepositTransaction builds.
    ''' </summary>
    Public Shared Function ResetSetProductSetTypeForDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                        ByVal resetOrderID As String, ByVal setToProductSetType As Integer) As Integer
        Dim sql As String

        sql = "Update OrderDetailFront Set ProductSetType = " & CStr(setToProductSetType) _
                         & " Where TransactionID = " & CStr(transID) _
                         & " AND ComputerID = " & CStr(transComID) _
                         & " AND OrderDetailID IN (" & resetOrderID & ") "
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Deleting first and then inserting makes this act as a replace for the TransactionID and
    ''' ComputerID pair. The two statements share no transaction, so if the insert fails the old row
    ''' is already gone. Status is written as 1. The date and time arguments must be SQL literals.
    ''' The two free-text fields go through ReplaceSuitableStringForSQL before quoting. The insert
    ''' stamp is written to both the insert and update columns, and ReferenceNo starts empty.
    ''' </summary>
    Public Shared Function InsertNewDepositTransactionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                ByVal transName As String, ByVal depositDate As String, ByVal pickupDate As String, ByVal pickupTime As String, ByVal shopID As Integer, _
                ByVal salePrice As Decimal, ByVal depositPrice As Decimal, ByVal transExcludeVAT As Decimal, _
                ByVal serviceCharge As Decimal, ByVal serviceChargeVAT As Decimal, ByVal otherIncome As Decimal, ByVal otherIncomeVAT As Decimal, _
                ByVal vatPercent As Decimal, ByVal serviceChargePercent As Decimal, ByVal memberID As Integer, ByVal depositNote As String, _
                ByVal canDiscountWhenPickup As Integer, ByVal insertStaffID As Integer, ByVal insertDate As String) As Integer
        Dim sql As String

        sql = "Delete From DepositTransaction Where TransactionID = " & CStr(transID) & " AND ComputerID = " & CStr(transComID)

        dbUtil.sqlExecute(sql, objCnn)

        sql = "Insert INTO DepositTransaction(TransactionID, ComputerID, Depositstatus, TransactionName, DepositDate, PickupDate, PickupTime, ShopID, SalePrice, DepositPrice, " _
                                   & "TransactionExcludeVAT, ServiceCharge, ServiceChargeVAT, OtherIncome, OtherIncomeVAT, VATPercent, ServiceChargePercent, " _
                                   & "MemberID, TransactionNote, CanDiscountWhenPickup, InsertDate, InsertStaffID, UpdateDate, UpdateStaffID, ReferenceNo) " _
                                   & "VALUES(" & CStr(transID) & ", " & CStr(transComID) & ", " & CStr(1) & ", " _
                                   & "'" & ReplaceSuitableStringForSQL(transName) & "', " & depositDate & ", " & pickupDate _
                                   & ", " & pickupTime & ", " & CStr(shopID) & ", " & CStr(salePrice) & ", " & CStr(depositPrice) & ", " _
                                   & CStr(transExcludeVAT) & ", " & CStr(serviceCharge) & ", " & CStr(serviceChargeVAT) & ", " _
                                   & CStr(otherIncome) & ", " & CStr(otherIncomeVAT) & ", " & CStr(vatPercent) & ", " _
                                   & CStr(serviceChargePercent) & ", " & CStr(memberID) & ", " _
                                   & "'" & ReplaceSuitableStringForSQL(depositNote) & "', " & CStr(canDiscountWhenPickup) & ", " _
                                   & insertDate & ", " & CStr(insertStaffID) & ", " & insertDate _
                                   & ", " & CStr(insertStaffID) & ", '') "

        dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Returns True when at least one deposit for the shop with status 1 or 3 has a PickupDate
    ''' exactly equal to the pickupDate literal. The count query always returns one row, so the
    ''' zero-row branch is only a fallback.
    ''' </summary>
    Public Shared Function HasNotPickupDepositTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal pickupDate As String) As Boolean
        Dim sql As String = " Select Count(*) as NumberOfDeposit " _
                                   & " From DepositTransaction " _
                                   & " Where DepositStatus IN (" & CStr(1) & ", " & CStr(3) & ")" _
                                   & " AND ShopID = " & CStr(shopID) _
                                   & " AND PickupDate = " & pickupDate
        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        If dt.Rows.Count = 0 Then
            Return False
        Else
            If dt.Rows(0).Item("NumberOfDeposit") = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

End Class
