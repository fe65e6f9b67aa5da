' Stand-in for the maker's POSMySQL library: the CDBUtil database helper over MySql.Data
' (DataTable queries, statements, a second connection), rebuilt from its callers in src/.
Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Runs SQL text on the caller's open MySqlConnection. The connection (and any
    ''' transaction on it) belongs to the caller; CDBUtil never opens or closes it.
    ''' </summary>
    Public Class CDBUtil

        ' Connection string that EstablishConnection copies, changing only the server and
        ' database. Empty when the host did not give one.
        Private ReadOnly _connectionStringTemplate As String

        Public Sub New(Optional ByVal connectionStringTemplate As String = "")
            _connectionStringTemplate = If(connectionStringTemplate, "")
        End Sub

        ''' <summary>Authorization codes passed to the authorize dialogs.</summary>
        Public Enum CheckAuthorizeCode
            POSFrontAuthorize_CancelReserve
        End Enum

        ''' <summary>Runs a query and returns its rows in a new DataTable.</summary>
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection,
                             Optional ByVal objTrans As MySqlTransaction = Nothing) As DataTable
            Dim dt As New DataTable()
            Using cmd As New MySqlCommand(sql, objCnn)
                If objTrans IsNot Nothing Then cmd.Transaction = objTrans
                Using da As New MySqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>Runs a statement and returns the number of rows it affected.</summary>
        Public Function sqlExecute(ByVal sql As String, ByVal objCnn As MySqlConnection,
                                   Optional ByVal objTrans As MySqlTransaction = Nothing) As Integer
            Using cmd As New MySqlCommand(sql, objCnn)
                If objTrans IsNot Nothing Then cmd.Transaction = objTrans
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Opens a new connection to another database server: the connection string given to
        ''' the constructor, with its server and database replaced.
        ''' </summary>
        Public Function EstablishConnection(ByVal ipAddress As String, ByVal databaseName As String) As MySqlConnection
            If _connectionStringTemplate = "" Then
                Throw New InvalidOperationException("CDBUtil was created without a connection string, so it cannot open a connection to " & ipAddress & "/" & databaseName & ".")
            End If
            Dim builder As New MySqlConnectionStringBuilder(_connectionStringTemplate)
            builder.Server = ipAddress
            builder.Database = databaseName
            Dim conn As New MySqlConnection(builder.ConnectionString)
            conn.Open()
            Return conn
        End Function

    End Class

    ' Status and kind numbers written into SQL by POSTransactionSQL.MiscInformation.vb, which imports only
    ' this namespace. Values inferred from the literal numbers the rest of src/ uses for the
    ' same columns (noted on each).

    ''' <summary>HistoryOfPrintBillDetail.FrontFunctionID.</summary>
    Public Enum FrontFunctionEnum
        ''' <summary>4: the front function that carries a receipt number (TransactionModule.vb).</summary>
        PrintReceipt = 4
    End Enum

    ''' <summary>OrderTransaction.TransactionStatusID.</summary>
    Public Enum TransactionStatusEnum
        ''' <summary>2: paid transactions with a receipt are read with TransactionStatusID IN (2, 11).</summary>
        Paid = 2
        ''' <summary>11: the other status of paid transactions with a receipt.</summary>
        PaidFromTBS = 11
        ''' <summary>99: the status end of day gives to the transactions it closes (POSTransactionSQL.OrderTransactionFront.vb).</summary>
        EndOfDayClosed = 99
    End Enum

    ''' <summary>OrderAPIStatus of a web-API order.</summary>
    Public Enum OrderAPIStatusEnum
        ''' <summary>1: only orders with status 1 are acknowledged (ManageOrderFromWebAPIModule.vb).</summary>
        NewOrder = 1
        Acknowledge = 2
        Completed = 3
        OrderTransactionCancel = 4
    End Enum

    ''' <summary>OrderTransaction.TransactionAdditionalType.</summary>
    Public Enum TransactionAdditionalTypeEnum
        ''' <summary>10: web-ordering transactions (ManageTableModule.vb).</summary>
        WebAPI = 10
    End Enum

End Namespace

' Parameterised SQL for the stand-ins' own statements: values go in as @p0, @p1, ... in order.
Friend Module StubSql

    Friend Function Query(ByVal objCnn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim dt As New DataTable()
        Using cmd As MySqlCommand = NewCommand(objCnn, sql, values)
            Using da As New MySqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    Friend Function Execute(ByVal objCnn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Using cmd As MySqlCommand = NewCommand(objCnn, sql, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' A comma list of integers ("1, 5, 2") as parameters of an In list: adds the integers to values, after those already
    ''' there, and returns their marks ("@p2, @p3, @p4").
    ''' </summary>
    Friend Function InList(ByVal commaList As String, ByVal values As List(Of Object)) As String
        Dim marks As New List(Of String)
        For Each item As String In commaList.Split(","c)
            marks.Add("@p" & values.Count)
            values.Add(CInt(item.Trim()))
        Next
        Return String.Join(", ", marks)
    End Function

    ''' <summary>A date-time the callers formatted as a quoted SQL literal, back as a value.</summary>
    Friend Function FromSqlLiteral(ByVal literal As String) As Object
        Dim text As String = literal.Trim().Trim("'"c)
        If text = "" OrElse text.ToUpperInvariant() = "NULL" Then Return DBNull.Value
        Return text
    End Function

    Private Function NewCommand(ByVal objCnn As MySqlConnection, ByVal sql As String, ByVal values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, objCnn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function

End Module
