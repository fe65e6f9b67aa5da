''' <summary>
''' The front-end program's part, and no more: open the database of App.config, load the front-end state from
''' it, create the transaction library, open a transaction on an empty table, sell one product on it and pay it in
''' cash, then read the receipt back.
''' </summary>
Module Program

    Function Main() As Integer
        ' Settings come from App.config, and CInt throws if a value there is not a number.
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("POS").ConnectionString
        Dim shopID As Integer = CInt(ConfigurationManager.AppSettings("ShopID"))
        Dim computerID As Integer = CInt(ConfigurationManager.AppSettings("ComputerID"))
        Dim staffID As Integer = CInt(ConfigurationManager.AppSettings("StaffID"))
        Dim tableID As Integer = CInt(ConfigurationManager.AppSettings("TableID"))
        Dim productID As Integer = CInt(ConfigurationManager.AppSettings("ProductID"))

        Using conn As New MySqlConnection(connectionString)
            conn.Open()
            Dim dbUtil As New POSMySQL.POSControl.CDBUtil(connectionString)

            ' LoadFrontState fills the shared clsUtilData before the manager is created, so the
            ' library finds the shop, computer and staff settings already set when it runs.
            FrontState.LoadFrontState(dbUtil, conn, shopID, computerID, staffID)

            Dim manager As New POSMainManageTransaction.POSMainManageTransaction(dbUtil, conn)
            Dim transactionID, transComputerID As Integer
            Dim tableStatus As TableStatus
            Dim resultText As String = ""
            ' If the table cannot be opened, resultText holds the reason, and the program exits
            ' with 1 before anything is sold.
            If Not manager.OpenNewTransactionFromEmptyTable(tableID, 2, "Walk-in", 0, transactionID, transComputerID, tableStatus, resultText) Then
                Console.WriteLine("Could not open table " & tableID & ": " & resultText)
                Return 1
            End If

            Dim transDetail As New Data_TransactionDetail
            Dim paymentResult As New Data_PaymentResult
            Dim payComplete As Boolean
            ' OrElse stops at the first failing step. The refresh loads the table's transaction
            ' into transDetail, the product is added to that detail, and then it is paid. The
            ' failing step's resultText is printed.
            If Not manager.RefreshTransactionDetail(tableID, transDetail, resultText) OrElse
                Not manager.AddNewProduct(productID, 1, 0, transDetail, resultText) OrElse
                Not manager.FastPayTransaction(transDetail, paymentResult, payComplete, resultText) Then
                Console.WriteLine("Could not sell on table " & tableID & ": " & resultText)
                Return 1
            End If

            Dim receipt As New DataTable
            ' The receipt row is looked up by the TransactionID and ComputerID pair from
            ' transDetail, the same pair the library wrote when the bill was paid.
            Using cmd As New MySqlCommand("Select ReceiptID, TransactionStatusID, ReceiptPayPrice From OrderTransactionFront " &
                                          "Where TransactionID = @transID AND ComputerID = @comID", conn), da As New MySqlDataAdapter(cmd)
                cmd.Parameters.AddWithValue("@transID", transDetail.TransactionID)
                cmd.Parameters.AddWithValue("@comID", transDetail.ComputerID)
                da.Fill(receipt)
            End Using
            ' Rows(0) expects the paid transaction's row to exist. An empty result would throw
            ' here.
            Console.WriteLine("Transaction " & transDetail.TransactionID & " (computer " & transDetail.ComputerID & ") on table " &
                              transDetail.TableID & ", table status " & tableStatus.ToString() & ", " & transDetail.OrderList.Count &
                              " order, paid in cash: receipt " & paymentResult.szReceiptNo & " (ID " & receipt.Rows(0)("ReceiptID").ToString() &
                              "), transaction status " & receipt.Rows(0)("TransactionStatusID").ToString() & ", " &
                              CDec(receipt.Rows(0)("ReceiptPayPrice")).ToString("0.00") & " paid")
        End Using
        Return 0
    End Function

End Module
