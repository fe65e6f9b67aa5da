' Stand-in for the maker's POSBitSlot library (the time-slot bookings of spa products), rebuilt from its
' callers in src/.
' This is the project's own data logic, not a device or another system: it is not written yet and throws
' NotImplementedException.

Namespace POSBitSlot

    Public Class BitSlotControl

        Public Shared Sub ClearSlotTimeForCompleteSpaProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                             ByVal sqlTrans As MySqlTransaction, ByVal transactionID As Integer,
                                                             ByVal computerID As Integer, ByVal saleDate As Date,
                                                             ByVal noRangeInHour As Integer, ByVal noMinuteInRange As Integer)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
