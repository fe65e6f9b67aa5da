' Takes MySQL write locks on OrderDetailFront, under its own name and under the alias od, for
' copying order detail rows.
Imports POSPaymentModule.POSPayment
Imports POSCalculateGPOrderModule.POSGP
Imports pRoMiSeProgramProperty.ProgramProperty
Imports POSMySQL.POSControl
Partial Friend Class POSTransactionSQL
    Private Shared Function LockTableForCopyOrderDetail(ByVal dbutil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As Integer
        ' MySQL needs a separate lock for each alias a later statement uses while tables are
        ' locked.
        Dim sSQL As String = "Lock Table OrderDetailFront WRITE, OrderDetailFront od WRITE "
        dbutil.sqlExecute(sSQL, objCnn)
    End Function
End Class
