' Stand-in for the maker's POSCalculateGPOrderModule library (sale and gross-profit figures of each order
' line), rebuilt from its callers in src/.
' The GP cost engine would outgrow its callers: CalculateOrderDetailForGP and CheckAndReCalculateForMissingGP are
' PLAIN STAND-INS (no GP is calculated; one line each to the stand-in log, StandInLog).

Namespace POSCalculateGPOrderModule

    Public Class POSCalculateGPOrder

        Public Shared Function CalculateOrderDetailForGP(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                         ByVal transactionID As Integer, ByVal computerID As Integer, ByVal saleDate As Date,
                                                         ByVal shopID As Integer, ByVal shopVAT As Decimal, ByVal serviceCharge As Decimal,
                                                         ByVal serviceChargeType As Integer, ByVal isFrontTable As Boolean,
                                                         ByRef resultText As String) As Boolean
            StandInLog.Write("POSCalculateGPOrder.CalculateOrderDetailForGP", "TransactionID=" & transactionID, "ComputerID=" & computerID, _
                             "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "ShopID=" & shopID)
            resultText = ""
            Return True
        End Function

        Public Shared Function CheckAndReCalculateForMissingGP(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                               ByVal saleDate As Date, ByVal shopID As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSCalculateGPOrder.CheckAndReCalculateForMissingGP", "SaleDate=" & saleDate.ToString("yyyy-MM-dd"), "ShopID=" & shopID)
            resultText = ""
            Return True
        End Function

    End Class

End Namespace
