' Stand-in for the maker's POSDBSQLFront library: its front-end SQL helper classes (Public Shared functions
' taking a CDBUtil and an open MySqlConnection), rebuilt from their callers in src/. Only the members src/ calls.
Namespace POSDBSQLFront

    Public Class POSUtilSQL

        Public Shared Function CreateNewGUID() As String
            Return Guid.NewGuid().ToString()
        End Function

        Public Shared Function GetPrinter(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal printerID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From Printers Where PrinterID = @p0", printerID)
        End Function

        Public Shared Function GetServerCurrentDateTime(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As DateTime
            Return CDate(StubSql.Query(objCnn, "Select Now() As ServerTime").Rows(0)("ServerTime"))
        End Function

        Public Shared Function GetTableInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String) As DataTable
            ' The table's columns, one row a column as Show Columns gives them.
            Return StubSql.Query(objCnn, "Show Columns From `" & tableName.Replace("`", "") & "`")
        End Function

        Public Shared Function InsertErrorDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal errorText As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into ErrorDetail(ErrorDateTime, ComputerID, ErrorText) Values(Now(), @p0, @p1)", _
                                   FrontUtil.clsUtilData.POSComputerID, errorText)
        End Function

        Public Shared Function IsEndDaySession(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal sessionDate As Date) As Boolean
            ' True once the shop's day of sessionDate has been ended (SessionEndDayDetail.IsEndDay = 1).
            Return StubSql.Query(objCnn, "Select IsEndDay From SessionEndDayDetail Where SessionDate = @p0 AND ProductLevelID = @p1 AND IsEndDay = 1", _
                                 sessionDate.Date, shopID).Rows.Count > 0
        End Function

        Public Shared Function IsFieldNameExist(ByVal dtField As DataTable, ByVal fieldName As String) As Boolean
            ' dtField: a table's columns, as the clsUtilData field lists hold them (the table read with no rows).
            Return dtField.Columns.Contains(fieldName)
        End Function

        Public Shared Function IsFieldNameExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String, ByVal fieldName As String) As Boolean
            Return CInt(StubSql.Query(objCnn, "Select Count(*) From information_schema.columns Where table_schema = Database() AND table_name = @p0 AND column_name = @p1", _
                                      tableName, fieldName).Rows(0)(0)) > 0
        End Function

        Public Shared Function IsTableExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String) As Boolean
            Return CInt(StubSql.Query(objCnn, "Select Count(*) From information_schema.tables Where table_schema = Database() AND table_name = @p0", tableName).Rows(0)(0)) > 0
        End Function

        Public Shared Function UnLockAllTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As Integer
            Return dbUtil.sqlExecute("Unlock Tables", objCnn)
        End Function

    End Class

    Public Class POSManageTransaction

        Public Shared Function AddNewDeliveryTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            ' The order's delivery row, empty until its address, dispatcher and times are set.
            Return StubSql.Execute(objCnn, "Insert Into OrderTransactionDeliveryDetailFront(TransactionID, ComputerID) Values(@p0, @p1)", transID, transComID)
        End Function

        Public Shared Function AddNewDeliveryTransactionAddressBaseOnMemberID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberID As Integer) As Integer
            ' The order's delivery row for the member, reached at the member's telephone.
            Return StubSql.Execute(objCnn, "Insert Into OrderTransactionDeliveryDetailFront(TransactionID, ComputerID, MemberID, DeliveryTelephone) " & _
                                   "Values(@p0, @p1, @p2, (Select MemberTelephone From Members Where MemberID = @p2))", transID, transComID, memberID)
        End Function

        Public Shared Function AddNewTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal transactionName As String, ByVal saleMode As Integer, ByVal noOfCustomer As Integer, ByVal saleDate As Date, ByVal openTime As String, ByVal shopID As Integer, ByVal memberID As Integer, ByVal memberPriceGroupID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Insert Into OrderTransactionFront(TransactionID, ComputerID, OpenStaffID, TransactionName, SaleMode, " & _
                                   "NoCustomer, NoCustomerWhenOpen, SaleDate, OpenTime, ShopID, MemberDiscountID, MemberPriceGroupID, TransactionStatusID, CurrentAccessComputer) " & _
                                   "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p1)", _
                                   transID, transComID, staffID, transactionName, saleMode, noOfCustomer, saleDate.Date, StubSql.FromSqlLiteral(openTime), _
                                   shopID, memberID, memberPriceGroupID, CInt(POSTypeClass.TransactionStatus.Open))
        End Function

        Public Shared Function CopyTransactionToNewTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal newTransID As Integer, ByVal newTransComID As Integer, ByVal staffID As Integer, ByVal saleMode As Integer, ByVal saleDate As Date, ByVal openTime As String, ByVal shopID As Integer, ByVal memberID As Integer, ByVal transactionName As String, ByVal noOfCustomer As Integer, ByVal transactionStatus As Integer, ByVal copyOrderDetail As Boolean, ByVal copyPayDetail As Boolean) As Integer
            ' A new closed bill (OrderTransaction) with the values given and the source bill's document type and table.
            If copyOrderDetail OrElse copyPayDetail Then Throw New NotImplementedException()
            Return StubSql.Execute(objCnn, "Insert Into OrderTransaction(TransactionID, ComputerID, OpenStaffID, SaleMode, SaleDate, OpenTime, ShopID, MemberDiscountID, " & _
                                   "TransactionName, NoCustomer, NoCustomerWhenOpen, TransactionStatusID, DocType, TableID) Select @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, " & _
                                   "@p11, @p12, DocType, TableID From OrderTransaction Where TransactionID = @p0 AND ComputerID = @p1", fromTransID, fromTransComID, newTransID, _
                                   newTransComID, staffID, saleMode, saleDate.Date, StubSql.FromSqlLiteral(openTime), shopID, memberID, transactionName, noOfCustomer, transactionStatus)
        End Function

        Public Shared Function CreateAndUpdateBillDetailReferenceNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal saleDate As String) As Integer
            ' The shop's next bill-detail reference number of the sale date (front and real bills), kept on the transaction.
            Dim nextNo As Integer = CInt(StubSql.Query(objCnn, "Select IfNull(Max(n), 0) + 1 From (Select BillDetailReferenceNo As n From OrderTransactionFront " & _
                "Where ShopID = @p0 AND SaleDate = @p1 Union All Select BillDetailReferenceNo From OrderTransaction Where ShopID = @p0 AND SaleDate = @p1) t", _
                shopID, StubSql.FromSqlLiteral(saleDate)).Rows(0)(0))
            StubSql.Execute(objCnn, "Update OrderTransactionFront Set BillDetailReferenceNo = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, nextNo)
            Return nextNo
        End Function

        Public Shared Function DeleteChangeTransactionOrderLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Delete From ChangeTransactionLinkFront Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function

        Public Shared Function GetAllBuffetProductAmountInOrder(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal productCategoryList As String) As Decimal
            ' The amount of buffet products (ProductBuffetSetting) on the bill, over its lines whose status is in the list
            ' (as GetMinBuffetTimeInEachBuffetProduct reads its list).
            Dim values As New List(Of Object) From {transID, transComID}
            Return CDec(StubSql.Query(objCnn, "Select IfNull(Sum(od.Amount), 0) From OrderDetailFront od Join ProductBuffetSetting p On p.ProductBuffetID = od.ProductID " & _
                                      "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND od.OrderStatusID IN (" & StubSql.InList(productCategoryList, values) & ")", _
                                      values.ToArray()).Rows(0)(0))
        End Function

        Public Shared Function GetAndUpdateQueueNumberForFastFood(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String, ByVal saleMode As Integer, ByVal startQueueNumber As Integer, ByVal queueConfigID As Integer, ByVal hasQueueConfigID As Boolean) As Integer
            ' The next number of the counter (QueueItemPPC) of shop, queue date, sale mode and, when the counter has it, config; a new counter starts at startQueueNumber.
            Dim configID As Integer = If(hasQueueConfigID, queueConfigID, 0)
            StubSql.Execute(objCnn, "Insert Into QueueItemPPC(ProductLevelID, QueueDate, SaleMode, QueueConfigID, QueueNumber) Values(@p0, @p1, @p2, @p3, @p4) " & _
                            "On Duplicate Key Update QueueNumber = QueueNumber + 1", shopID, StubSql.FromSqlLiteral(saleDate), saleMode, configID, startQueueNumber)
            Return CInt(StubSql.Query(objCnn, "Select QueueNumber From QueueItemPPC Where ProductLevelID = @p0 AND QueueDate = @p1 AND SaleMode = @p2 AND QueueConfigID = @p3", _
                                      shopID, StubSql.FromSqlLiteral(saleDate), saleMode, configID).Rows(0)(0))
        End Function

        Public Shared Function GetCloneFromTransactionDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            ' The receipt the bill was copied from (HistoryOfCreateTransactionFromVoid), with its SaleDate and ShopID.
            Return StubSql.Query(objCnn, "Select ot.* From HistoryOfCreateTransactionFromVoid h Join OrderTransaction ot On ot.TransactionID = h.FromTransactionID " & _
                                 "AND ot.ComputerID = h.FromComputerID Where h.TransactionID = @p0 AND h.ComputerID = @p1 Order By h.CreateDateTime Desc Limit 1", transID, transComID)
        End Function

        Public Shared Function GetCurrentOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderIDList As String, ByVal posComputerID As Integer, ByVal displayOrderAtEndOfList As Boolean, ByVal langID As Integer, ByVal langIDIn2dScreen As Integer, ByVal dtProductField As DataTable) As DataTable
            ' The bill's lines (all, or those of orderIDList "1, 2"), each with OrderID, the product's code and name (OtherFoodName
            ' for a line without product) and OrderLinkID: the set order of a set item or the order of a comment line, else 0.
            ' Newest last when displayOrderAtEndOfList, else newest first.
            Dim values As New List(Of Object) From {transID, transComID}
            Dim sql As String = "Select od.*, od.OrderDetailID As OrderID, IfNull(p.ProductCode, '') As ProductCode, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, " & _
                "Coalesce((Select Min(l.OrderLinkID) From OrderProductSetLinkDetailFront l Where l.TransactionID = od.TransactionID AND l.ComputerID = od.ComputerID " & _
                "AND l.OrderDetailID = od.OrderDetailID), (Select Min(c.CommentForOrderID) From OrderCommentLinkFront c Where c.TransactionID = od.TransactionID " & _
                "AND c.ComputerID = od.ComputerID AND c.OrderDetailID = od.OrderDetailID), 0) As OrderLinkID " & _
                "From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID Where od.TransactionID = @p0 AND od.ComputerID = @p1"
            If orderIDList.Trim() <> "" Then sql &= " AND od.OrderDetailID In (" & StubSql.InList(orderIDList, values) & ")"
            Return StubSql.Query(objCnn, sql & " Order By od.OrderDetailID" & If(displayOrderAtEndOfList, "", " DESC"), values.ToArray())
        End Function

        Public Shared Function GetCurrentOrderDetailFromCompleteTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderIDList As String, ByVal posComputerID As Integer, ByVal displayOrderAtEndOfList As Boolean, ByVal langID As Integer, ByVal langIDIn2dScreen As Integer, ByVal dtProductField As DataTable) As DataTable
            ' GetCurrentOrderDetail (all lines) for a closed bill, from the real tables.
            If orderIDList.Trim() <> "" Then Throw New NotImplementedException()
            Return StubSql.Query(objCnn, "Select od.*, od.OrderDetailID As OrderID, IfNull(p.ProductCode, '') As ProductCode, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, " & _
                "Coalesce((Select Min(l.OrderLinkID) From OrderProductSetLinkDetail l Where l.TransactionID = od.TransactionID AND l.ComputerID = od.ComputerID " & _
                "AND l.OrderDetailID = od.OrderDetailID), (Select Min(c.CommentForOrderID) From OrderCommentLink c Where c.TransactionID = od.TransactionID " & _
                "AND c.ComputerID = od.ComputerID AND c.OrderDetailID = od.OrderDetailID), 0) As OrderLinkID " & _
                "From OrderDetail od Left Join Products p On p.ProductID = od.ProductID Where od.TransactionID = @p0 AND od.ComputerID = @p1 " & _
                "Order By od.OrderDetailID" & If(displayOrderAtEndOfList, "", " DESC"), transID, transComID)
        End Function

        Public Shared Function GetCurrentTransactionIDComputerID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal transactionStatusList As String, ByVal shopID As Integer) As DataTable
            Dim values As New List(Of Object) From {tableID, shopID}
            Return StubSql.Query(objCnn, "Select ot.TransactionID, ot.ComputerID From TableNoForOrder t, OrderTransactionFront ot " & _
                                 "Where t.TransactionID = ot.TransactionID AND t.ComputerID = ot.ComputerID AND t.TableNo = @p0 AND ot.ShopID = @p1 " & _
                                 "AND ot.TransactionStatusID In (" & StubSql.InList(transactionStatusList, values) & ") Order By t.InputID DESC", values.ToArray())
        End Function

        Public Shared Function GetCurrentTransactionStatus(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
            ' The bill's TransactionStatusID; 0 when there is no such bill.
            Dim dt As DataTable = StubSql.Query(objCnn, "Select TransactionStatusID From " & If(isFrontTable, "OrderTransactionFront", "OrderTransaction") & _
                                                " Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
            Return If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)(0)))
        End Function

        Public Shared Function GetDeliveryCustomerAddress(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal customerAddressID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From CustomerAddress Where CustomerAddressID = @p0", customerAddressID)
        End Function

        Public Shared Function GetDepositTransactionDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal depositTransID As Integer, ByVal depositComID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From DepositTransaction Where TransactionID = @p0 AND ComputerID = @p1", depositTransID, depositComID)
        End Function

        Public Shared Function GetGroupOfTransactionOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transIDList() As Integer, ByVal transComIDList() As Integer, ByVal langID As Integer, ByVal langIDIn2dScreen As Integer, ByVal dtProductField As DataTable, ByVal posComputerID As Integer) As DataTable
            ' The lines of every listed transaction (transIDList(i) with transComIDList(i)), as GetCurrentOrderDetail gives
            ' them, with IsComment (a comment line) and IsParent (a line of its own: no set order or commented order above it).
            Dim values As New List(Of Object)
            Dim pairs As New List(Of String) From {"0 = 1"}
            For i As Integer = 0 To transIDList.Length - 1
                pairs.Add("(od.TransactionID = @p" & values.Count & " AND od.ComputerID = @p" & values.Count + 1 & ")")
                values.Add(transIDList(i))
                values.Add(transComIDList(i))
            Next
            Return StubSql.Query(objCnn, "Select t.*, If(t.OrderLinkID = 0, 1, 0) As IsParent From (Select od.*, od.OrderDetailID As OrderID, " & _
                "IfNull(p.ProductCode, '') As ProductCode, Coalesce(p.ProductName, od.OtherFoodName, '') As ProductName, " & _
                "Exists(Select 1 From OrderCommentLinkFront c Where c.TransactionID = od.TransactionID AND c.ComputerID = od.ComputerID " & _
                "AND c.OrderDetailID = od.OrderDetailID) As IsComment, " & _
                "Coalesce((Select Min(l.OrderLinkID) From OrderProductSetLinkDetailFront l Where l.TransactionID = od.TransactionID AND l.ComputerID = od.ComputerID " & _
                "AND l.OrderDetailID = od.OrderDetailID), (Select Min(c.CommentForOrderID) From OrderCommentLinkFront c Where c.TransactionID = od.TransactionID " & _
                "AND c.ComputerID = od.ComputerID AND c.OrderDetailID = od.OrderDetailID), 0) As OrderLinkID " & _
                "From OrderDetailFront od Left Join Products p On p.ProductID = od.ProductID Where " & String.Join(" OR ", pairs) & ") t " & _
                "Order By t.ComputerID, t.TransactionID, t.OrderDetailID", values.ToArray())
        End Function

        Public Shared Function GetMinBuffetTimeInEachBuffetProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal buffetPromotionList As String, ByVal defaultBuffetTime As Integer, ByVal isFrontTable As Boolean) As Integer
            ' The shortest BuffetTime of the bill's buffet lines whose status is in the list; the shop's default when none has one.
            Dim values As New List(Of Object) From {transID, transComID}
            Dim v As Object = StubSql.Query(objCnn, "Select Min(p.BuffetTime) From " & If(isFrontTable, "OrderDetailFront", "OrderDetail") & " od Join ProductBuffetSetting p On p.ProductBuffetID = od.ProductID " & _
                "Where od.TransactionID = @p0 AND od.ComputerID = @p1 AND p.BuffetTime > 0 AND od.OrderStatusID IN (" & StubSql.InList(buffetPromotionList, values) & ")", _
                values.ToArray()).Rows(0)(0)
            Return If(IsDBNull(v), defaultBuffetTime, CInt(v))
        End Function

        Public Shared Function GetNewTransactionID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal computerID As Integer) As Integer
            ' The counter row of this computer is under the caller's table lock (MaxTransactionNo).
            Dim dt As DataTable = StubSql.Query(objCnn, "Select MaxTransactionID From MaxTransactionNo Where ComputerID = @p0", computerID)
            If dt.Rows.Count = 0 Then
                StubSql.Execute(objCnn, "Insert Into MaxTransactionNo(ComputerID, MaxTransactionID) Values(@p0, 1)", computerID)
                Return 1
            End If
            Dim newID As Integer = CInt(dt.Rows(0)("MaxTransactionID")) + 1
            StubSql.Execute(objCnn, "Update MaxTransactionNo Set MaxTransactionID = @p1 Where ComputerID = @p0", computerID, newID)
            Return newID
        End Function

        Public Shared Sub GetOrderForReturn(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal posComputerID As Integer, ByVal isFrontTable As Boolean, ByVal langID As Integer, ByRef dtOrderForReturn As DataTable)
            ' The products of the bill that have been returned: the lines that the return lines (OrderReturnProductLinkTemp) were taken from.
            dtOrderForReturn = StubSql.Query(objCnn, "Select od.OrderDetailID, od.ProductID, IfNull(p.ProductName, od.OtherFoodName) As ProductName, od.Amount " & _
                                             "From OrderReturnProductLinkTemp r Join " & If(isFrontTable, "OrderDetailFront", "OrderDetail") & " od On od.TransactionID = r.TransactionID " & _
                                             "AND od.ComputerID = r.ComputerID AND od.OrderDetailID = r.ReturnFromOrderDetailID Left Join Products p On p.ProductID = od.ProductID " & _
                                             "Where r.TransactionID = @p0 AND r.ComputerID = @p1", transID, transComID)
        End Sub

        ''' <summary>
        ''' The lines already on the bill that orders are moved to, one row for each product (by OtherFoodName when it has
        ''' none) and set type of its live orders (not void or cancelled): their TotalAmount, their first line (MinOrderDetailID)
        ''' with its Price and SubmitOrderDateTime (Date.MinValue while not sent), and AlreadyProcess 0 for the caller to mark.
        ''' </summary>
        Public Shared Function GetOrderProductForCopyOrderTo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            ' Called under the move's table lock, which holds OrderDetailFront without an alias.
            Dim dt As DataTable = StubSql.Query(objCnn, "Select ProductID, OtherFoodName, ProductSetType, Sum(Amount) As TotalAmount, Min(OrderDetailID) As MinOrderDetailID, " & _
                "0 As AlreadyProcess From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID Not In (@p2, @p3) " & _
                "Group By ProductID, OtherFoodName, ProductSetType Order By MinOrderDetailID", transID, transComID, CInt(POSTypeClass.OrderStatus.Void), CInt(POSTypeClass.OrderStatus.Cancel))
            dt.Columns.Add("Price", GetType(Decimal))
            dt.Columns.Add("SubmitOrderDateTime", GetType(Date))
            For Each row As DataRow In dt.Rows
                Dim first As DataRow = StubSql.Query(objCnn, "Select Price, SubmitOrderDateTime From OrderDetailFront Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                                     transID, transComID, row("MinOrderDetailID")).Rows(0)
                row("Price") = first("Price")
                row("SubmitOrderDateTime") = If(IsDBNull(first("SubmitOrderDateTime")), Date.MinValue, first("SubmitOrderDateTime"))
            Next
            Return dt
        End Function

        Public Shared Function GetTableName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As String
            Dim dt As DataTable = StubSql.Query(objCnn, "Select TableName From TableNo Where TableID = @p0", tableID)
            Return If(dt.Rows.Count = 0, "", dt.Rows(0)("TableName").ToString())
        End Function

        ''' <summary>
        ''' The tables the transaction now sits on: its TableNoForOrder rows of the latest history track
        ''' (a move or combine adds a new track), with the table's name and dummy flag.
        ''' </summary>
        Public Shared Function GetTableNoForTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select tfo.TransactionID, tfo.ComputerID, tfo.TableNo As TableID, tfo.HistoryTrack, t.TableName, t.IsDummy " & _
                                 "From TableNoForOrder tfo Join TableNo t On t.TableID = tfo.TableNo " & _
                                 "Where tfo.TransactionID = @p0 AND tfo.ComputerID = @p1 AND tfo.HistoryTrack = " & _
                                 "(Select Max(h.HistoryTrack) From TableNoForOrder h Where h.TransactionID = @p0 AND h.ComputerID = @p1) " & _
                                 "Order By tfo.InputID", transID, transComID)
        End Function

        Public Shared Function GetTransactionName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As String
            Dim dt As DataTable = StubSql.Query(objCnn, "Select TransactionName From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
            Return dt.Rows(0)(0).ToString()
        End Function

        Public Shared Function GetTransactionReceiptNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As String
            ' The header, year, month and number of the bill's receipt; "" while it has none.
            Dim dt As DataTable = StubSql.Query(objCnn, "Select ot.ReceiptID, ot.ReceiptYear, ot.ReceiptMonth, (Select DocumentTypeHeader From DocumentType d Where d.DocumentTypeID = ot.DocType " & _
                "AND d.LangID = 1 AND d.ShopID = 0 AND d.ComputerID In (ot.CloseComputerID, 0) Order By d.ComputerID Desc Limit 1) As Header From " & _
                If(isFrontTable, "OrderTransactionFront", "OrderTransaction") & " ot Where ot.TransactionID = @p0 AND ot.ComputerID = @p1", transID, transComID)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("ReceiptID")) OrElse CInt(dt.Rows(0)("ReceiptID")) = 0 Then Return ""
            Return pRoMiSeUtil.pRoMiSeUtil.GetReceiptHeader(dt.Rows(0)("Header").ToString(), CInt(dt.Rows(0)("ReceiptYear")), CInt(dt.Rows(0)("ReceiptMonth")), dt.Rows(0)("ReceiptID").ToString())
        End Function

        Public Shared Function GetTransactionSaleDate(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Date
            Return CDate(StubSql.Query(objCnn, "Select SaleDate From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID).Rows(0)(0))
        End Function

        Public Shared Function GetTransactionSaleMode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
            Return CInt(StubSql.Query(objCnn, "Select SaleMode From " & If(isFrontTable, "OrderTransactionFront", "OrderTransaction") & _
                                      " Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID).Rows(0)("SaleMode"))
        End Function

        Public Shared Function InsertChangeTransactionLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal changeReason As String, ByVal shopID As Integer, ByVal saleDate As String, ByVal changeDateTime As Date) As Integer
            ' The open bill (to) takes products changed from the closed receipt (from).
            Return StubSql.Execute(objCnn, "Insert Into ChangeTransactionLinkFront(TransactionID, ComputerID, FromTransactionID, FromComputerID, ChangeReason, ShopID, " & _
                                   "SaleDate, ChangeDateTime) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", toTransID, toTransComID, fromTransID, fromTransComID, _
                                   changeReason, shopID, StubSql.FromSqlLiteral(saleDate), changeDateTime)
        End Function

        Public Shared Function IsDeliveryTransactionExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
            Return StubSql.Query(objCnn, "Select TransactionID From OrderTransactionDeliveryDetailFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                 transID, transComID).Rows.Count > 0
        End Function

        Public Shared Function IsEVoucherProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As Boolean
            ' A product sold as e-vouchers has its ProductEVoucherSetting row.
            Return StubSql.Query(objCnn, "Select ProductID From ProductEVoucherSetting Where ProductID = @p0", productID).Rows.Count > 0
        End Function

        ''' <summary>
        ''' The pairs of a product of productIDListFrom and one of productIDListTo (IDs separated by commas) that may not be on
        ''' one bill (ProductCanNotOrderTogether, a pair either way round): ForOrderProductName is the one of the first list,
        ''' ProductName the other.
        ''' </summary>
        Public Shared Function NotOrderTogether_GetProductCanNotOrderTogetherWithGroupOfProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productIDListFrom As String, ByVal productIDListTo As String) As DataTable
            If productIDListFrom.Trim() = "" OrElse productIDListTo.Trim() = "" Then Return New DataTable()
            Dim values As New List(Of Object)
            Dim fromList As String = StubSql.InList(productIDListFrom, values)
            Dim toList As String = StubSql.InList(productIDListTo, values)
            Return StubSql.Query(objCnn, "Select f.ProductName As ForOrderProductName, t.ProductName From ProductCanNotOrderTogether n " & _
                "Join Products f On f.ProductID = n.ProductID Join Products t On t.ProductID = n.NotTogetherProductID " & _
                "Where n.ProductID In (" & fromList & ") AND n.NotTogetherProductID In (" & toList & ") Union All " & _
                "Select f.ProductName, t.ProductName From ProductCanNotOrderTogether n " & _
                "Join Products f On f.ProductID = n.NotTogetherProductID Join Products t On t.ProductID = n.ProductID " & _
                "Where n.NotTogetherProductID In (" & fromList & ") AND n.ProductID In (" & toList & ")", values.ToArray())
        End Function

        Public Shared Function OrderFromWebAPI_ClearOrderingCodeAndRequestForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As Integer
            ' At the end of the day: the shop's ordering codes and QR requests of that day and before.
            Return StubSql.Execute(objCnn, "Delete From OrderingCodeForQROrdering Where ShopID = @p0 AND SaleDate <= @p1", shopID, StubSql.FromSqlLiteral(saleDate)) + _
                   StubSql.Execute(objCnn, "Delete From RequestReferenceForQROrdering Where ShopID = @p0 AND SaleDate <= @p1", shopID, StubSql.FromSqlLiteral(saleDate))
        End Function

        Public Shared Function OrderFromWebAPI_DeleteOrderingCodeForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Delete From OrderingCodeForQROrdering Where TableID = @p0", tableID)
        End Function

        Public Shared Function OrderFromWebAPI_DeleteRequestReference(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Delete From RequestReferenceForQROrdering Where TableID = @p0", tableID)
        End Function

        Public Shared Function OrderFromWebAPI_GetNumberOfRequestReference(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer) As Integer
            Return CInt(StubSql.Query(objCnn, "Select Count(*) From RequestReferenceForQROrdering Where SaleDate = @p0 AND ShopID = @p1", StubSql.FromSqlLiteral(saleDate), shopID).Rows(0)(0))
        End Function

        Public Shared Function OrderFromWebAPI_GetOrderingCodeForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal saleDate As String, ByVal shopID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select OrderingCode From OrderingCodeForQROrdering Where TableID = @p0 AND SaleDate = @p1 AND ShopID = @p2", tableID, StubSql.FromSqlLiteral(saleDate), shopID)
        End Function

        Public Shared Function OrderFromWebAPI_GetRequestOrderingCodeForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer) As DataTable
            ' The day's requests, oldest first, with their table and zone.
            Return StubSql.Query(objCnn, "Select r.TableID, t.TableName, Coalesce(t.ZoneID, 0) As ZoneID, z.ZoneName, r.RequestTime From RequestReferenceForQROrdering r " & _
                "Left Join TableNo t On t.TableID = r.TableID Left Join TableZone z On z.ZoneID = t.ZoneID Where r.SaleDate = @p0 AND r.ShopID = @p1 Order By r.RequestTime, r.RequestID", _
                StubSql.FromSqlLiteral(saleDate), shopID)
        End Function

        Public Shared Function OrderFromWebAPI_InsertOrderingCodeForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer, ByVal saleDate As String, ByVal shopID As Integer, ByVal orderingCode As String, ByVal insertDateTime As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into OrderingCodeForQROrdering(TableID, SaleDate, ShopID, OrderingCode, InsertDate) Values(@p0, @p1, @p2, @p3, @p4) " & _
                "On Duplicate Key Update OrderingCode = @p3, InsertDate = @p4", tableID, StubSql.FromSqlLiteral(saleDate), shopID, orderingCode, StubSql.FromSqlLiteral(insertDateTime))
        End Function

        Public Shared Function OrderFromWebAPI_ListCurrentOrderingCodeForQROrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select c.TableID, t.TableName, Coalesce(t.ZoneID, 0) As ZoneID, z.ZoneName, c.OrderingCode From OrderingCodeForQROrdering c " & _
                "Left Join TableNo t On t.TableID = c.TableID Left Join TableZone z On z.ZoneID = t.ZoneID Where c.SaleDate = @p0 AND c.ShopID = @p1 Order By t.TableName, c.TableID", _
                StubSql.FromSqlLiteral(saleDate), shopID)
        End Function

        Public Shared Function ProductionProgram_GetDocumentTypeForPayment(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As DataTable
            ' The shop's pay types that make a stock document (sale or void document type set).
            Return StubSql.Query(objCnn, "Select PayTypeID As TypeID, SaleDocumentTypeID, VoidDocumentTypeID From PayType Where ProductLevelID = @p0 " & _
                                 "AND (SaleDocumentTypeID Is Not Null OR VoidDocumentTypeID Is Not Null) Order By PayTypeID", shopID)
        End Function

        Public Shared Function ProductionProgram_GetPayment(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As DataTable
            ' The production program pays with the shop's stock-document pay types (as ProductionProgram_GetDocumentTypeForPayment).
            Return StubSql.Query(objCnn, "Select PayTypeID As TypeID From PayType Where ProductLevelID = @p0 " & _
                                 "AND (SaleDocumentTypeID Is Not Null OR VoidDocumentTypeID Is Not Null) Order By PayTypeID", shopID)
        End Function

        Public Shared Function SetBeginTimeInTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal beginTime As String) As Integer
            Return StubSql.Execute(objCnn, "Update OrderTransactionFront Set BeginTime = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, StubSql.FromSqlLiteral(beginTime))
        End Function

        Public Shared Function UpdateAmountInOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal orderDetailID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal amount As Decimal) As Integer
            Return StubSql.Execute(objCnn, "Update OrderDetailFront Set Amount = @p3 Where OrderDetailID = @p0 AND TransactionID = @p1 AND ComputerID = @p2", _
                                   orderDetailID, transID, transComID, amount)
        End Function

        Public Shared Function UpdateDeliveryTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal deliveryName As String, ByVal memberID As Integer, ByVal deliveryAddress1 As String, ByVal deliveryAddress2 As String, ByVal deliveryCity As String, ByVal provinceID As Integer, ByVal deliveryZipCode As String, ByVal deliveryTelephone As String, ByVal deliveryMobile As String, ByVal deliveryNote As String, ByVal deliveryDateTime As String) As Integer
            ' The delivery name is the bill's name (TransactionName, as the delivery lists show it); the rest goes to the delivery row.
            StubSql.Execute(objCnn, "Update OrderTransactionFront Set TransactionName = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, deliveryName)
            Return StubSql.Execute(objCnn, "Update OrderTransactionDeliveryDetailFront Set MemberID = @p2, DeliveryAddress1 = @p3, DeliveryAddress2 = @p4, DeliveryCity = @p5, " & _
                                   "DeliveryProvince = @p6, DeliveryZipCode = @p7, DeliveryTelephone = @p8, DeliveryMobile = @p9, DeliveryNote = @p10, DeliveryDateTime = @p11 " & _
                                   "Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, memberID, deliveryAddress1, deliveryAddress2, deliveryCity, _
                                   provinceID, deliveryZipCode, deliveryTelephone, deliveryMobile, deliveryNote, StubSql.FromSqlLiteral(deliveryDateTime))
        End Function

        Public Shared Function UpdateDeliveryTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal deliveryName As String, ByVal memberID As Integer, ByVal customerID As Integer, ByVal addressName As String, ByVal buildingNo As String, ByVal floor As String, ByVal roomNumber As String, ByVal addressArea As String, ByVal addressNumber As String, ByVal soi As String, ByVal moo As String, ByVal address1 As String, ByVal address2 As String, ByVal city As String, ByVal district As String, ByVal provinceID As Integer, ByVal countryID As Integer, ByVal zipCode As String, ByVal generalDirection As String, ByVal areaLV1ID As Integer, ByVal areaLV2ID As Integer, ByVal areaLV3ID As Integer, ByVal telephone As String, ByVal mobile As String, ByVal deliveryNote As String, ByVal deliveryQuoteTime As Integer) As Integer
            StubSql.Execute(objCnn, "Update OrderTransactionFront Set TransactionName = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, deliveryName)
            Return StubSql.Execute(objCnn, "Update OrderTransactionDeliveryDetailFront Set MemberID = @p2, DeliveryCustomerID = @p3, DeliveryAddressName = @p4, " & _
                                   "DeliveryBuildingNo = @p5, DeliveryFloor = @p6, DeliveryRoomNumber = @p7, DeliveryAddressArea = @p8, DeliveryAddressNumber = @p9, " & _
                                   "DeliverySoi = @p10, DeliveryMoo = @p11, DeliveryAddress1 = @p12, DeliveryAddress2 = @p13, DeliveryCity = @p14, DeliveryDistrict = @p15, " & _
                                   "DeliveryProvince = @p16, DeliveryCountry = @p17, DeliveryZipCode = @p18, DeliveryGeneralDirection = @p19, DeliveryAreaLV1ID = @p20, " & _
                                   "DeliveryAreaLV2ID = @p21, DeliveryAreaLV3ID = @p22, DeliveryTelephone = @p23, DeliveryMobile = @p24, DeliveryNote = @p25, QuoteTime = @p26 " & _
                                   "Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, memberID, customerID, addressName, buildingNo, floor, roomNumber, _
                                   addressArea, addressNumber, soi, moo, address1, address2, city, district, provinceID, countryID, zipCode, generalDirection, _
                                   areaLV1ID, areaLV2ID, areaLV3ID, telephone, mobile, deliveryNote, deliveryQuoteTime)
        End Function

        Public Shared Function UpdateNoPrintBillDetailInOrderTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal noPrintBillDetail As Integer, ByVal printBillDetailStatus As Integer, ByVal printBillDetailDateTime As String, ByVal isFrontTable As Boolean) As Integer
            ' printBillDetailStatus goes to CallForCheckBill: 99 marks a call for the bill as answered (calls count while 0 < value < 99).
            Return StubSql.Execute(objCnn, "Update " & If(isFrontTable, "OrderTransactionFront", "OrderTransaction") & " Set NoPrintBillDetail = @p2, " & _
                                   "CallForCheckBill = @p3, PrintBillDetailDateTime = @p4 Where TransactionID = @p0 AND ComputerID = @p1", _
                                   transID, transComID, noPrintBillDetail, printBillDetailStatus, StubSql.FromSqlLiteral(printBillDetailDateTime))
        End Function

        Public Shared Function UpdateQueueNumberForFastFood(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String, ByVal saleMode As Integer, ByVal queueNumber As Integer, ByVal queueConfigID As Integer, ByVal hasQueueConfigID As Boolean) As Integer
            Return StubSql.Execute(objCnn, "Update QueueItemPPC Set QueueNumber = @p4 Where ProductLevelID = @p0 AND QueueDate = @p1 AND SaleMode = @p2 AND QueueConfigID = @p3", _
                                   shopID, StubSql.FromSqlLiteral(saleDate), saleMode, If(hasQueueConfigID, queueConfigID, 0), queueNumber)
        End Function

        Public Shared Function UpdateTransactionDeliveryName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal deliveryName As String, ByVal memberID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Update OrderTransactionFront Set TransactionName = @p2, MemberDiscountID = @p3 Where TransactionID = @p0 AND ComputerID = @p1", _
                                   transID, transComID, deliveryName, memberID)
        End Function

        Public Shared Function UpdateTransactionFromReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal transactionName As String, ByVal saleMode As Integer, ByVal noOfCustomer As Integer, ByVal saleDate As Date, ByVal openTime As String, ByVal tableID As Integer, ByVal shopID As Integer, ByVal memberID As Integer, ByVal memberPriceGroupID As Integer) As Integer
            ' The reservation's bill opened now: the values AddNewTransaction writes, and the table. Runs under the lock of
            ' LockTableForOpenReserveTable, so it touches OrderTransactionFront only.
            Return StubSql.Execute(objCnn, "Update OrderTransactionFront Set OpenStaffID = @p2, TransactionName = @p3, SaleMode = @p4, NoCustomer = @p5, " & _
                                   "NoCustomerWhenOpen = @p5, SaleDate = @p6, OpenTime = @p7, TableID = @p8, ShopID = @p9, MemberDiscountID = @p10, MemberPriceGroupID = @p11 " & _
                                   "Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, staffID, transactionName, saleMode, noOfCustomer, saleDate.Date, _
                                   StubSql.FromSqlLiteral(openTime), tableID, shopID, memberID, memberPriceGroupID)
        End Function

        Public Shared Function UpdateTransactionStatus(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean, ByVal transactionStatus As Integer) As Integer
            Return StubSql.Execute(objCnn, "Update " & If(isFrontTable, "OrderTransactionFront", "OrderTransaction") & " Set TransactionStatusID = @p2 " & _
                                   "Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, transactionStatus)
        End Function

    End Class

    Public Class POSMemberStaff

        Public Shared Function GetGroupOfStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffIDList As String) As DataTable
            ' staffIDList: staff IDs as a comma list ("3, 8").
            Dim values As New List(Of Object)
            Return StubSql.Query(objCnn, "Select * From Staffs Where StaffID In (" & StubSql.InList(staffIDList, values) & ")", values.ToArray())
        End Function

        Public Shared Function GetMemberActivateReNewSetting(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal settingFor As Integer, ByVal memberGroupID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From MemberActivateRenewSetting Where SettingFor = @p0 And MemberGroupID = @p1", settingFor, memberGroupID)
        End Function

        Public Shared Function GetMemberDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From Members Where MemberID = @p0", memberID)
        End Function

        Public Shared Function GetMemberDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberCode As String) As DataTable
            Return StubSql.Query(objCnn, "Select * From Members Where MemberCode = @p0", memberCode)
        End Function

        Public Shared Function GetMemberFullDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberID As Integer, ByVal langID As Integer) As DataTable
            Return GetMemberDetail(dbUtil, objCnn, memberID)
        End Function

        Public Shared Function GetStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As DataTable
            Return StubSql.Query(objCnn, "Select * From Staffs Where StaffID = @p0", staffID)
        End Function

        Public Shared Function IsPermissionExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal permissionItemID As Integer) As Boolean
            Return StubSql.Query(objCnn, "Select PermissionItemID From PermissionItem Where PermissionItemID = @p0", permissionItemID).Rows.Count > 0
        End Function

    End Class

    Public Class POSManageTransactionHistory

        Public Shared Function GetDetailOfPrintBillDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            ' One row (NoPrintBill: how many times it was printed) once the bill's detail has been printed; none before.
            Return StubSql.Query(objCnn, "Select Count(*) As NoPrintBill From HistoryOfPrintBillDetail Where TransactionID = @p0 AND ComputerID = @p1 " & _
                                 "Having Count(*) > 0", transID, transComID)
        End Function

        Public Shared Function InsertCreateTransactionFromVoidHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal newTransID As Integer, ByVal newTransComID As Integer, ByVal staffID As Integer, ByVal computerID As Integer, ByVal createDateTime As Date, ByVal frontFunctionID As Integer, ByVal transactionStatus As Integer, ByVal note As String) As Integer
            ' The bill (trans) made from another bill (newTrans: the voided receipt, or the back-sale dummy).
            Return StubSql.Execute(objCnn, "Insert Into HistoryOfCreateTransactionFromVoid(TransactionID, ComputerID, FromTransactionID, FromComputerID, CreateStaffID, " & _
                                   "CreateComputerID, CreateDateTime, FrontFunctionID, TransactionStatusID, Note) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", _
                                   transID, transComID, newTransID, newTransComID, staffID, computerID, createDateTime, frontFunctionID, transactionStatus, note)
        End Function

        Public Shared Function InsertFeatureOnComputerHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal staffID As Integer, ByVal computerID As Integer, ByVal actionDateTime As Date, ByVal frontFunctionID As Integer, ByVal reasonText As String) As Integer
            ' A feature used on the computer itself, on no table (TableID 0).
            Return InsertFeatureOnComputerHistory(dbUtil, objCnn, shopID, 0, staffID, computerID, actionDateTime, frontFunctionID, reasonText)
        End Function

        ''' <summary>Records that a front function (frontFunctionID) was used on a table by a staff at a computer.</summary>
        Public Shared Function InsertFeatureOnComputerHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal tableID As Integer, ByVal staffID As Integer, ByVal computerID As Integer, ByVal actionDateTime As Date, ByVal frontFunctionID As Integer, ByVal reasonText As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into FeatureOnComputerHistory(ShopID, TableID, StaffID, ComputerID, ActionDateTime, FrontFunctionID, ReasonText) " & _
                                   "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6)", shopID, tableID, staffID, computerID, actionDateTime, frontFunctionID, reasonText)
        End Function

        Public Shared Function InsertMoveOrderHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtHistoryOfMoveOrderDetailField As DataTable, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderDetailID As Integer, ByVal fromTableID As Integer, ByVal productID As Integer, ByVal otherFoodName As String, ByVal fromAmount As Decimal, ByVal price As Decimal, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderDetailID As Integer, ByVal toTableID As Integer, ByVal alreadyProcessAmount As Decimal, ByVal moveAmount As Decimal, ByVal moveStaffID As Integer, ByVal moveComputerID As Integer, ByVal submitOrderDateTime As Date, ByVal moveDateTime As Date, ByVal frontFunctionID As Integer, ByVal moveReason As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into HistoryOfMoveOrderDetail(FromTransactionID, FromComputerID, FromOrderDetailID, FromTableID, ProductID, OtherFoodName, " & _
                                   "FromAmount, Price, ToTransactionID, ToComputerID, ToOrderDetailID, ToTableID, ToAmountBeforeMove, MoveAmount, MoveStaffID, MoveComputerID, " & _
                                   "SubmitOrderDateTime, MoveDateTime, FrontFunctionID, MoveReason) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, " & _
                                   "@p13, @p14, @p15, @p16, @p17, @p18, @p19)", fromTransID, fromTransComID, fromOrderDetailID, fromTableID, productID, otherFoodName, fromAmount, price, _
                                   toTransID, toTransComID, toOrderDetailID, toTableID, alreadyProcessAmount, moveAmount, moveStaffID, moveComputerID, _
                                   If(submitOrderDateTime = Date.MinValue, CObj(DBNull.Value), submitOrderDateTime), moveDateTime, frontFunctionID, moveReason)
        End Function

        Public Shared Function InsertMoveTableHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtHistoryOfMoveTableField As DataTable, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toTableID As Integer, ByVal totalPrice As Decimal, ByVal moveStaffID As Integer, ByVal moveComputerID As Integer, ByVal openTime As Date, ByVal moveDateTime As Date, ByVal frontFunctionID As Integer, ByVal moveReason As String) As Integer
            ' TotalPrice and OpenTime are written where the table has them (dtHistoryOfMoveTableField); a Date.MinValue open time is NULL.
            Dim sql As String = "Insert Into HistoryOfMoveTable(FromTransactionID, FromComputerID, FromTableID, ToTransactionID, ToComputerID, ToTableID, " & _
                                "MoveStaffID, MoveComputerID, MoveDateTime, FrontFunctionID, MoveReason"
            Dim values As New List(Of Object) From {fromTransID, fromTransComID, fromTableID, toTransID, toTransComID, toTableID, _
                                                    moveStaffID, moveComputerID, moveDateTime, frontFunctionID, moveReason}
            If POSUtilSQL.IsFieldNameExist(dtHistoryOfMoveTableField, "TotalPrice") Then
                sql &= ", TotalPrice, OpenTime"
                values.Add(totalPrice)
                values.Add(If(openTime = Date.MinValue, CObj(DBNull.Value), openTime))
            End If
            Return StubSql.Execute(objCnn, sql & ") Values(" & String.Join(", ", Enumerable.Range(0, values.Count).Select(Function(i) "@p" & i)) & ")", values.ToArray())
        End Function

        Public Shared Function InsertPrintBillHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal computerID As Integer, ByVal printDateTime As Date, ByVal frontFunctionID As Integer, ByVal reasonText As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into HistoryOfPrintBillDetail(TransactionID, ComputerID, PrintStaffID, PrintComputerID, PrintDateTime, " & _
                                   "FrontFunctionID, PrintReason) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6)", _
                                   transID, transComID, staffID, computerID, printDateTime, frontFunctionID, reasonText)
        End Function

        Public Shared Function InsertReasonOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal staffID As Integer, ByVal reasonIDList() As Integer, ByVal frontFunctionID As Integer, ByVal reasonDateTime As Date) As Integer
            ' One row for each reason chosen from the reason list.
            For Each reasonID As Integer In reasonIDList
                StubSql.Execute(objCnn, "Insert Into ReasonOrderDetail(TransactionID, ComputerID, ReasonID, StaffID, FrontFunctionID, ReasonDateTime) " & _
                                "Values(@p0, @p1, @p2, @p3, @p4, @p5)", transID, transComID, reasonID, staffID, frontFunctionID, reasonDateTime)
            Next
            Return reasonIDList.Length
        End Function

    End Class

    Public Class POSManagePriceAndDiscountSQL

        Public Shared Function DeleteCalculatePrice(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            StubSql.Execute(objCnn, "Delete From OrderDetailPriceOtherDiscountTemp Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
            Return StubSql.Execute(objCnn, "Delete From OrderDetailPriceCalculateTemp Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function

        Public Shared Function DeleteUseVoucherCoupon(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal voucherTypeID As Integer, ByVal voucherID As Integer, ByVal voucherComputerID As Integer) As Integer
            ' The voucher or coupon is free again: its use on a bill (PayByVoucherFront row) goes.
            Return StubSql.Execute(objCnn, "Delete From PayByVoucherFront Where VoucherTypeID = @p0 AND VoucherID = @p1 AND VoucherComputerID = @p2", _
                                   voucherTypeID, voucherID, voucherComputerID)
        End Function

    End Class

    Public Class POSProductSQL

        Public Shared Function GetGroupOfProductDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productIDList As String) As DataTable
            ' The rows (not deleted) of the products of productIDList, IDs separated by commas ("12, 15").
            Dim values As New List(Of Object)
            Return StubSql.Query(objCnn, "Select * From Products Where ProductID In (" & StubSql.InList(productIDList, values) & ") AND Deleted = 0", values.ToArray())
        End Function

        Public Shared Function GetGroupOfProductDetailByCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productCodeList() As String) As DataTable
            ' The products (not deleted) of the codes given.
            If productCodeList.Length = 0 Then Return StubSql.Query(objCnn, "Select * From Products Where 0 = 1")
            Return StubSql.Query(objCnn, "Select * From Products Where Deleted = 0 AND ProductCode In (" & _
                                 String.Join(", ", Enumerable.Range(0, productCodeList.Length).Select(Function(i) "@p" & i)) & ")", productCodeList.Cast(Of Object)().ToArray())
        End Function

        Public Shared Function GetProductDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As DataTable
            ' The product row of a product that is not deleted.
            Return StubSql.Query(objCnn, "Select * From Products Where ProductID = @p0 AND Deleted = 0", productID)
        End Function

        Public Shared Function GetProductDetailByCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal productCode As String, ByVal saleMode As Integer, ByVal saleDate As Date) As DataTable
            ' The product row of a code that is not deleted, with its price for the sale mode on the sale date
            ' (NULL when it has none). Products carry no shop column, so shopID selects nothing here.
            Return StubSql.Query(objCnn, "Select p.*, pp.ProductPrice From Products p Left Outer Join ProductPrice pp " & _
                                 "On pp.ProductID = p.ProductID AND pp.SaleMode = @p1 AND pp.FromDate <= @p2 AND pp.ToDate >= @p2 AND pp.MainPrice = 1 " & _
                                 "Where p.ProductCode = @p0 AND p.Deleted = 0", productCode, saleMode, saleDate.Date)
        End Function

        ''' <summary>
        ''' The products (not deleted) whose code is searchCode or whose name starts with it; with searchByPartial,
        ''' whose code or name holds it anywhere. The other arguments narrow nothing here.
        ''' </summary>
        Public Shared Function SearchProductByCodeAndName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal searchCode As String, ByVal shopID As Integer, ByVal saleDate As String, ByVal searchFlag As Boolean, ByVal searchMode As Integer, ByVal searchFilter As String, ByVal searchText As String, ByVal searchByPartial As Boolean) As DataTable
            If searchByPartial Then
                Return StubSql.Query(objCnn, "Select * From Products Where Deleted = 0 AND (ProductCode Like @p0 OR ProductName Like @p0) Order By ProductCode", "%" & searchCode & "%")
            End If
            Return StubSql.Query(objCnn, "Select * From Products Where Deleted = 0 AND (ProductCode = @p0 OR ProductName Like @p1) Order By ProductCode", searchCode, searchCode & "%")
        End Function

    End Class

    Public Class POSSyncAndActionDataSQL

        Public Shared Function ActionData_InsertMemberAction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal actionType As Integer, ByVal memberID As Integer, ByVal actionNote As String, ByVal actionDateTime As String, ByVal shopID As Integer, ByVal staffID As Integer) As Integer
            Return StubSql.Execute(objCnn, "Insert Into MemberActionLog(ActionType, MemberID, ActionNote, ActionDateTime, ShopID, StaffID) Values(@p0, @p1, @p2, @p3, @p4, @p5)",
                                   actionType, memberID, actionNote, StubSql.FromSqlLiteral(actionDateTime), shopID, staffID)
        End Function

        Public Shared Function SynctData_InsertActivateOrUpdateMember(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal shopID As Integer, ByVal saleDate As String, ByVal memberID As Integer, ByVal syncDataType As Integer, ByVal note As String, ByVal insertDateTime As String) As Integer
            Return StubSql.Execute(objCnn, "Insert Into MemberSyncData(ShopID, SaleDate, MemberID, SyncDataType, Note, InsertDateTime, AlreadySyncData) Values(@p0, @p1, @p2, @p3, @p4, @p5, 0)",
                                   shopID, StubSql.FromSqlLiteral(saleDate), memberID, syncDataType, note, StubSql.FromSqlLiteral(insertDateTime))
        End Function

    End Class

    Public Class POSGenerateDBSQL

        Public Shared Function GenerateAllColumnSQL(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal tableName As String, ByVal excludeColumns() As String, ByVal withTableNamePrefix As Boolean) As String
            Throw New NotImplementedException()
        End Function

    End Class

    ' Imported by src/ files (Imports POSDBSQLFront.X); no member of theirs is called from src/.
    ' src/ calls its own POSMainManageTransaction.POSTransactionSQL for these members (see the report's src edits).
    Public Class POSTransactionSQL
    End Class
    Public Class POSCashTransactionSQL
    End Class
    Public Class POSVatTransactionSQL
    End Class
    Public Class POSRestaurantReserveSQL
    End Class
    Public Class POSMoveTable
    End Class
    Public Class POSManageFrontTransactionSQL
    End Class
    Public Class POSMainManageTransactionSQL
    End Class
    Public Class POSDBSQLFront
    End Class

End Namespace
