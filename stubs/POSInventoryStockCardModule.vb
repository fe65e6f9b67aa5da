' Stand-in for the maker's POSInventoryStockCardModule library: the stock card, here the list of
' materials at or below their minimum stock, rebuilt from its callers in src/. Only the members
' src/ calls are declared.
Namespace POSInventoryStockCardModule

    ''' <summary>Program property minimumStockOption: which materials the minimum stock list shows
    ''' (Class_POSMain.vb RefreshCurrentMinimumStockList).</summary>
    Public Enum enumMInimumStockListOption
        isShowFullList = 0
        isShowLesserEqualMinimumStock = 1
        isShowLesserEqualMinimumSaleStock = 2
    End Enum

    Public Class StockCardModule

        Public Enum ReturnLessThanMinimumStockType
            NoCheckMinimumStock = 0
            ReturnLessThanMinimumStock = 1
            ReturnLessThanEqualMinimumStock = 2
            ReturnLessThanEqualMinimumSaleStock = 3
        End Enum

        Public Shared Function ReturnListOfMinimumStockDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                              ByVal inventoryID As Integer, ByVal stockDate As Date,
                                                              ByVal optionFlag As Boolean, ByVal optionID As Integer,
                                                              ByVal option1 As Integer, ByVal option2 As Integer, ByVal option3 As Integer,
                                                              ByVal returnType As ReturnLessThanMinimumStockType, ByVal staffID As Integer,
                                                              ByRef minimumStockList As List(Of MaterialForDisplayMinimumStock_Data),
                                                              ByRef resultText As String) As Boolean
            minimumStockList = New List(Of MaterialForDisplayMinimumStock_Data)
            If returnType = ReturnLessThanMinimumStockType.NoCheckMinimumStock Then Return True
            Dim limit As String = If(returnType = ReturnLessThanMinimumStockType.ReturnLessThanEqualMinimumSaleStock, "m.MinimumSaleStock", "m.MinimumStock")
            Dim compare As String = If(returnType = ReturnLessThanMinimumStockType.ReturnLessThanMinimumStock, " < ", " <= ")
            ' Current stock: the sum of the material's stock card rows in this inventory up to the stock date.
            Dim dt As DataTable = StubSql.Query(conn, "Select m.MaterialID, m.MaterialCode, m.MaterialName, m.UnitName, " & limit & " As MinAmount, " &
                " (Select IfNull(Sum(c.Amount), 0) From StockCard c Where c.MaterialID = m.MaterialID AND c.InventoryID = @p0 AND c.StockDate <= @p1) As CurrentAmount" &
                " From Materials m Where m.Deleted = 0 Having CurrentAmount" & compare & "MinAmount Order By m.MaterialCode", inventoryID, stockDate.Date)
            For Each r As DataRow In dt.Rows
                minimumStockList.Add(New MaterialForDisplayMinimumStock_Data With {.MaterialID = CInt(r("MaterialID")), .MaterialCode = r("MaterialCode").ToString(),
                    .MaterialName = r("MaterialName").ToString(), .MimimumStock_DisplayAmount = CDec(r("MinAmount")), .CurrentStock_DisplayAmount = CDec(r("CurrentAmount")),
                    .UnitName = r("UnitName").ToString()})
            Next
            Return True
        End Function

    End Class

    ''' <summary>One material of the minimum stock list (frmListMaterialMinimumStock).</summary>
    Public Class MaterialForDisplayMinimumStock_Data
        Public MaterialID As Integer
        Public MaterialCode As String
        Public MaterialName As String
        Public MimimumStock_DisplayAmount As Decimal
        Public CurrentStock_DisplayAmount As Decimal
        Public UnitName As String
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class pRoMiSeInventoryStockCard
    End Class

    ''' <summary>Imported by src/frmListMaterialMinimumStock.vb; nothing of it is called.</summary>
    Public Class InventoryModule
    End Class

End Namespace
