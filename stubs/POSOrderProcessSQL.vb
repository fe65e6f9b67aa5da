' Stand-in for the maker's POSOrderProcessSQL library: its order-processing (kitchen display) SQL helpers,
' rebuilt from their callers in src/. Only the members src/ calls.
Namespace POSOrderProcessSQL

    Public Class POSOrderProcessSQL

        Public Shared Function SetTableIDToOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, ByVal shopID As Integer, Optional ByVal isExcludeFinishOrder As Boolean = False) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_SetTableIDToKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, ByVal isFrontTable As Boolean) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_SetTableIDToKDSOrderProcessDetailFrontForSplitOrCombineTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal listOfTableID As String, ByVal tableID As Integer, ByVal isCombineTable As Boolean, ByVal isSplitTable As Boolean) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_MoveAllKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderDetailID() As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderDetailID() As Integer, ByVal toTableID As Integer, ByVal shopID As Integer, ByVal saleDate As Date, ByVal isFrontTable As Boolean) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_InsertNewKDSTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_MoveKDSOrderProcessDetailToNewKDSOrderProcessDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderDetailID As Integer, ByVal fromTableID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderDetailID As Integer, ByVal toTableID As Integer, ByVal moveAmount As Decimal, ByVal saleDate As Date, ByVal isForSplitTransaction As Boolean, ByVal fromSplitName As String, ByVal toSplitName As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function KDS_UpdateTransactionReferenceNoAndIsPaidInHeader(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal transactionReferenceNo As String, ByVal isPaid As Integer) As Integer
            Throw New NotImplementedException()
        End Function

    End Class

    ' Imported by src/ (Imports POSOrderProcessSQL.pRoMiSe); no member of it is called from src/.
    Public Class pRoMiSe
    End Class

End Namespace
