''' <summary>
''' The front-end program's part, and no more: open the database of App.config, load the front-end state from
''' it, create the transaction library and open a transaction on an empty table, then read it back.
''' </summary>
Module Program

    Function Main() As Integer
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("POS").ConnectionString
        Dim shopID As Integer = CInt(ConfigurationManager.AppSettings("ShopID"))
        Dim computerID As Integer = CInt(ConfigurationManager.AppSettings("ComputerID"))
        Dim staffID As Integer = CInt(ConfigurationManager.AppSettings("StaffID"))
        Dim tableID As Integer = CInt(ConfigurationManager.AppSettings("TableID"))

        Using conn As New MySqlConnection(connectionString)
            conn.Open()
            Dim dbUtil As New POSMySQL.POSControl.CDBUtil(connectionString)

            clsUtilData.POSShopID = shopID
            clsUtilData.POSComputerID = computerID
            clsUtilData.POSCurrentDate = CDate(dbUtil.List("Select CurDate()", conn).Rows(0)(0))
            clsUtilData.POSProgramPropertyList = dbUtil.List("Select PropertyID, PropertyValue, PropertyTextValue From ProgramProperty", conn)
            clsUtilData.SetPOSMainProperty(dbUtil, conn)
            clsUtilData.SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID)
            clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, staffID)
            clsUtilData.SetStaffDetail(dbUtil, conn, staffID)

            Dim manager As New POSMainManageTransaction.POSMainManageTransaction(dbUtil, conn)
            Dim transactionID, transComputerID As Integer
            Dim tableStatus As TableStatus
            Dim resultText As String = ""
            If Not manager.OpenNewTransactionFromEmptyTable(tableID, 2, "Walk-in", 0, transactionID, transComputerID, tableStatus, resultText) Then
                Console.WriteLine("Could not open table " & tableID & ": " & resultText)
                Return 1
            End If

            Dim transDetail As New Data_TransactionDetail
            If Not manager.RefreshTransactionDetail(tableID, transDetail, resultText) Then
                Console.WriteLine("Could not read table " & tableID & " back: " & resultText)
                Return 1
            End If
            Console.WriteLine("Transaction " & transDetail.TransactionID & " (computer " & transDetail.ComputerID & ") on table " &
                              transDetail.TableID & ", table status " & tableStatus.ToString() & ", transaction status " &
                              transDetail.TransactionStatus & ", " & transDetail.NoCustomer & " customers, " &
                              transDetail.OrderList.Count & " orders")
        End Using
        Return 0
    End Function

End Module
