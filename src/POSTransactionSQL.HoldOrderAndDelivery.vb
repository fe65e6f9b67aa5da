' Builds and runs MySQL queries for front-of-shop screens: held orders, delivery orders, table
' lookup, customer counts, transaction reference numbers and closing old sessions. Every method is
' Shared and takes a CDBUtil plus an open MySqlConnection. Each builds SQL text by concatenation
' and passes it to dbUtil.List for reads or dbUtil.sqlExecute for writes. Filters such as sale
' date, status lists, sale modes and sort order go into the SQL as raw fragments, so callers must
' pass text already in SQL form, for example a date literal or a comma-separated list of integers.
' GetDeliveryTransactionDetail is the one method that keeps state between its own steps: it
' creates a working table, fills it, reads it and drops it.
#Region "Imports"

Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSInventoryAtFront.clsInventoryAtFront
Imports POSInventoryStockCardModule


#End Region

Partial Class POSTransactionSQL

#Region "Get order detail for prepare food (Order Detail and Comment)"

#Region "Get order detail from comment ID (for Comment line running number)"

    ''' <summary>
    ''' Finds the order line that a comment line belongs to. The OrderCommentLinkFront row keyed by
    ''' commentOrderID points through CommentForOrderID to the commented order detail. The first
    ''' SELECT takes the name from Products. The second covers lines with ProductID = 0, which have
    ''' no product row and use OtherFoodName instead. In a UNION the column names come from the
    ''' first SELECT, so the free-text name is also returned under ProductName. UNION also drops
    ''' rows that are exact duplicates.
    ''' </summary>
    Public Shared Function GetOrderDetailFromCommentID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal commentOrderID As Integer) As DataTable
        Dim strSql As String
        strSql = "Select od.TransactionID, od.ComputerID, od.OrderDetailID, od.Amount, p.ProductName, od.Comment " & _
                      "From OrderCommentLinkFront oc, OrderDetailFront od, Products p Where oc.TransactionID = " & transID & " AND oc.ComputerID = " & transComID & _
                            " AND  oc.OrderDetailID = " & commentOrderID & _
                            " AND oc.TransactionID = od.TransactionID AND  oc.ComputerID = od.ComputerID AND oc.CommentForOrderID = od.OrderDetailID" & _
                            " AND  od.ProductID = p.ProductID " & _
                      " UNION " & _
                    "Select od.TransactionID, od.ComputerID, od.OrderDetailID, od.Amount, OtherFoodName, od.Comment " & _
                      "From OrderCommentLinkFront oc, OrderDetailFront od Where oc.TransactionID = " & transID & " AND oc.ComputerID = " & transComID & _
                            " AND  oc.OrderDetailID = " & commentOrderID & _
                            " AND oc.TransactionID = od.TransactionID AND  oc.ComputerID = od.ComputerID AND oc.CommentForOrderID = od.OrderDetailID" & _
                            " AND  od.ProductID = 0 "
        Return dbUtil.List(strSql, objCnn)

    End Function

#End Region

#End Region

#Region "Combine Table"

#Region "Search for table name"

    ''' <summary>
    ''' Matches the exact table name within zones of the given shop and skips deleted tables. Select
    ''' * over both tables returns the columns of TableNo and TableZone, so ZoneID appears twice. If
    ''' the same name exists in more than one zone of the shop, several rows come back.
    ''' </summary>
    Public Shared Function SearchForTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String, ByVal shopID As Integer) As DataTable
        Dim strSql As String
        strSql = "Select * From TableNo t, TableZone tz Where TableName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(tableName) & "' AND t.ZoneID = tz.ZoneID AND " & _
                  "  tz.ShopID = " & shopID & " AND t.Deleted = 0 "
        Return dbUtil.List(strSql, objCnn)
    End Function
    ''' <summary>
    ''' Returns the zone of a table, or 0 when no TableNo row has that ID.
    ''' </summary>
    Public Shared Function GetTableZoneIDFromTableID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As Integer
        Dim dtZone As DataTable
        Dim strSql As String
        strSql = "Select ZoneID From TableNo Where TableID = " & tableID
        dtZone = dbUtil.List(strSql, objCnn)
        If dtZone.Rows.Count = 0 Then
            Return 0
        Else
            Return dtZone.Rows(0)("ZoneID")
        End If
    End Function

