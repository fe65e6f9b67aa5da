' Stand-in for the maker's TransferTransAndGenSaleDoc library: moves closed transactions and
' their order-process, KDS, e-voucher and delivery rows from the front tables to the real
' tables, rebuilt from its callers in src/. Only the members src/ calls are declared.
Namespace TransferTransAndGenSaleDoc

    Public Class POSTransferTransactionAndGenerateSaleDocument

        ''' <summary>Moves one closed transaction from the front tables to the real tables.
        ''' updateDateTime is a MySQL date-time string.</summary>
        Public Shared Function TransferTransactionFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                       ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                       ByVal programPropertyList As DataTable, ByVal mainProperty As DataRow,
                                                                       ByVal shopProperty As DataRow, ByVal computerProperty As DataRow,
                                                                       ByVal isFromBackOffice As Boolean, ByVal staffID As Integer,
                                                                       ByVal transferComputerID As Integer, ByVal useLockTableFunction As Boolean,
                                                                       ByVal updateDateTime As String) As Boolean
            ' A transaction no longer in the front tables was moved before: True when the real tables hold it, else False.
            If StubSql.Query(conn, "Select TransactionID From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                             transactionID, computerID).Rows.Count = 0 Then
                Return StubSql.Query(conn, "Select TransactionID From OrderTransaction Where TransactionID = @p0 AND ComputerID = @p1", _
                                     transactionID, computerID).Rows.Count > 0
            End If
            ' Each front table (name ending in "Front") whose real table is in the database moves the
            ' transaction's rows to it, in the columns both have; a repeated transfer replaces them. The
            ' order-process, kitchen-display and e-voucher rows stay for the day: the end of day moves them.
            Dim pairs As DataTable = StubSql.Query(conn, "Select f.TABLE_NAME As FrontTable, r.TABLE_NAME As RealTable " & _
                "From information_schema.TABLES f Join information_schema.TABLES r On r.TABLE_SCHEMA = f.TABLE_SCHEMA " & _
                "AND r.TABLE_NAME = Left(f.TABLE_NAME, Char_Length(f.TABLE_NAME) - 5) " & _
                "Where f.TABLE_SCHEMA = Database() AND f.TABLE_NAME Like '%Front' AND f.TABLE_NAME Not In " & _
                "('OrderProcessDetailFront', 'KDS_OrderProcessDetailFront', 'KDS_OrderProcessHeaderFront', 'KDSTransactionDetailFront', 'EVoucher_UseInfoFront')")
            Dim sqlTrans As MySqlTransaction = conn.BeginTransaction()
            Try
                For Each pair As DataRow In pairs.Rows
                    MoveRowsToRealTable(conn, pair("FrontTable").ToString(), pair("RealTable").ToString(), " Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
                Next
                StubSql.Execute(conn, "Update OrderTransaction Set UpdateDate = @p2 Where TransactionID = @p0 AND ComputerID = @p1", _
                                transactionID, computerID, StubSql.FromSqlLiteral(updateDateTime))
                sqlTrans.Commit()
            Catch
                sqlTrans.Rollback()
                Throw
            End Try
            Return True
        End Function

        Public Shared Sub TransferNormalTranactionToDepositTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                 ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                                 ByVal computerID As Integer, ByVal updateDateTime As String, ByRef resultText As String)
            ' The goods of a deposit bill (its orders set aside with a negative status) and their comments are kept in the
            ' deposit tables, from which the pickup bill is made; the front rows stay.
            StubSql.Execute(conn, "Delete From DepositOrderDetail Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
            StubSql.Execute(conn, "Insert Into DepositOrderDetail(DepositOrderID, TransactionID, ComputerID, Amount, HasServiceCharge, OtherProductName, Price, ProductID, " & _
                            "ProductSetType, PromotionNPriceID, PromotionPriceID, SalePrice, TotalPrice, TotalRetailPrice, VATType, VoidStaffID) " & _
                            "Select OrderDetailID, TransactionID, ComputerID, Amount, HasServiceCharge, OtherFoodName, Price, ProductID, ProductSetType, PromotionNPriceID, " & _
                            "PromotionPriceID, Amount * Price, Amount * Price, Amount * RetailPrice, VATType, VoidStaffID From OrderDetailFront " & _
                            "Where TransactionID = @p0 AND ComputerID = @p1 AND OrderStatusID < 0", transactionID, computerID)
            StubSql.Execute(conn, "Delete From DepositOrderCommentDetailLink Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
            StubSql.Execute(conn, "Insert Into DepositOrderCommentDetailLink(TransactionID, ComputerID, Amount, CommentForOrderID, OrderDetailID, ProductCode, ProductID, " & _
                            "ProductSetType, ShopID) Select c.TransactionID, c.ComputerID, c.Amount, c.CommentForOrderID, c.OrderDetailID, c.ProductCode, c.ProductID, " & _
                            "c.ProductSetType, c.ShopID From OrderCommentLinkFront c Join OrderDetailFront od On od.TransactionID = c.TransactionID AND " & _
                            "od.ComputerID = c.ComputerID AND od.OrderDetailID = c.OrderDetailID Where c.TransactionID = @p0 AND c.ComputerID = @p1 AND od.OrderStatusID < 0", _
                            transactionID, computerID)
        End Sub

        Public Shared Sub TransferDeliveryTransferOutFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                          ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                                          ByVal computerID As Integer)
            ' The order's transfer-out row (send status and time included) replaces its real copy; the front row stays.
            StubSql.Execute(conn, "Delete From Delivery_TransferOutTransaction Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
            StubSql.Execute(conn, "Insert Into Delivery_TransferOutTransaction Select * From Delivery_TransferOutTransactionFront " & _
                            "Where TransactionID = @p0 AND ComputerID = @p1", transactionID, computerID)
        End Sub

        Public Shared Sub TransferOrderProcessFromOneDayFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                             ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                             ByVal shopID As Integer)
            ' The checker system's rows of the day's bills of the shop.
            MoveRowsToRealTable(conn, "OrderProcessDetailFront", "OrderProcessDetail", DayBillsWhere, StubSql.FromSqlLiteral(saleDate), shopID)
        End Sub

        Public Shared Sub TransferKDSOrderProcessHeaderAndDetailFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                                     ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                                     ByVal shopID As Integer)
            ' The kitchen display's bills of the day and shop, after the rows and headers of their orders.
            Const dayHeaders As String = " Where SaleDate = @p0 AND ShopID = @p1"
            For Each table As String In {"KDS_OrderProcessDetail", "KDS_OrderProcessHeader"}
                MoveRowsToRealTable(conn, table & "Front", table,
                                    " Where (TransactionID, ComputerID) In (Select TransactionID, ComputerID From KDSTransactionDetailFront" & dayHeaders & ")",
                                    StubSql.FromSqlLiteral(saleDate), shopID)
            Next
            MoveRowsToRealTable(conn, "KDSTransactionDetailFront", "KDSTransactionDetail", dayHeaders, StubSql.FromSqlLiteral(saleDate), shopID)
        End Sub

        Public Shared Sub TransferEVoucherUseInfoFromFrontToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                      ByVal sqlTrans As MySqlTransaction, ByVal saleDate As String,
                                                                      ByVal shopID As Integer)
            ' The e-vouchers used on the day's bills of the shop.
            MoveRowsToRealTable(conn, "EVoucher_UseInfoFront", "EVoucher_UseInfo", DayBillsWhere, StubSql.FromSqlLiteral(saleDate), shopID)
        End Sub

        ''' <summary>The bills (front or real) of sale date @p0 and shop @p1.</summary>
        Private Const DayBillsWhere As String = " Where (TransactionID, ComputerID) In (Select TransactionID, ComputerID From OrderTransactionFront " & _
            "Where SaleDate = @p0 AND ShopID = @p1 Union Select TransactionID, ComputerID From OrderTransaction Where SaleDate = @p0 AND ShopID = @p1)"

        ''' <summary>Moves the front table's rows that whereClause (on @p0 and @p1) picks to the real table, in the columns both
        ''' have: the real rows of those transactions are replaced, then the rows leave the front table. A table whose rows
        ''' are not a transaction's (no TransactionID and ComputerID in both) is left as it is.</summary>
        Private Shared Sub MoveRowsToRealTable(ByVal conn As MySqlConnection, ByVal frontTable As String, ByVal realTable As String,
                                               ByVal whereClause As String, ByVal p0 As Object, ByVal p1 As Object)
            Dim columns As New List(Of String)
            For Each col As DataRow In StubSql.Query(conn, "Select f.COLUMN_NAME From information_schema.COLUMNS f Join information_schema.COLUMNS r " & _
                    "On r.TABLE_SCHEMA = f.TABLE_SCHEMA AND r.TABLE_NAME = @p1 AND r.COLUMN_NAME = f.COLUMN_NAME " & _
                    "Where f.TABLE_SCHEMA = Database() AND f.TABLE_NAME = @p0 Order By f.ORDINAL_POSITION", frontTable, realTable).Rows
                columns.Add("`" & col(0).ToString() & "`")
            Next
            If Not (columns.Contains("`TransactionID`") AndAlso columns.Contains("`ComputerID`")) Then Return
            Dim columnList As String = String.Join(", ", columns)
            StubSql.Execute(conn, "Delete From `" & realTable & "` Where (TransactionID, ComputerID) In (Select TransactionID, ComputerID From `" & _
                            frontTable & "`" & whereClause & ")", p0, p1)
            StubSql.Execute(conn, "Insert Into `" & realTable & "`(" & columnList & ") Select " & columnList & " From `" & frontTable & "`" & whereClause, p0, p1)
            StubSql.Execute(conn, "Delete From `" & frontTable & "`" & whereClause, p0, p1)
        End Sub

    End Class

End Namespace
