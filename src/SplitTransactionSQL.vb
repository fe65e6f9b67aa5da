''' <summary>
''' Builds MySQL statements for split bills and runs them through the supplied CDBUtil on the
''' caller's connection. SplitOrderTransactionFront links each split transaction
''' (SplitTransactionID, SplitComputerID) to its original (OriginalTransactionID,
''' OriginalComputerID) and gives it a SplitNo. The read methods join these links to
''' OrderTransactionFront or OrderDetailFront. InsertNewSplitTransaction adds a link,
''' UpdateIsSplitTransaction sets a flag on a transaction row, and the ClearSplitTransaction
''' overloads remove links together with the split transactions' front rows. All IDs are
''' concatenated into the SQL text as numbers.
''' </summary>
Class SplitTransactionSQL

    Public Shared Function GetSplitTransactionFromOriginalTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal originalTransID As Integer, ByVal originalTransComID As Integer _
                                                                      , splitNo As Integer) As DataTable
        ' Joins each link to its split transaction's front row, so a link whose split transaction
        ' row is missing is not returned.
        Dim sql As String = "Select sp.*, ot.TableID, ot.ReceiptID, ot.TransactionStatusID From SplitOrderTransactionFront sp, OrderTransactionFront ot Where sp.OriginalTransactionID = " & _
            originalTransID & " AND sp.OriginalComputerID = " & originalTransComID & " AND  sp.SplitTransactionID = ot.TransactionID AND sp.SplitComputerID = ot.ComputerID "

        ' A splitNo of 0 returns every split of the original, ordered by SplitNo. Any other value
        ' narrows the result to that one split; for example, 2 appends AND sp.SplitNo = 2.
        If splitNo <> 0 Then sql = sql & " AND sp.SplitNo = " & splitNo
        sql = sql & " Order By SplitNo "

        Return dbUtil.List(sql, objCnn)
    End Function

    Public Shared Function GetSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal splitTransID As Integer, ByVal splitTransComID As Integer) As DataTable
        ' Filters on the split side of the key, so the result holds the original transaction's IDs
        ' and the SplitNo for one split transaction.
        Dim sql As String = "Select * From SplitOrderTransactionFront Where SplitTransactionID = " & splitTransID & " AND SplitComputerID = " & splitTransComID
        Return dbUtil.List(sql, objCnn)
    End Function

    Public Shared Function GetSplitNoAndOriginalTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal splitTransID As Integer, ByVal splitTransComID As Integer, isFrontTable As Boolean) As DataTable

        Dim tableSplitView As String
        ' Chooses between the front tables and the SplitOrderTransaction/OrderTransaction pair.
        ' Both pairs use the same column names, so the rest of the query is shared.
        If isFrontTable = True Then
            tableSplitView = " SplitOrderTransactionFront sp, OrderTransactionFront ot "
        Else
            tableSplitView = " SplitOrderTransaction sp, OrderTransaction ot "
        End If

        ' Joins on the original side of the link, unlike
        ' GetSplitTransactionFromOriginalTransaction. It returns the original transaction's row
        ' plus the SplitNo of the given split.
        Dim sql As String = "Select ot.*, sp.SplitNo From " & tableSplitView & "Where sp.SplitTransactionID = " & _
            splitTransID & " AND sp.SplitComputerID = " & splitTransComID & " AND  sp.OriginalTransactionID = ot.TransactionID AND sp.OriginalComputerID = ot.ComputerID "
        Return dbUtil.List(sql, objCnn)

    End Function

    Public Shared Function InsertNewSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal splitTransID As Integer, ByVal splitTransComID As Integer _
                , ByVal originalTransID As Integer, ByVal originalTransComID As Integer, ByVal splitNo As Integer _
                , ByVal splitTime As String, ByVal splitStaffID As Integer, ByVal splitComID As Integer) As Integer
        ' splitTime goes into the VALUES list without quotes, so the caller must pass it already
        ' in a form MySQL accepts as a literal. SplitTransactionStatusID is always written as 1.
        ' The method returns whatever sqlExecute returns.
        Dim sql As String = "Insert INTO SplitOrderTransactionFront(SplitTransactionID, SplitComputerID, OriginalTransactionID, OriginalComputerID, " & _
                            " SplitNo, SplitTime, SplitStaffID, SplitFromComputerID, SplitTransactionStatusID) VALUES(" & splitTransID & ", " & splitTransComID & ", " & _
                            originalTransID & ", " & originalTransComID & ", " & splitNo & ", " & splitTime & ", " & splitStaffID & ", " & splitComID & ", " & 1 & ") "
        Return dbUtil.sqlExecute(sql, objCnn)

    End Function

    Public Shared Function UpdateIsSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                , ByVal isSplit As Integer) As Integer
        ' Writes isSplit exactly as given, so the caller decides the flag value;
        ' SplitOrderTransactionFront is not touched.
        Dim sql As String = "Update OrderTransactionFront Set IsSplitTransaction = " & isSplit & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    Public Shared Function ClearSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal originalTransID As Integer, ByVal originalComID As Integer _
                                                 , splitNo As Integer) As Integer

        Dim splitSQL As String
        ' Here -1, not 0, selects every split of the original; a splitNo of 0 would match only
        ' links whose SplitNo is 0.
        If splitNo = -1 Then
            splitSQL = ""
        Else
            splitSQL = " AND SplitNo = " & splitNo
        End If

        ' Reads the links first so that each split transaction's key is known before its rows are
        ' deleted.
        Dim sql As String = "Select * From SplitOrderTransactionFront Where OriginalTransactionID = " & originalTransID & " AND OriginalComputerID = " & originalComID & splitSQL
        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        Dim i As Integer
        ' For each link, deletes the link row and then the split transaction's
        ' OrderTransactionFront row. The original transaction's row is not deleted. With no
        ' matching links the loop does nothing.
        For i = 0 To dt.Rows.Count - 1
            sql = "Delete From SplitOrderTransactionFront Where SplitTransactionID = " & dt.Rows(i)("SplitTransactionID") & " AND " & _
            " SplitComputerID = " & dt.Rows(i)("SplitComputerID")
            dbUtil.sqlExecute(sql, objCnn)

            sql = "Delete From OrderTransactionFront Where TransactionID = " & dt.Rows(i)("SplitTransactionID") & " AND " & _
            " ComputerID = " & dt.Rows(i)("SplitComputerID")
            dbUtil.sqlExecute(sql, objCnn)
        Next

    End Function

    Public Shared Function ClearSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal splitTransID As Integer, ByVal splitTransComID As Integer) As Integer

        ' Deletes one split by its own key, in the same order as the loop in the other overload:
        ' the link first, then the transaction row.
        Dim sql As String = "Delete From SplitOrderTransactionFront Where SplitTransactionID = " & splitTransID & " AND SplitComputerID = " & splitTransComID
        dbUtil.sqlExecute(sql, objCnn)

        sql = "Delete From OrderTransactionFront Where TransactionID = " & splitTransID & " AND ComputerID = " & splitTransComID
        dbUtil.sqlExecute(sql, objCnn)

    End Function

    Public Shared Function IsTransactionHasSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal originalTransID As Integer, ByVal originalComID As Integer, ByVal notIncludeTransID As Integer, ByVal notIncludeTransComID As Integer) As Boolean
        Dim sql As String = "Select * From SplitOrderTransactionFront Where OriginalTransactionID = " & originalTransID & " AND OriginalComputerID = " & originalComID
        ' notIncludeTransID is an Integer, so comparing it with Nothing tests for non-zero.
        ' Passing 0 counts every split of the original. A non-zero ID leaves that one split out,
        ' so the result tells whether any other split exists.
        If notIncludeTransID <> Nothing Then
            sql = sql & " AND NOT (SplitTransactionID = " & notIncludeTransID & " AND SplitComputerID = " & notIncludeTransComID & ") "
        End If

        Dim dt As DataTable = dbUtil.List(sql, objCnn)
        ' True when at least one matching link row exists.
        If dt.Rows.Count = 0 Then Return False Else Return True
    End Function

    Public Shared Function GetAllOrderDetailFromSplitTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal originalTransID As Integer, ByVal originalTransComID As Integer) As DataTable

        ' The first branch covers catalogue items (ProductID not 0) and takes their code and name
        ' from Products. The second covers ProductID 0 lines, with an empty code and OtherFoodName
        ' as the name. UNION merges both branches and drops identical rows. The final Order By
        ' sorts the combined rows by computer, split transaction and detail ID.
        Dim sql As String = "Select od.TransactionID, od.ComputerID, od.OrderDetailID as OrderID, od.ProductID, p.ProductCode, p.ProductName, " & _
            " od.Amount, od.Price, od.SaleMode, od.DiscountAllow, od.VATType, od.PromotionPriceID, od.ProductSetType, od.OrderStatusID, " & _
            " od.Comment From SplitOrderTransactionFront s, OrderDetailFront od, Products p Where s.OriginalTransactionID = " & originalTransID & _
            " AND s.OriginalComputerID = " & originalTransComID & " AND  s.SplitTransactionID = od.TransactionID AND s.SplitComputerID = od.ComputerID AND od.ProductID = p.ProductID AND " & _
            " od.ProductID <> 0 " & _
            " UNION " & _
            "Select od.TransactionID, od.ComputerID, od.OrderDetailID as OrderID, od.ProductID, '', od.OtherFoodName, " & _
            " od.Amount, od.Price, od.SaleMode, od.DiscountAllow, od.VATType, od.PromotionPriceID, od.ProductSetType, od.OrderStatusID, " & _
            " od.Comment From SplitOrderTransactionFront s, OrderDetailFront od Where s.OriginalTransactionID = " & originalTransID & _
            " AND s.OriginalComputerID = " & originalTransComID & " AND  s.SplitTransactionID = od.TransactionID AND s.SplitComputerID = od.ComputerID AND od.ProductID = 0" & _
            " Order By ComputerID, TransactionID, OrderID "

        Return dbUtil.List(sql, objCnn)

    End Function

    Public Shared Function ListAllProductIDFromOrderDetailForCheckCanOrderTogether(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As String
        Dim orderStatusList As String = CStr(2) & ", " & CStr(1) & ", " & _
                                    CStr(5)
        ' Distinct keeps each product only once, even if several detail lines of the transaction
        ' hold it.
        Dim sql As String = "Select Distinct ProductID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND ProductID <> 0 AND OrderStatusID IN (" & orderStatusList & ") "
        Dim dt As DataTable = dbUtil.List(sql, objCnn)

        Dim i As Integer
        Dim productID As String = ""
        ' Appends each ID followed by a comma and a space; for example, IDs 12 and 15 build "12,
        ' 15, ".
        For i = 0 To dt.Rows.Count - 1
            productID = productID & dt.Rows(i)("ProductID") & ", "
        Next

        ' Cuts the trailing comma and space, turning "12, 15, " into "12, 15". With no matching
        ' rows the method returns an empty string, so a caller placing the result in an IN list
        ' has to handle that case.
        If productID <> "" Then productID = Mid(productID, 1, Len(productID) - 2)

        Return productID
    End Function

End Class
