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
            Throw New NotImplementedException()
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
