' Stand-in for the maker's POSInventoryAtFront library: stock documents made at the front end
' (daily/weekly stock counts at end of day, average cost for stock-only payments, count of
' unapproved stock counts), rebuilt from its callers in src/. Only the members src/ calls are
' declared.
Namespace POSInventoryAtFront

    Public Class POSInventoryAtFront

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        ''' <summary>PLAIN STAND-IN (the inventory engine's stock counts): no count is made; one stand-in log line.</summary>
        Public Function AutoDailyWeeklyStockCountMaterial(ByVal stockDate As Date, ByVal inventoryID As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSInventoryAtFront.AutoDailyWeeklyStockCountMaterial", "StockDate=" & stockDate.ToString("yyyy-MM-dd"), "InventoryID=" & inventoryID)
            resultText = ""
            Return True
        End Function

        ''' <summary>PLAIN STAND-IN (the inventory engine's stock counts): no count is made; one stand-in log line.</summary>
        Public Function AutoCreateDailyWeeklyStockCountForMajor(ByVal stockDate As Date, ByVal shopID As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSInventoryAtFront.AutoCreateDailyWeeklyStockCountForMajor", "StockDate=" & stockDate.ToString("yyyy-MM-dd"), "ShopID=" & shopID)
            resultText = ""
            Return True
        End Function

        ''' <summary>documentNoList and stockInventoryIDList are comma-separated lists.
        ''' PLAIN STAND-IN (the inventory engine's average cost): no cost is written; one stand-in log line.</summary>
        Public Function SetAvgCostIntoDocDetailForStockOnlyPayment(ByVal documentNoList As String, ByVal saleDate As Date,
                                                                   ByVal stockInventoryIDList As String, ByRef resultText As String) As Boolean
            StandInLog.Write("POSInventoryAtFront.SetAvgCostIntoDocDetailForStockOnlyPayment", "DocumentTypes=" & documentNoList,
                             "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "StockInventoryIDs=" & stockInventoryIDList)
            resultText = ""
            Return True
        End Function

        ''' <summary>Stock counts (types 24, 30, 7 as in HasStockCountDocument) of this inventory still at status 1, not approved (2).</summary>
        Public Function GetNumberAlertNotApproveStockCountDocument() As Integer
            Return CInt(StubSql.Query(_conn, "Select Count(*) From Document Where ProductLevelID = @p0 AND DocumentTypeID IN (24,30,7) AND DocumentStatus = 1",
                                      FrontUtil.clsUtilData.POSInvID).Rows(0)(0))
        End Function

    End Class

    ''' <summary>Imported by src/POSTransactionSQL.HoldOrderAndDelivery.vb; nothing of it is called.</summary>
    Public Class clsInventoryAtFront
    End Class

End Namespace
