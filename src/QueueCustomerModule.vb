' Turns a waiting customer from the front queue into a sales transaction and archives queue rows.
' QueueCustomer_AddNewTransaction reuses the transaction already linked to the queue row.
' Otherwise it creates one from the queue's date, customer name, head count and member price
' group, then writes the new key back to QueueCustomerFront. MoveQueueCustomerToRealTable copies a
' row from QueueCustomerFront into QueueCustomer and deletes it from the front table inside one
' serializable transaction. QueueCustomerSQL builds the SQL strings, and its fromTempTable flag
' picks QueueCustomerFront when True and QueueCustomer when False.
Imports System.Collections.Generic
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports FrontUtil

Module QueueCustomerModule

#Region "QUEUE CUSTOMER FEATURE"
    ''' <summary>
    ''' Only the first row of dtQueue is read, so the caller must pass at least one row. Both paths
    ''' return True, with transactionID and computerID naming the transaction to use.
    ''' </summary>
    Friend Function QueueCustomer_AddNewTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal dtQueue As DataTable, ByVal saleMode As Integer, ByRef transactionID As Integer, _
                                                 ByRef computerID As Integer, ByRef resultText As String) As Boolean

        Dim dtReturn As DataTable
        Dim iPromotionPriceGroupID As Integer

        Dim currentDateTime As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim queueDate As Date
        Dim strCurrentDateTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(currentDateTime)
        Dim customerName As String

        'Add New Transaction
        If (dtQueue.Rows(0)("TransactionID") <> 0 And dtQueue.Rows(0)("ComputerID") <> 0) Then
            ' A queue row already linked to a transaction (both IDs non-zero) returns that
            ' transaction, so repeated calls do not create a second one. Example: TransactionID 0
            ' with ComputerID 5 fails the check, and a new transaction is made.
            transactionID = dtQueue.Rows(0)("TransactionID")
            computerID = dtQueue.Rows(0)("ComputerID")
            resultText = ""
            Return True
        End If

        ' A null QueueDate falls back to the POS business date, and a null CustomerName becomes an
        ' empty string.
        If (Not IsDBNull(dtQueue.Rows(0)("QueueDate"))) Then
            queueDate = dtQueue.Rows(0)("QueueDate")
        Else
            queueDate = clsUtilData.POSCurrentDate
        End If
        If (Not IsDBNull(dtQueue.Rows(0)("CustomerName"))) Then
            customerName = dtQueue.Rows(0)("CustomerName")
        Else
            customerName = ""
        End If

        ' A member ID above 0 looks up the member group, and the price group is resolved from the
        ' server time and the queue date. A member not found, or no member at all, gives price
        ' group 0.
        If (dtQueue.Rows(0)("MemberID") > 0) Then
            'get memberGroupID
            dtReturn = POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, _
                                                clsVariable.POSConn, dtQueue.Rows(0)("MemberID"))

            If (dtReturn.Rows.Count = 0) Then
                iPromotionPriceGroupID = 0
            Else
                iPromotionPriceGroupID = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID( _
                    currentDateTime, dtReturn.Rows(0)("MemberGroupID"), queueDate)
            End If
        Else
            iPromotionPriceGroupID = 0
        End If

        'Add New Transaction
        computerID = clsUtilData.POSComputerID
        ' The new ID is generated for this computer, whatever ComputerID the queue row held.
        transactionID = POSManageTransaction.GetNewTransactionID(clsVariable.POSDBUtil, _
                                                                    clsVariable.POSConn, clsUtilData.POSComputerID)
        ' Creates the transaction under the logged-in staff member, using the queue's head count
        ' and date plus the shop and the price group resolved above.
        POSManageTransaction.AddNewTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                transactionID, computerID, clsUtilData.POSStaffData.iStaffID, customerName, _
                        saleMode, dtQueue.Rows(0)("NoOfCustomer"), queueDate, strCurrentDateTime, clsUtilData.POSShopID, _
                        dtQueue.Rows(0)("MemberID"), iPromotionPriceGroupID)

        'move Queue to QueueTempTable
        'UPdateTransaction
        QueueCustomerSQL.UpdateTransactionInQueueCustomer(clsVariable.POSDBUtil, _
                            clsVariable.POSConn, dtQueue.Rows(0)("QueueID"), dtQueue.Rows(0)("ShopID"), _
                            transactionID, computerID)

        'gen reference number
        If (clsUtilData.POSCreateReferenceNoForTransaction = 1) Then
            ' Reference number creation depends on a setting; its return value is not checked, and
            ' resultText is cleared below.
            Call TransactionModule.AutoCreateTransactionReferenceNo(clsVariable, transactionID, computerID, "", resultText)
        End If

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Returns True after a successful commit, or False with the exception text after the third
    ''' failed attempt.
    ''' </summary>
    Friend Function MoveQueueCustomerToRealTable(ByVal clsVariable As ClassGlobalVariable, ByVal queueID As Integer, _
                                     ByVal shopID As Integer, ByRef resultText As String) As Boolean

        'Move Queue to QueueTempTable
        Dim objTrans As MySqlTransaction
        ' Serializable isolation keeps the copy and the delete together on the shared connection;
        ' the same transaction object serves every retry.
        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)    'Update 2008-11-20
        Dim result As Boolean = False
        Dim i As Integer = 0
        ' Each failure increments i and deletes the queue row from QueueCustomer (fromTempTable
        ' False) before the next copy attempt. Trace: failures at i=1 and i=2 retry, and the third
        ' failure makes i=3, rolls back and returns False.
        While (result = False)
            Try
                QueueCustomerSQL.MoveQueueCustomerToRealTable(clsVariable.POSDBUtil, _
                                clsVariable.POSConn, objTrans, queueID, shopID)
                objTrans.Commit()
                result = True
            Catch ex As Exception
                i = i + 1
                QueueCustomerSQL.DeleteQueueCustomer(clsVariable.POSDBUtil, _
                        clsVariable.POSConn, objTrans, queueID, shopID, False)
                If (i > 2) Then
                    objTrans.Rollback()
                    resultText = ex.ToString
                    Return False
                End If
            End Try
        End While

        resultText = ""
        Return True
    End Function