#End Region

#End Region

#Region "Find total number of customer in shop"

    ''' <summary>
    ''' Adds two customer counts for one shop and sale date. The first is closed transactions in
    ''' OrderTransaction with status 2 and a receipt. The second is open front transactions with
    ''' status 1 or 9 and no receipt (ReceiptID = 0). The two ByRef outputs receive each part. For
    ''' example, 12 closed and 5 open gives outputs 12 and 5, and the method returns 17. saleDate
    ''' goes into the SQL unquoted, so it must already be a valid SQL date literal.
    ''' </summary>
    Public Shared Function GetTotalNumberOfCustomerInShop(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, _
                                                          ByVal saleDate As String, ByRef noCustomerInTransaction As Integer, ByRef noCustomerInFront As Integer) As Integer
        noCustomerInTransaction = 0
        noCustomerInFront = 0
        Dim dtResult As DataTable

        Dim noCustomer As Integer
        Dim strSql As String
        Dim strStatus As String = "2"
        strSql = "Select Sum(NoCustomer) as TotalCustomer From OrderTransaction Where ShopID = " & shopID & " AND SaleDate = " & saleDate & _
                 " AND TransactionStatusID IN (" & strStatus & _
                 ") AND ReceiptID <> 0 "
        dtResult = dbUtil.List(strSql, objCnn)
        ' A SUM over no matching rows still returns one row holding NULL. The IsDBNull check is
        ' therefore what turns an empty day into 0.
        If dtResult.Rows.Count = 0 Then
            noCustomerInTransaction = 0
        Else
            If IsDBNull(dtResult.Rows(0)("TotalCustomer")) Then
                noCustomerInTransaction = 0
            Else
                noCustomerInTransaction = dtResult.Rows(0)("TotalCustomer")
            End If
        End If
        ' The same variable is reused for the front query's status list, which becomes "1, 9".
        strStatus = "1" & ", " & "9"
        strSql = "Select Sum(NoCustomer) as TotalCustomer From OrderTransactionFront Where ShopID = " & shopID & " AND SaleDate = " & saleDate & _
                 " AND TransactionStatusID IN (" & strStatus & _
                 ") AND ReceiptID = 0 "
        dtResult = dbUtil.List(strSql, objCnn)
        If dtResult.Rows.Count = 0 Then
            noCustomerInFront = 0
        Else
            If IsDBNull(dtResult.Rows(0)("TotalCustomer")) Then
                noCustomerInFront = 0
            Else
                noCustomerInFront = dtResult.Rows(0)("TotalCustomer")
            End If
        End If

        noCustomer = noCustomerInTransaction + noCustomerInFront
        Return noCustomer

    End Function

#End Region

#Region "Get hold order"
    ''' <summary>
    ''' Lists held (open) front transactions with their order totals, after first deleting stale
    ''' empty ones. transStatus, saleMode, APISaleType and the additional-type lists are
    ''' comma-separated values placed inside IN (...). orderBy is raw ORDER BY text.
    ''' </summary>
    Public Shared Function GetHoldOrder(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, _
                                        ByVal transStatus As String, ByVal saleMode As String, ByVal isForTransactionFromDeposit As Boolean, _
                                         ByVal fromComID As Integer, ByVal specificTransactionAdditionalType As String, _
                                         ByVal notIncludeTransactionAdditionalType As String, _
                                         ByVal isForOrderWebAPI As Boolean, ByVal APISaleType As String, ByVal orderBy As String) As DataTable
        Dim strSql As String
        Dim strFromDeposit As String
        Dim strJoinForDeposit As String
        Dim strSelectForDeposit As String
        Dim strAddComputerID As String
        ' Despite its name, strAddComputerID collects every optional WHERE filter. These are the
        ' computer filter and the include or exclude lists of TransactionAdditionalType.
        If fromComID > 0 Then
            strAddComputerID = " AND ot.ComputerID = " & fromComID & " "
        Else
            strAddComputerID = " "
        End If
        If specificTransactionAdditionalType <> "" Then
            strAddComputerID = strAddComputerID & " AND ot.TransactionAdditionalType IN (" & specificTransactionAdditionalType & ")"
        End If
        If notIncludeTransactionAdditionalType <> "" Then
            strAddComputerID = strAddComputerID & " AND ot.TransactionAdditionalType NOT IN (" & notIncludeTransactionAdditionalType & ")"
        End If
        ' In deposit mode, the inner JOIN keeps only transactions that have a matching
        ' DepositTransaction row. Otherwise the constants 0 keep the same column set, so callers
        ' can read DepositSalePrice and DepositPrice in either mode.
        If isForTransactionFromDeposit = True Then
            strFromDeposit = "AND ot.FromDepositTransactionID <> 0 "
            strSelectForDeposit = ", ddt.SalePrice as DepositSalePrice, ddt.DepositPrice "
            strJoinForDeposit = " JOIN DepositTransaction ddt ON ot.FromDepositTransactionID = ddt.TransactionID AND ot.FromDepositComputerID = ddt.ComputerID "
        Else
            strFromDeposit = "AND ot.FromDepositTransactionID = 0 "
            strSelectForDeposit = ", 0 as DepositSalePrice, 0 as DepositPrice "
            strJoinForDeposit = " "
        End If
        Dim strForTransactionAPI As String
        Dim strJoinForTransactionAPI As String
        Dim strGroupForTransactionAPI As String
        Dim strMoreSelect As String
        ' The API columns are selected without aggregation, so they must also be added to GROUP
        ' BY. The inner JOIN limits results to transactions that have an API row of the requested
        ' sale types.
        If isForOrderWebAPI = True Then
            strMoreSelect = ", oa.OrderAPIStatus, oa.APISaleType, oa.PickUpTime "
            strJoinForTransactionAPI = " JOIN OrderTransactionOrderAPIFront oa ON ot.TransactionID = oa.TransactionID AND ot.ComputerID = oa.ComputerID" & _
                                            " AND  oa.APISaleType IN (" & APISaleType & ") "

            strGroupForTransactionAPI = ", oa.OrderAPIStatus, oa.APISaleType, oa.PickUpTime "
        Else
            strMoreSelect = ""
            strJoinForTransactionAPI = ""
            strGroupForTransactionAPI = ""
        End If

        ' Side effect of listing: deletes front transactions with matching status and sale mode
        ' that come from an earlier sale date and have HasOrder = 0. Stale empty holds are removed
        ' before the list is read.
        strSql = "Delete From OrderTransactionFront Where ShopID = " & shopID & " AND TransactionStatusID IN (" & transStatus & _
                        ") AND HasOrder = 0 AND SaleMode IN (" & saleMode & _
                        ") AND  SaleDate < " & saleDate
        dbUtil.sqlExecute(strSql, objCnn)

        ' LEFT joins keep transactions that have no order lines; for those the Sum columns come
        ' back NULL. Each order line is joined to its price-calculation rows through OrderID.
        ' SalePrice and TotalAmount come from OrderDetailPriceCalculateTemp, while
        ' OrderRetailPrice is worked out from the detail lines as Price times Amount.
        strSql = " Select ot.TransactionID, ot.ComputerID, ot.TransactionName, ot.QueueName, ot.ReferenceNo, c.ComputerName, ot.MemberDiscountID, " & _
                 " ot.NoCustomer, ot.SaleDate, ot.OpenTime, ot.PaidTime, ot.ReserveTime,  " & _
                 " ot.TransactionStatusID, Sum(odp.FoodAmount) as TotalAmount, Sum(odp.CalculatePrice) as SalePrice, " & _
                 " Sum(od.Price * od.Amount) as OrderRetailPrice, Sum(odp.FoodRetailPrice) as TotalRetailPrice, " & _
                 "ot.OtherAmountDiscount, " & _
                 " ot.ReceiptTotalAmount, ot.ReceiptPayPrice, ot.ServiceCharge, ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, " & _
                 " ot.TransactionExcludeVAT, ot.TransactionAdditionalType " & strSelectForDeposit & strMoreSelect & _
                 " From OrderTransactionFront ot JOIN ComputerName c ON ot.ComputerID = c.ComputerID " & strJoinForDeposit & strJoinForTransactionAPI & _
                 " LEFT OUTER JOIN OrderDetailFront od ON  ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID" & _
                 " LEFT OUTER JOIN OrderDetailPriceCalculateTemp odp ON " & _
                  " odp.TransactionID = od.TransactionID AND odp.ComputerID = od.ComputerID AND odp.OrderID = od.OrderDetailID " & _
                  " Where ot.TransactionStatusID IN (" & transStatus & ")" & _
                  " AND  ot.ShopID = " & shopID & _
                  " AND ot.SaleDate = " & saleDate & _
                  " AND ot.SaleMode IN (" & saleMode & _
                  ") " & strFromDeposit & strAddComputerID & _
                  " Group By ot.TransactionID, ot.ComputerID, ot.TransactionName, ot.QueueName, ot.ReferenceNo, ot.NoCustomer, ot.SaleDate, ot.OpenTime, " & _
                  " ot.PaidTime, ot.ReserveTime, ot.MemberDiscountID, ot.TransactionStatusID, c.ComputerName, ot.OtherAmountDiscount, " & _
                  " ot.ReceiptTotalAmount, ot.ReceiptPayPrice, " & _
                  " ot.ServiceCharge, ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, ot.TransactionExcludeVAT, ot.TransactionAdditionalType " & strGroupForTransactionAPI
        If orderBy <> "" Then
            strSql = strSql & " Order by " & orderBy
        Else
            ' Default sort groups rows by terminal name, then by paid time, queue name and
            ' transaction name.
            strSql = strSql & " Order by ComputerName, PaidTime, QueueName, TransactionName "
        End If
        Return dbUtil.List(strSql, objCnn)
    End Function

    ''' <summary>
    ''' Counts the same kind of held transactions that GetHoldOrder lists, but saleMode comes before
    ''' transStatus in the parameter list. It deletes nothing. It tests only
    ''' FromDepositTransactionID and does not join DepositTransaction, so in deposit mode it also
    ''' counts transactions whose deposit row is absent.
    ''' </summary>
    Public Shared Function NumberOfHoldOrder(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, _
                                             ByVal saleMode As String, ByVal transStatus As String, ByVal isForTransactionFromDeposit As Boolean, _
                                        ByVal fromComID As Integer, ByVal specificTransactionAdditionalType As String, _
                                         ByVal notIncludeTransactionAdditionalType As String, _
                                         ByVal isForOrderWebAPI As Boolean, ByVal APISaleType As String) As Integer
        Dim dtNumberOrder As DataTable
        Dim strSql As String
        Dim strFromDeposit As String
        Dim strJoinForWebAPI As String
        Dim strWhereForWebAPI As String
        If isForTransactionFromDeposit = True Then
            strFromDeposit = " AND FromDepositTransactionID <> 0 "
        Else
            strFromDeposit = " AND FromDepositTransactionID = 0 "
        End If
        If isForOrderWebAPI = True Then
            ' The API table is joined in the old comma style, with its join conditions added to
            ' the WHERE clause.
            strJoinForWebAPI = ", OrderTransactionOrderAPIFront oa "
            strWhereForWebAPI = " AND ot.TransactionID = oa.TransactionID And ot.ComputerID = oa.ComputerID And oa.APISaleType IN (" & APISaleType & ") "
        Else
            strJoinForWebAPI = ""
            strWhereForWebAPI = ""
        End If
        strSql = " Select Count(*) as NumberOfHoldOrder " & _
                 " From OrderTransactionFront ot " & strJoinForWebAPI & _
                 " Where ot.TransactionStatusID IN (" & transStatus & _
                  ") AND ot.ShopID = " & shopID & _
                  " AND  ot.SaleMode IN (" & saleMode & _
                  ") AND ot.SaleDate = " & saleDate & strFromDeposit & strWhereForWebAPI
        If fromComID > 0 Then
            strSql = strSql & " AND ot.ComputerID = " & fromComID
        End If
        If specificTransactionAdditionalType <> "" Then
            strSql = strSql & " AND ot.TransactionAdditionalType IN (" & specificTransactionAdditionalType & ") "
        End If
        If notIncludeTransactionAdditionalType <> "" Then
            strSql = strSql & " AND ot.TransactionAdditionalType NOT IN (" & notIncludeTransactionAdditionalType & ") "
        End If
        dtNumberOrder = dbUtil.List(strSql, objCnn)
        ' COUNT(*) without GROUP BY always yields exactly one row, so Rows(0) exists even when
        ' nothing matches.
        Return dtNumberOrder.Rows(0)("NumberOfHoldOrder")
    End Function

