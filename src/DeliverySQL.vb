' Static helpers that build SQL text by string concatenation and run it through a CDBUtil against
' tables for delivery details, dispatcher task links and transfer-out records. Rows are found by
' the pair of transaction ID and computer ID, so every per-transaction update and lookup filters
' on both columns together. Time and date arguments are spliced into the SQL without quotes, so
' callers must pass them already formatted as SQL literals or expressions. Some methods pass a
' transaction to sqlExecute and others run on the bare connection, and most hand back whatever
' sqlExecute returns.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Public Class DeliverySQL

    ''' <summary>
    ''' Records which dispatcher took a delivery, when, and how many tasks that dispatcher was
    ''' carrying, on the delivery detail row for one transaction. dispatchTime goes in unquoted, so
    ''' it must arrive as a ready SQL value such as a quoted timestamp.
    ''' </summary>
    Public Shared Function UpdateDispatcherInDelivery(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
                                                      ByVal transComID As Integer, ByVal dispatchID As Integer, ByVal dispatchTime As String, _
                                                      ByVal totalTask As Integer) As Integer

        Dim strSQL As String = "Update OrderTransactionDeliveryDetailFront Set DispatchID = " + CStr(dispatchID) + ", DispatchTime = " + dispatchTime + _
                                 ", TotalTaskForDispatcher = " + CStr(totalTask) + _
                               " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Lists the deliveries still open for a dispatcher: rows assigned to dispatchID whose
    ''' CompleteTime is NULL. Once UpdateCompleteTimeInDelivery stores a time on a row, that row
    ''' drops out of this result.
    ''' </summary>
    Public Shared Function GetCurrentDeliveryForThisDispatcher(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dispatchID As Integer) As DataTable
        Dim dt As DataTable
        Dim strSQL As String = "Select * From OrderTransactionDeliveryDetailFront Where DispatchID = " + CStr(dispatchID) + _
                                " AND CompleteTime IS NULL "
        dt = dbUtil.List(strSQL, objCnn)

        Return dt
    End Function

    ''' <summary>
    ''' Links a batch of transactions to one dispatcher. transID and transComID are parallel arrays
    ''' read at the same index, so transComID must be at least as long as transID. With empty arrays
    ''' nothing is deleted or inserted.
    ''' </summary>
    Public Shared Function UpdateDispatcherTaskLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                    ByVal dispatchID As Integer, ByVal transID() As Integer, _
                                                    ByVal transComID() As Integer, ByVal shopID As Integer, _
                                                    ByVal deliveryDate As String, ByVal insertDate As String) As Integer
        Dim strSQL As String
        Dim inti As Integer
        ' Clearing existing links before inserting means a transaction that was assigned earlier
        ' ends up linked only to this dispatcher, not to both.
        For inti = 0 To transID.Length - 1
            strSQL = "Delete From Delivery_DispatcherTaskLinkFront Where TransactionID = " + CStr(transID(inti)) + _
                        " AND ComputerID = " + CStr(transComID(inti))
            dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        Next

        ' The GUID is created once, outside the loop, so every row inserted in this call shares
        ' the same TaskID. For example, assigning three transactions produces three rows that all
        ' carry one TaskID, grouping them as a single task.
        Dim newGUID As String = POSDBSQLFront.POSUtilSQL.CreateNewGUID
        For inti = 0 To transID.Length - 1
            ' deliveryDate and insertDate are concatenated unquoted, so they must already be SQL
            ' literals, while the GUID is quoted.
            strSQL = "Insert INTO Delivery_DispatcherTaskLinkFront(TaskID, DispatchID, TransactionID, ComputerID, ShopID, " + _
                    "DeliveryDate, InsertDateTime) VALUES('" + pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(newGUID) + _
                    "', " + CStr(dispatchID) + ", " + CStr(transID(inti)) + ", " + CStr(transComID(inti)) + ", " + CStr(shopID) + _
                    ", " + deliveryDate + ", " + insertDate + ")"
            dbUtil.sqlExecute(strSQL, objCnn)
        Next

        ' Returns 0 whatever the individual deletes and inserts returned.
        Return 0
    End Function

    ''' <summary>
    ''' Stores transfer-out details for a transaction by upsert: it inserts a row when none exists
    ''' for the transaction and computer pair, and otherwise overwrites the existing row. Text
    ''' fields are passed through ReplaceSuitableStringForSQL and wrapped in quotes; IDs are written
    ''' as plain numbers.
    ''' </summary>
    Public Shared Function AddOrUpdateDeliveryTransferOutTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                     ByVal transComID As Integer, ByVal shopID As Integer, ByVal toShopID As Integer, _
                                     ByVal transferOutName As String, ByVal transferOutTelephone As String, _
                                     ByVal transferOutMobile As String, ByVal transferOutNote As String) As Integer
        Dim strSQL As String
        Dim dt As DataTable

        strSQL = "Select * From Delivery_TransferOutTransactionFront Where TransactionID = " + CStr(transID) + _
                    " AND ComputerID = " + CStr(transComID)
        dt = dbUtil.List(strSQL, objCnn)
        ' An empty result means no record yet, so the insert branch runs. Any existing row leads
        ' to the update, which matches rows by the same key.
        If dt.Rows.Count = 0 Then
            strSQL = "Insert INTO Delivery_TransferOutTransactionFront(TransactionID, ComputerID, ShopID, ToShopID, TransferOutName, TransferOutTelephone, " + _
                        "TransferOutMobile, TransferOutNote) VALUES(" + _
                        CStr(transID) + ", " + _
                        CStr(transComID) + ", " + _
                        CStr(shopID) + ", " + _
                        CStr(toShopID) + ", '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutName) + "', '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutTelephone) + "', '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutMobile) + "', '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutNote) + "') "
        Else
            strSQL = "Update Delivery_TransferOutTransactionFront Set ShopID = " + CStr(shopID) + _
                        ", ToShopID = " + CStr(toShopID) + ", TransferOutName = '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutName) + "', TransferOutTelephone = '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutTelephone) + "', TransferOutMobile = '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutMobile) + "', TransferOutNote = '" + _
                        pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(transferOutNote) + "'" + _
                        " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)
        End If

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Overwrites SourceID on the delivery detail row of one transaction and returns the sqlExecute
    ''' result.
    ''' </summary>
    Public Shared Function UpdateDeliverySourceID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                  ByVal transComID As Integer, ByVal sourceID As Integer) As Integer
        Dim strSQL As String = "Update  OrderTransactionDeliveryDetailFront Set SourceID = " + CStr(sourceID) + _
                                " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)


        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function GetDeliverySourceID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                               ByVal transComID As Integer) As Integer
        Dim dt As DataTable
        Dim strSQL As String = "Select SourceID From OrderTransactionDeliveryDetailFront " + _
                               " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)

        dt = dbUtil.List(strSQL, objCnn)

        ' When no delivery row exists the method returns 0, so a caller cannot tell a missing row
        ' from a stored SourceID of 0.
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            ' Only the first row is read if the key matches more than one.
            Return CInt(dt.Rows(0).Item("SourceID"))
        End If
    End Function

    ''' <summary>
    ''' Stores the time the delivery left for the customer. toCustomerTime is inserted unquoted, so
    ''' it must be a ready SQL value.
    ''' </summary>
    Public Shared Function UpdateToCustomerTimeInDelivery(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                          ByVal transComID As Integer, ByVal toCustomerTime As String) As Integer
        Dim strSQL As String = "Update OrderTransactionDeliveryDetailFront Set ToCustomerTime = " + toCustomerTime + _
                                " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Setting CompleteTime closes the delivery; GetCurrentDeliveryForThisDispatcher lists only
    ''' rows where it is NULL.
    ''' </summary>
    Public Shared Function UpdateCompleteTimeInDelivery(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                          ByVal transComID As Integer, ByVal completeTime As String) As Integer
        Dim strSQL As String = "Update OrderTransactionDeliveryDetailFront Set CompleteTime = " + completeTime + _
                                " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)

        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Updates the send status and send time of an existing transfer-out record inside the caller's
    ''' transaction. It does not create the record, so AddOrUpdateDeliveryTransferOutTransaction
    ''' must have run first, or no row is changed.
    ''' </summary>
    Public Shared Function UpdateSendToStatusForDeliveryTransferOut(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                    ByVal transID As Integer, ByVal transComID As Integer, _
                                                                    ByVal sendToStatus As Integer, ByVal sendTime As String) As Integer
        Dim strSQL As String = "Update Delivery_TransferOutTransactionFront Set SendToStatus = " + CStr(sendToStatus) + _
                                ", SendTime = " + sendTime + _
                               " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function
End Class
