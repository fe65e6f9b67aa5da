' Stand-in for the maker's POSBitSlot library (the time-slot bookings of spa products), rebuilt from its
' callers in src/.
' Spa slot booking is a calculation engine that would outgrow its callers: a plain stand-in (one line to StandInLog).

Namespace POSBitSlot

    Public Class BitSlotControl

        Public Shared Sub ClearSlotTimeForCompleteSpaProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                             ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                             ByVal computerID As Integer, ByVal saleDate As Date,
                                                             ByVal noRangeInHour As Integer, ByVal noMinuteInRange As Integer)
            StandInLog.Write("BitSlotControl.ClearSlotTimeForCompleteSpaProduct", "TransactionID=" & transactionID, "ComputerID=" & computerID, _
                             "SaleDate=" & saleDate.ToString("yyyy-MM-dd"))
        End Sub

    End Class

End Namespace