#End Region

#Region "Update member for delivery transaction"
    ''' <summary>
    ''' The flag chooses the target table. When it is True, OrderTransactionFront gets the member
    ''' and the transaction name. When it is False, only MemberID in
    ''' OrderTransactionDeliveryDetailFront changes and transName is ignored. After a False call the
    ''' two tables can hold different members, which ListDeliveryTransactionWithDifferentMember
    ''' reports.
    ''' </summary>
    Public Shared Function UpdateMemberForDeliveryTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberID As Integer, ByVal transName As String, ByVal updateMemberInOrderTransaction As Boolean) As Integer
        Dim strSql As String
        If updateMemberInOrderTransaction = True Then
            strSql = "Update OrderTransactionFront Set MemberDiscountID = " & memberID & ", TransactionName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transName) & "' " & _
                     " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Else
            strSql = "Update OrderTransactionDeliveryDetailFront Set MemberID = " & memberID & _
                      " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        End If
        dbUtil.sqlExecute(strSql, objCnn)
    End Function
#End Region

#Region "List delivery transaction in front that member is different"
    ''' <summary>
    ''' Returns front transactions whose MemberDiscountID differs from the MemberID on their
    ''' delivery detail row. Only transactions that have a delivery detail row are compared, because
    ''' of the inner join.
    ''' </summary>
    Public Shared Function ListDeliveryTransactionWithDifferentMember(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim strSql As String
        strSql = "Select ot.TransactionID, ot.ComputerID, ot.MemberDiscountID, od.MemberID as DeliveryMemberID " & _
                   "From OrderTransactionFront ot, OrderTransactionDeliveryDetailFront od " & _
                   "Where ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID AND " & _
                   " ot.MemberDiscountID <> od.MemberID "
        Return dbUtil.List(strSql, objCnn)

    End Function
#End Region

#Region "Delivery Transaction Detail"
    ''' <summary>
    ''' Builds the delivery-order list for one shop, sale date and delivery source. Matching front
    ''' transactions of sale mode 3 are first put into a working table with their totals. That table
    ''' is then joined to delivery details, members, provinces and computer names. When
    ''' isGetOnlyNumberOfDelivery is False, the ByRef tables are also filled with transfer rows and,
    ''' when needed, the inventory list.
    ''' </summary>
    Public Shared Function GetDeliveryTransactionDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, _
                                                        ByVal transStatus As String, ByVal deliverySourceID As Integer, _
                                                        ByVal isGetOnlyNumberOfDelivery As Boolean, ByVal orderBy As String, ByVal fromComID As Integer, _
                                                        ByVal langID As Integer, ByVal posComID As Integer, ByRef dtDeliveryTransfer As DataTable, _
                                                        ByRef dtAllShop As DataTable) As DataTable
        Dim dtResult As DataTable
        Dim strSql As String
        Dim strAddComputerID As String
        If fromComID > 0 Then
            strAddComputerID = " AND ot.ComputerID = " & fromComID & " "
        Else
            strAddComputerID = " "
        End If
        Dim tableName As String
        If isGetOnlyNumberOfDelivery = True Then
            ' The table name carries posComID and the mode, so different POS computers and the two
            ' modes each use their own table. For example, posComID 4 in full mode uses
            ' DeliveryTransactionTemp4.
            tableName = "DeliveryTransactionNumberTemp" & posComID
        Else
            tableName = "DeliveryTransactionTemp" & posComID
        End If
        Dim strAddFromDeliverySource As String
        strAddFromDeliverySource = " AND od.SourceID = " & deliverySourceID & " "
        ' Dropping first makes sure the table starts empty and has the current column layout, even
        ' if an earlier call never reached its own drop.
        strSql = "Drop Table If Exists " & tableName
        dbUtil.sqlExecute(strSql, objCnn)
        strSql = "Create Table If Not Exists " & tableName & " (TransactionID int NOT NULL, ComputerID int NOT NULL, TransactionName varchar(100) NULL,  " & _
                    " QueueName varchar(20) NULL, MemberID int NOT NULL, SaleDate date NULL, TotalAmount decimal(18,4), SalePrice decimal(18,4), " & _
                    "  ReceiptTotalAmount decimal(18,4), ReceiptPayPrice decimal(18,4), ServiceCharge decimal(18,4), ServiceChargeVAT decimal(18,4),  " & _
                    " OtherIncome decimal(18,4),OtherIncomeVAT decimal(18,4), TransactionExcludeVAT decimal(18,4), TransactionStatusID int NOT NULL); "
        dbUtil.sqlExecute(strSql, objCnn)

        ' Here the price rows are joined on transaction and computer only, not per order line, so
        ' TotalAmount and SalePrice add up every price row of the transaction. Only non-deposit
        ' transactions with SaleMode 3 are kept.
        strSql = "Insert INTO " & tableName & "(TransactionID, ComputerID, TransactionName, QueueName, MemberID, " & _
                    " SaleDate, TotalAmount, SalePrice, ReceiptTotalAmount, ReceiptPayPrice, ServiceCharge, ServiceChargeVAT, OtherIncome, OtherIncomeVAT, " & _
                    " TransactionExcludeVAT, TransactionStatusID) " & _
                 " Select ot.TransactionID, ot.ComputerID, ot.TransactionName, ot.QueueName, ot.MemberDiscountID, ot.SaleDate, " & _
                 " Sum(odp.FoodAmount) as TotalAmount, Sum(odp.CalculatePrice) as SalePrice, ot.ReceiptTotalAmount, ot.ReceiptPayPrice, " & _
                 " ot.ServiceCharge, ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, ot.TransactionExcludeVAT, ot.TransactionStatusID " & _
                  "From OrderTransactionFront ot" & _
                  " LEFT OUTER JOIN OrderDetailPriceCalculateTemp odp ON " & _
                  " odp.TransactionID = ot.TransactionID AND odp.ComputerID = ot.ComputerID " & _
                  "Where ot.TransactionStatusID IN (" & transStatus & _
                  ") AND ot.ShopID = " & shopID & _
                  " AND  ot.SaleDate = " & saleDate & _
                  " AND  ot.SaleMode = " & 3 & " AND  ot.FromDepositTransactionID = 0 " & strAddComputerID & _
                  " Group By ot.TransactionID, ot.ComputerID, ot.TransactionName, ot.NoCustomer, ot.SaleDate, ot.PaidTime, ot.MemberDiscountID, " & _
                  " ot.ReceiptTotalAmount, ot.ReceiptPayPrice, ot.ServiceCharge, ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, " & _
                  " ot.TransactionExcludeVAT, ot.TransactionStatusID "
        dbUtil.sqlExecute(strSql, objCnn)

        ' If any staged transaction has status 2 or 11, the query below is extended with a UNION.
        ' The extra part reads details from OrderTransactionDeliveryDetail as well as the front
        ' table.
        strSql = "Select * From " & tableName & " Where TransactionStatusID IN (" & 2 & ", " & 11 & ")"
        dtResult = dbUtil.List(strSql, objCnn)
        Dim isHadUnsaveTransaction As Boolean
        If dtResult.Rows.Count = 0 Then
            isHadUnsaveTransaction = False
        Else
            isHadUnsaveTransaction = True
        End If

        ' The source filter sits in the inner JOIN condition, so transactions from other sources
        ' or with no delivery detail drop out. Members is LEFT joined, so a missing member gives
        ' NULL name columns. Provinces is LEFT joined and restricted to langID, so only that
        ' language's name can appear.
        strSql = " Select od.*, ot.MemberID as MemberDiscountID, ot.TransactionName, ot.QueueName, ot.SaleDate, ot.TotalAmount, ot.SalePrice, m.MemberCode, " & _
                 " m.MemberFirstName, m.MemberLastName, pv.ProvinceName, c.ComputerName, ot.ReceiptTotalAmount, ot.ReceiptPayPrice, ot.ServiceCharge, " & _
                 " ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, ot.TransactionExcludeVAT " & _
                 " From " & tableName & " ot JOIN OrderTransactionDeliveryDetailFront od ON " & _
                 " ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID " & strAddFromDeliverySource & " JOIN ComputerName c ON c.ComputerID = ot.ComputerID " & _
                 " LEFT OUTER JOIN Members m ON m.MemberID = ot.MemberID " & _
                 " LEFT OUTER JOIN Provinces pv ON od.DeliveryProvince = pv.ProvinceID AND pv.LangID = " & langID

        If isHadUnsaveTransaction = True Then
            strSql = strSql & " UNION " & _
                     " Select od.*, ot.MemberID as MemberDiscountID, ot.TransactionName, ot.QueueName, ot.SaleDate, ot.TotalAmount, ot.SalePrice, m.MemberCode, " & _
                     " m.MemberFirstName, m.MemberLastName, pv.ProvinceName, c.ComputerName, ot.ReceiptTotalAmount, ot.ReceiptPayPrice, ot.ServiceCharge, " & _
                     " ot.ServiceChargeVAT, ot.OtherIncome, ot.OtherIncomeVAT, ot.TransactionExcludeVAT " & _
                     " From " & tableName & " ot JOIN OrderTransactionDeliveryDetail od ON " & _
                     " ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID " & strAddFromDeliverySource & " JOIN ComputerName c ON c.ComputerID = ot.ComputerID " & _
                     " LEFT OUTER JOIN Members m ON m.MemberID = ot.MemberID " & _
                     " LEFT OUTER JOIN Provinces pv ON od.DeliveryProvince = pv.ProvinceID AND pv.LangID = " & langID
        End If
        ' Count mode returns the rows unsorted, drops the working table and leaves
        ' dtDeliveryTransfer and dtAllShop unassigned.
        If isGetOnlyNumberOfDelivery = True Then
            dtResult = dbUtil.List(strSql, objCnn)
            strSql = "Drop Table If Exists " & tableName
            dbUtil.sqlExecute(strSql, objCnn)
            Return dtResult
        Else
            If orderBy <> "" Then
                strSql = strSql & " Order By " & orderBy
            Else
                strSql = strSql & " Order by ComputerName, QueueName, TransactionName, OrderDateTime "
            End If
            dtResult = dbUtil.List(strSql, objCnn)

            ' Source 1 loads the shop's transfer-out rows and source 2 the transfer-in rows. Any
            ' other source gets an empty table, so dtDeliveryTransfer is never Nothing in this
            ' branch.
            Select Case deliverySourceID
                Case 1
                    strSql = "Select * From Delivery_TransferOutTransactionFront Where ShopID = " & shopID
                    dtDeliveryTransfer = dbUtil.List(strSql, objCnn)

                Case 2
                    strSql = "Select * From Delivery_TransferInTransactionFront Where ShopID = " & shopID
                    dtDeliveryTransfer = dbUtil.List(strSql, objCnn)

                Case Else
                    dtDeliveryTransfer = New DataTable
            End Select
            ' InventoryView is read only when there are transfer rows. Otherwise dtAllShop is an
            ' empty table, not Nothing.
            If dtDeliveryTransfer.Rows.Count > 0 Then
                strSql = "Select * From InventoryView "
                dtAllShop = dbUtil.List(strSql, objCnn)
            Else
                dtAllShop = New DataTable
            End If
            strSql = "Drop Table If Exists " & tableName
            dbUtil.sqlExecute(strSql, objCnn)
            Return dtResult
        End If

    End Function

    ''' <summary>
    ''' Counts non-deposit front transactions for the given statuses and sale modes, optionally for
    ''' one computer. It does not join delivery details, so it does not filter by delivery source.
    ''' The count column reuses the name NumberOfHoldOrder.
    ''' </summary>
    Public Shared Function NumberOfDeliveryTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, _
                                             ByVal saleMode As String, ByVal transStatus As String, ByVal fromComID As Integer) As Integer
        Dim dtNumberOrder As DataTable
        Dim strSql As String
        strSql = " Select Count(*) as NumberOfHoldOrder " & _
                 " From OrderTransactionFront " & _
                 " Where TransactionStatusID IN (" & transStatus & _
                  ") AND ShopID = " & shopID & _
                  " AND  SaleMode IN (" & saleMode & _
                  ") AND SaleDate = " & saleDate & " AND FromDepositTransactionID = 0 "
        If fromComID > 0 Then
            strSql = strSql & " AND ComputerID = " & fromComID
        End If
        dtNumberOrder = dbUtil.List(strSql, objCnn)
        Return dtNumberOrder.Rows(0)("NumberOfHoldOrder")
    End Function