#End Region
End Module

Friend Class QueueCustomerSQL
#Region "QUEUE CUSTOMER FEATURE"
    ''' <summary>
    ''' updateDate is concatenated as-is, so it must already be a valid SQL value, such as the
    ''' output of FormatDateTimeForMySQL. Returns the sqlExecute result.
    ''' </summary>
    Public Shared Function UpdateQueueCustomerStatus(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                        ByVal objCnn As MySqlConnection, ByVal queueID As Integer, ByVal ShopID As Integer, _
                                                    ByVal queueStatus As Integer, ByVal updateDate As String) As Integer
        Dim querySQL As String

        querySQL = "Update QueueCustomerFront " _
                    & "Set QueueStatusID = " & queueStatus & ", UpdateDateTime = " & updateDate _
                            & " Where QueueID = " & queueID & " AND ShopID = " & ShopID

        Return dbUtil.sqlExecute(querySQL, objCnn)
    End Function

    ''' <summary>
    ''' Check-in writes status 2 and uses the same timestamp for both CheckInDateTime and
    ''' UpdateDateTime.
    ''' </summary>
    Public Shared Function CheckInQueueCustomer(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                       ByVal objCnn As MySqlConnection, ByVal queueID As Integer, ByVal ShopID As Integer, _
                                                   ByVal updateDate As String) As Integer
        Dim querySQL As String

        querySQL = "Update QueueCustomerFront " _
                    & "Set QueueStatusID = " & 2 & ", CheckInDateTime = " & updateDate _
                    & ", UpdateDateTime = " & updateDate _
                            & " Where QueueID = " & queueID & " AND ShopID = " & ShopID

        Return dbUtil.sqlExecute(querySQL, objCnn)
    End Function

    ''' <summary>
    ''' Copies the row, then deletes it, both on objTrans, so a rollback by the caller undoes both
    ''' steps.
    ''' </summary>
    Public Shared Function MoveQueueCustomerToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil,
               ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
               ByVal queueID As Integer, ByVal ShopID As Integer) As Integer
        Dim querySQL As String

        querySQL = "Insert INTO QueueCustomer(QueueID, ShopID, " _
            & "QueueIndex, QueueGroupID, MemberID, CustomerName, CustomerMobile, NoOfCustomer, QueueNote, " _
            & "QueueDate, QueueStatusID, QueueFromComputerID, TransactionID, ComputerID, " _
            & "InsertDateTime, CheckInDateTime, UpdateDateTime) " _
                        & "Select QueueID, ShopID, QueueIndex, QueueGroupID, MemberID, CustomerName, CustomerMobile, NoOfCustomer, " _
                        & "QueueNote, QueueDate, QueueStatusID, QueueFromComputerID, " _
                        & "TransactionID, ComputerID, InsertDateTime, CheckInDateTime, " _
                        & "UpdateDateTime " _
                        & "From QueueCustomerFront Where QueueID = " & queueID & " AND ShopID = " & ShopID
        dbUtil.sqlExecute(querySQL, objCnn, objTrans)

        querySQL = "Delete From QueueCustomerFront " _
                        & "Where QueueID = " & queueID & " AND ShopID = " & ShopID
        dbUtil.sqlExecute(querySQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Same copy-and-delete as above, but for every queue row of the shop dated before
    ''' beforeQueueDate, which must be a SQL-ready date value. QueueGroupID is not in this column
    ''' list, so archived rows get the column's default.
    ''' </summary>
    Public Shared Function MoveYesterdayQueueCustomerToRealTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
              ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal beforeQueueDate As String, ByVal ShopID As Integer) As Integer

        Dim querySQL As String

        querySQL = "Insert INTO QueueCustomer(QueueID, ShopID, " _
            & "QueueIndex, MemberID, CustomerName, CustomerMobile, NoOfCustomer, QueueNote, " _
            & "QueueDate, QueueStatusID, QueueFromComputerID, TransactionID, ComputerID, " _
            & "InsertDateTime, CheckInDateTime, UpdateDateTime) " _
                        & "Select QueueID, ShopID, QueueIndex, MemberID, CustomerName, CustomerMobile, NoOfCustomer, " _
                        & "QueueNote, QueueDate, QueueStatusID, QueueFromComputerID, " _
                        & "TransactionID, ComputerID, InsertDateTime, CheckInDateTime, " _
                        & "UpdateDateTime " _
                        & "From QueueCustomerFront Where QueueDate < " & beforeQueueDate & " AND ShopID = " & ShopID
        dbUtil.sqlExecute(querySQL, objCnn, objTrans)

        querySQL = "Delete From QueueCustomerFront " _
                        & "Where QueueDate < " & beforeQueueDate & " AND ShopID = " & ShopID
        dbUtil.sqlExecute(querySQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' The table name strings carry their own spaces, which keeps the concatenated statement valid.
    ''' </summary>
    Public Shared Function DeleteQueueCustomer(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
 ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal queueID As Integer, _
 ByVal ShopID As Integer, ByVal fromTempTable As Boolean) As Integer

        Dim querySQL As String
        Dim strTableName As String

        If (fromTempTable = True) Then
            strTableName = " QueueCustomerFront "
        Else
            strTableName = " QueueCustomer "
        End If
        querySQL = "Delete From " & strTableName _
                    & "Where QueueID = " & queueID & " AND ShopID = " & ShopID

        dbUtil.sqlExecute(querySQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Links the front queue row to a transaction; it runs outside any MySqlTransaction.
    ''' </summary>
    Public Shared Function UpdateTransactionInQueueCustomer(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
           ByVal objCnn As MySqlConnection, ByVal queueID As Integer, ByVal ShopID As Integer, _
           ByVal transID As Integer, ByVal transComID As Integer) As Integer

        Dim querySQL As String

        querySQL = "Update QueueCustomerFront " _
                    & "Set TransactionID = " & transID & ", ComputerID = " & transComID _
                    & " Where QueueID = " & queueID & " AND ShopID = " & ShopID

        dbUtil.sqlExecute(querySQL, objCnn)
    End Function

    ''' <summary>
    ''' Selects every column of one queue row from the table chosen by fromTempTable.
    ''' </summary>
    Public Shared Function GetQueueCustomerDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
              ByVal objCnn As MySqlConnection, ByVal queueID As Integer, ByVal shopID As Integer, _
              ByVal fromTempTable As Boolean) As DataTable

        Dim querySQL As String
        Dim strTableName As String

        If (fromTempTable = True) Then
            strTableName = " QueueCustomerFront "
        Else
            strTableName = " QueueCustomer "
        End If

        querySQL = "Select * From " & strTableName _
                    & "Where QueueID = " & queueID & " AND ShopID = " & shopID
        Return dbUtil.List(querySQL, objCnn)
    End Function

    ''' <summary>
    ''' Finds queue rows by their linked transaction key instead of QueueID, without filtering by
    ''' shop.
    ''' </summary>
    Public Shared Function GetQueueCustomerDetailFromTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
              ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
              ByVal fromTempTable As Boolean) As DataTable

        Dim querySQL As String
        Dim strTableName As String

        If (fromTempTable = True) Then
            strTableName = " QueueCustomerFront "
        Else
            strTableName = " QueueCustomer "
        End If

        querySQL = "Select * From " & strTableName _
                    & "Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.List(querySQL, objCnn)
    End Function

#End Region
End Class
