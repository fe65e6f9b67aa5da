' Stand-in for the maker's POSOrderProcessSQL library: its order-processing (kitchen display) SQL helpers,
' rebuilt from their callers in src/. Only the members src/ calls.
Namespace POSOrderProcessSQL

    Public Class POSOrderProcessSQL

        Public Shared Function SetTableIDToOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, ByVal shopID As Integer, Optional ByVal isExcludeFinishOrder As Boolean = False) As Integer
            ' The checker's order-process rows of the bill follow it to tableID; finished ones stay where they were served when excluded.
            Return StubSql.Execute(objCnn, "Update OrderProcessDetailFront Set TableID = @p2 Where TransactionID = @p0 AND ComputerID = @p1 AND ShopID = @p3" & _
                                   If(isExcludeFinishOrder, " AND FinishDateTime Is Null", ""), transID, transComID, tableID, shopID)
        End Function

        Public Shared Function KDS_SetTableIDToKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, ByVal isFrontTable As Boolean) As Integer
            Return StubSql.Execute(objCnn, "Update KDS_OrderProcessDetailFront Set TableID = @p2 Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID, tableID)
        End Function

        Public Shared Function KDS_SetTableIDToKDSOrderProcessDetailFrontForSplitOrCombineTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal listOfTableID As String, ByVal tableID As Integer, ByVal isCombineTable As Boolean, ByVal isSplitTable As Boolean) As Integer
            ' The bill's kitchen-display rows on any table of listOfTableID ("2, 3, 1") go to tableID.
            Dim values As New List(Of Object) From {transID, transComID, tableID}
            Return StubSql.Execute(objCnn, "Update KDS_OrderProcessDetailFront Set TableID = @p2 Where TransactionID = @p0 AND ComputerID = @p1 AND TableID In (" & _
                                   StubSql.InList(listOfTableID, values) & ")", values.ToArray())
        End Function

        Public Shared Function KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderDetailID() As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderDetailID() As Integer, ByVal toTableID As Integer, ByVal shopID As Integer, ByVal saleDate As Date, ByVal isSetToTableID As Boolean) As Integer
            ' Each moved order's rows (fromOrderDetailID(i)) become those of its new order (toOrderDetailID(i)), on toTableID unless the
            ' caller sets the tables itself afterwards (a combine), under the target bill's kitchen-display header (made for the shop
            ' and sale date when it has none).
            StubSql.Execute(objCnn, "Insert Ignore Into KDSTransactionDetailFront(TransactionID, ComputerID, ShopID, SaleDate) Values(@p0, @p1, @p2, @p3)", _
                            toTransID, toTransComID, shopID, saleDate.Date)
            Dim count As Integer = 0
            For i As Integer = 0 To fromOrderDetailID.Length - 1
                count += StubSql.Execute(objCnn, "Update KDS_OrderProcessDetailFront Set TransactionID = @p3, ComputerID = @p4, OrderDetailID = @p5, " & _
                                         "TableID = If(@p7, @p6, TableID) Where TransactionID = @p0 AND ComputerID = @p1 AND OrderDetailID = @p2", _
                                         fromTransID, fromTransComID, fromOrderDetailID(i), toTransID, toTransComID, toOrderDetailID(i), toTableID, isSetToTableID)
            Next
            Return count
        End Function

        Public Shared Function KDS_InsertNewKDSTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            ' The bill goes on the kitchen display as a new incomplete transaction started now by the logged-in staff (a row it had is replaced).
            StubSql.Execute(objCnn, "Delete From KDSTransactionDetailFront Where TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
            Return StubSql.Execute(objCnn, "Insert Into KDSTransactionDetailFront(TransactionID, ComputerID, TransactionName, StartStaffID, StartDateTime, KDSStatus, SaleDate, ShopID) " & _
                                   "Select TransactionID, ComputerID, TransactionName, @p2, Now(), @p3, SaleDate, ShopID From OrderTransactionFront Where TransactionID = @p0 AND ComputerID = @p1", _
                                   transID, transComID, FrontUtil.clsUtilData.POSStaffData.iStaffID, CInt(POSTypeClass.Data_KDSTransactionDetail.DataKitchenDisplayTransactionStatus.InComplete))
        End Function

        Public Shared Function KDS_MoveKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderDetailID As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderDetailID As Integer, ByVal toTableID As Integer, ByVal moveAmount As Decimal, ByVal saleDate As Date, ByVal isForSplitTransaction As Boolean, ByVal fromSplitName As String, ByVal toSplitName As String) As Integer
            ' One whole order moved to another bill: its rows go with it, as in KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront.
            Return KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(dbUtil, objCnn, fromTransID, fromTransComID, {fromOrderDetailID}, fromTableID, _
                                                                                  toTransID, toTransComID, {toOrderDetailID}, toTableID, FrontUtil.clsUtilData.POSShopID, saleDate, True)
        End Function

        Public Shared Function KDS_UpdateTransactionReferenceNoAndIsPaidInHeader(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal transactionReferenceNo As String, ByVal isPaid As Integer) As Integer
            Return StubSql.Execute(objCnn, "Update KDS_OrderProcessHeaderFront Set TransactionReferenceNo = @p2, IsPaid = @p3 Where TransactionID = @p0 AND ComputerID = @p1", _
                                   transID, transComID, transactionReferenceNo, isPaid)
        End Function

    End Class

    ' Imported by src/ (Imports POSOrderProcessSQL.pRoMiSe); no member of it is called from src/.
    Public Class pRoMiSe
    End Class

End Namespace