#End Region

#Region "Is transaction reference no is exist"
    ''' <summary>
    ''' Returns True when any front transaction of the shop on that sale date already has this
    ''' reference number. The current transaction is not excluded, so a transaction that already
    ''' holds the number also gives True.
    ''' </summary>
    Public Shared Function IsTransactionReferenceNoExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, _
                                                         ByVal referenceNo As String) As Boolean
        Dim dtRef As DataTable
        Dim strSql As String
        strSql = " Select TransactionID, ComputerID " & _
                 " From OrderTransactionFront " & _
                 " Where ReferenceNo = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(referenceNo) & _
                 "' AND ShopID = " & shopID & _
                 " AND  SaleDate = " & saleDate
        dtRef = dbUtil.List(strSql, objCnn)
        If dtRef.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function


#End Region

#Region "Update deliver transaction order date time from first submit time"
    ''' <summary>
    ''' Sets the delivery detail's OrderDateTime to the earliest SubmitOrderDateTime among the
    ''' transaction's order lines. MIN over no submitted lines gives NULL. In that case nothing is
    ''' updated and 0 is returned; otherwise the result of sqlExecute is returned.
    ''' </summary>
    Public Shared Function UpdateDeliveryTransactionOrderDateTimeFromSubmitTime(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim dtResult As DataTable
        Dim strSql As String
        strSql = "Select Min(SubmitOrderDateTime) as MinOrderTime From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
                 " AND SubmitOrderDateTime IS NOT NULL "
        dtResult = dbUtil.List(strSql, objCnn)
        If IsDBNull(dtResult.Rows(0)("MinOrderTime")) Then
            Return 0
        End If
        strSql = "Update OrderTransactionDeliveryDetailFront Set OrderDateTime = " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(CDate(dtResult.Rows(0)("MinOrderTime"))) & _
                  " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function

#End Region

#Region "List Computer Name"

    ''' <summary>
    ''' groupOfComID is a comma-separated ID list placed inside IN (...), for example "1, 3, 5".
    ''' </summary>
    Public Shared Function ListComputerName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupOfComID As String) As DataTable
        Dim strSql As String
        strSql = "Select ComputerID, ComputerName From ComputerName Where ComputerID IN (" & groupOfComID & ") "
        Return dbUtil.List(strSql, objCnn)
    End Function
#End Region

#Region "Change reference no"
    ''' <summary>
    ''' Overwrites the reference number without checking it against other transactions;
    ''' IsTransactionReferenceNoExist does that check separately.
    ''' </summary>
    Public Shared Function UpdateTransactionReferenceNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal referenceNo As String) As Integer
        Dim strSql As String
        strSql = "Update OrderTransactionFront Set ReferenceNo = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(referenceNo) & "'" & _
             " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSql, objCnn)
    End Function

#End Region

#Region "Close yesterday session"
    ''' <summary>
    ''' Closes every session of the computer that is still open and has a SessionDate before
    ''' curDate. Close time and update time are both set to closeTime. A session dated curDate stays
    ''' open, so a terminal left open over two earlier days has both of those sessions closed while
    ''' today's stays untouched.
    ''' </summary>
    Public Shared Function CloseYesterdaySessionForComputer(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal comID As Integer, _
                                                            ByVal closeStaffID As Integer, ByVal curDate As Date, ByVal closeTime As Date) As Integer

        Dim strCloseSessionDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(closeTime)
        Dim strSql As String
        strSql = "Update Session Set CloseStaffID = " & closeStaffID & _
                  ",     CloseSessionDateTime = " & strCloseSessionDate & _
                  ", SessionUpdateDate = " & strCloseSessionDate & _
                  " Where ComputerID = " & comID & " AND CloseSessionDateTime Is Null AND  " & _
                  "  SessionDate < " & pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(curDate)
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function

#End Region

End Class
