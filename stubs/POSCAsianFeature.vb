' Stand-in for the maker's POSCAsianFeature library (the GARLARIA counter-service invoices and member
' privileges: their web services, their tables, and the data classes the forms fill), rebuilt from its
' callers in src/.
' The counter-service web-service calls of POSCACFeature are PLAIN STAND-INS: nothing is sent or fetched; each
' appends one line to the stand-in log (StandInLog, stubs/POSPrintReceiptModule.vb), returns True and leaves its
' ByRef results as the caller gave them. The member-privilege service is a small working replacement keeping its
' members and their privileges in its own rows (GARLARIA_Member, GARLARIA_MemberPrivilege). The GARLARIA_* data
' classes, the JSON reader of the counter-service texts (JavaScriptSerializer) and CACSQL (the SQL on the
' GARLARIA_ tables of src/Database/schema.sql) are real.

Namespace POSCAsianFeature

    ''' <summary>One counter-service invoice, as fetched from the counter-service web service.</summary>
    Public Class GARLARIA_InvoiceDetail
        Public InvoiceID As Integer
        Public InvoiceProductLevelID As Integer
        Public InvoiceNo As String = ""
        Public CustomerName As String = ""
        Public BusinessPlace As String = ""
        Public TaxID As String = ""
        Public ContactEMail As String = ""
        Public ContactTelephone As String = ""
        Public InvoiceDate As Date
        Public NetPrice As Decimal
        Public InvoiceOrderList As New List(Of GARLARIA_InvoiceOrderDetail)
    End Class

    ''' <summary>One line of a counter-service invoice.</summary>
    Public Class GARLARIA_InvoiceOrderDetail
        Public OrderID As Integer
        Public ServiceType As String = ""
        Public PaymentDetail As String = ""
        Public Amount As Decimal
        Public PricePerUnit As Decimal
        Public SubTotal As Decimal
        Public Discount As Decimal
        Public TotalPrice As Decimal
        Public IsPrintInReceipt As Boolean
    End Class

    ''' <summary>A GARLARIA member and the privileges the member holds.</summary>
    Public Class GARLARIA_MemberAndPrivilegeInfo
        Public MemberID As Integer
        Public MemberCode As String = ""
        Public MemberName As String = ""
        Public Telephone As String = ""
        Public ExpireDate As Date
        Public PrivilegeList As New List(Of GARLARIA_MemberPrivilegeData)
    End Class

    ''' <summary>One privilege of a member, with its current balance.</summary>
    Public Class GARLARIA_MemberPrivilegeData
        Public PrivilegeRequestID As String = ""
        Public PrivilegeID As String = ""
        Public PrivilegeName As String = ""
        Public ExpireDate As Date
        Public PrivilegeCurrentAmount As Integer
    End Class

    ''' <summary>One privilege use, sold as an order of a transaction.</summary>
    Public Class GARLARIA_PrivilegeOrderDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
        Public OrderID As Integer
        Public SessionID As Integer
        Public SessionComputerID As Integer
        Public MemberID As Integer
        Public MemberCode As String = ""
        Public PrivilegeRequestID As String = ""
        Public PrivilegeID As String = ""
        Public PrivilegeName As String = ""
        Public ReferenceNo As String = ""
        Public UseAmount As Integer
        Public RemainAmount As Integer
        Public ExpireDate As Date

        Public Shared Function NewGARLARIAPrivilegeOrder(ByVal memberID As Integer, ByVal memberCode As String, ByVal privilegeRequestID As String,
                                                         ByVal privilegeID As String, ByVal privilegeName As String, ByVal useAmount As Integer,
                                                         ByVal remainAmount As Integer, ByVal expireDate As Date) As GARLARIA_PrivilegeOrderDetail
            Dim newOrder As New GARLARIA_PrivilegeOrderDetail
            newOrder.MemberID = memberID
            newOrder.MemberCode = memberCode
            newOrder.PrivilegeRequestID = privilegeRequestID
            newOrder.PrivilegeID = privilegeID
            newOrder.PrivilegeName = privilegeName
            newOrder.UseAmount = useAmount
            newOrder.RemainAmount = remainAmount
            newOrder.ExpireDate = expireDate
            Return newOrder
        End Function
    End Class

    ''' <summary>The counter-service and member-privilege web services.</summary>
    Public Class POSCACFeature

        ''' <summary>Stand-in: fetches nothing; returns True with invoiceDetail and errorText as the caller gave them.</summary>
        Public Shared Function GetCounterServiceInvoiceDetailFromWebService(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                            ByVal invoiceNo As String, ByRef invoiceDetail As GARLARIA_InvoiceDetail,
                                                                            ByRef errorText As String) As Boolean
            StandInLog.Write("POSCACFeature.GetCounterServiceInvoiceDetailFromWebService", "InvoiceNo=" & invoiceNo)
            Return True
        End Function

        ''' <summary>Stand-in: sends nothing; returns True with resultText as the caller gave it.</summary>
        Public Shared Function SendCounterServiceInvoiceDetailToWebService(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                           ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal receiptNo As String,
                                                                           ByVal paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data),
                                                                           ByRef resultText As String) As Boolean
            StandInLog.Write("POSCACFeature.SendCounterServiceInvoiceDetailToWebService", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "ReceiptNo=" & receiptNo, "Payments=" & If(paymentDetailList Is Nothing, 0, paymentDetailList.Count))
            Return True
        End Function

        ''' <summary>Fills invoiceDetail from the invoice and invoice-order JSON texts of the test boxes.</summary>
        Public Shared Sub SendCounterServiceTextToJSon(ByVal invoiceJsonText As String, ByVal invoiceOrderJsonText As String, ByRef invoiceDetail As GARLARIA_InvoiceDetail)
            ' The invoice is one JSON object and its lines a JSON array, their keys named as the fields of the two classes.
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer()
            If invoiceJsonText.Trim() <> "" Then invoiceDetail = json.Deserialize(Of GARLARIA_InvoiceDetail)(invoiceJsonText)
            invoiceDetail.InvoiceOrderList = json.Deserialize(Of List(Of GARLARIA_InvoiceOrderDetail))(invoiceOrderJsonText)
        End Sub

        ''' <summary>Records the uses with the privilege service: each privilege's amount left drops by the amount used.
        ''' False with errorText, and nothing recorded, when a privilege no longer holds that much.</summary>
        Public Shared Function SendUseMemberPrivilege(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                      ByVal usePrivilegeList As List(Of GARLARIA_PrivilegeOrderDetail), ByRef errorText As String) As Boolean
            For Each use As GARLARIA_PrivilegeOrderDetail In usePrivilegeList
                If StubSql.Query(conn, "Select PrivilegeRequestID From GARLARIA_MemberPrivilege Where PrivilegeRequestID = @p0 AND PrivilegeCurrentAmount >= @p1",
                                 use.PrivilegeRequestID, use.UseAmount).Rows.Count = 0 Then
                    errorText = "Privilege " & use.PrivilegeName & " has not " & use.UseAmount & " left"
                    Return False
                End If
            Next
            For Each use As GARLARIA_PrivilegeOrderDetail In usePrivilegeList
                StubSql.Execute(conn, "Update GARLARIA_MemberPrivilege Set PrivilegeCurrentAmount = PrivilegeCurrentAmount - @p1 Where PrivilegeRequestID = @p0",
                                use.PrivilegeRequestID, use.UseAmount)
            Next
            Return True
        End Function

        ''' <summary>The member picked in the service's member search (frmGARLARIASearchMember), with the privileges the
        ''' member holds; False with an empty errorText when the search is closed with no member picked.</summary>
        Public Shared Function SearchGARLARIAMemberInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                        ByRef memberInfo As GARLARIA_MemberAndPrivilegeInfo, ByRef errorText As String) As Boolean
            Using f As New frmGARLARIASearchMember(conn)
                If f.ShowDialog() <> DialogResult.OK Then Return False
                memberInfo = ReadMemberInfo(conn, f.SelectedMemberID)
            End Using
            Return True
        End Function

        ''' <summary>The service's member of the code, with the privileges the member holds; False with errorText when the
        ''' service has no such member.</summary>
        Public Shared Function GetGARLARIAMemberInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberCode As String,
                                                     ByRef memberInfo As GARLARIA_MemberAndPrivilegeInfo, ByRef errorText As String) As Boolean
            Dim member As DataTable = StubSql.Query(conn, "Select MemberID From GARLARIA_Member Where MemberCode = @p0", memberCode)
            If member.Rows.Count = 0 Then
                errorText = "Member " & memberCode & " not found"
                Return False
            End If
            memberInfo = ReadMemberInfo(conn, CInt(member.Rows(0)(0)))
            Return True
        End Function

        Private Shared Function ReadMemberInfo(ByVal conn As MySqlConnection, ByVal memberID As Integer) As GARLARIA_MemberAndPrivilegeInfo
            Dim row As DataRow = StubSql.Query(conn, "Select * From GARLARIA_Member Where MemberID = @p0", memberID).Rows(0)
            Dim info As New GARLARIA_MemberAndPrivilegeInfo With {.MemberID = memberID, .MemberCode = row("MemberCode").ToString(),
                .MemberName = row("MemberName").ToString(), .Telephone = row("Telephone").ToString()}
            If Not IsDBNull(row("ExpireDate")) Then info.ExpireDate = CDate(row("ExpireDate"))
            For Each p As DataRow In StubSql.Query(conn, "Select * From GARLARIA_MemberPrivilege Where MemberID = @p0 Order By PrivilegeRequestID", memberID).Rows
                Dim privilege As New GARLARIA_MemberPrivilegeData With {.PrivilegeRequestID = p("PrivilegeRequestID").ToString(), .PrivilegeID = p("PrivilegeID").ToString(),
                    .PrivilegeName = p("PrivilegeName").ToString(), .PrivilegeCurrentAmount = CInt(p("PrivilegeCurrentAmount"))}
                If Not IsDBNull(p("ExpireDate")) Then privilege.ExpireDate = CDate(p("ExpireDate"))
                info.PrivilegeList.Add(privilege)
            Next
            Return info
        End Function

    End Class

    ''' <summary>The privilege service's member search: btnSearch lists in lstMember the members whose code, name or
    ''' telephone holds the text of txtSearch; btnOK picks the selected one.</summary>
    Friend Class frmGARLARIASearchMember
        Inherits Form

        Friend WithEvents txtSearch As TextBox
        Friend WithEvents btnSearch As Button
        Friend WithEvents lstMember As ListBox
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _conn As MySqlConnection
        Friend SelectedMemberID As Integer

        Public Sub New(ByVal conn As MySqlConnection)
            _conn = conn
            Me.Name = "frmGARLARIASearchMember"
            Me.Text = "Search member"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(360, 260)
            txtSearch = New TextBox() With {.Name = "txtSearch", .Location = New Point(12, 12), .Size = New Size(240, 24)}
            btnSearch = New Button() With {.Name = "btnSearch", .Text = "Search", .Location = New Point(258, 10), .Size = New Size(90, 28)}
            lstMember = New ListBox() With {.Name = "lstMember", .Location = New Point(12, 46), .Size = New Size(336, 160)}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .Location = New Point(162, 216), .Size = New Size(90, 32)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(258, 216), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {txtSearch, btnSearch, lstMember, btnOK, btnCancel})
            Me.AcceptButton = btnSearch
            Me.CancelButton = btnCancel
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            lstMember.DisplayMember = "Text"
            lstMember.ValueMember = "MemberID"
            lstMember.DataSource = StubSql.Query(_conn, "Select MemberID, Concat(MemberCode, '  ', MemberName) As Text From GARLARIA_Member " &
                                                 "Where Concat_WS(' ', MemberCode, MemberName, Telephone) Like @p0 Order By MemberCode", "%" & txtSearch.Text.Trim() & "%")
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lstMember.SelectedValue Is Nothing Then Exit Sub
            SelectedMemberID = CInt(lstMember.SelectedValue)
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>SQL on the counter-service invoice and member-privilege tables.</summary>
    Public Class CACSQL

        ''' <summary>The POS products mapped to counter-service invoices (ProductID, ProductCode, ProductName, ProductName1, VATType ...).</summary>
        Public Shared Function GetMappingInvoiceProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection) As DataTable
            Return StubSql.Query(conn, "Select p.* From GARLARIA_CounterService_MappingProduct m Join Products p On p.ProductID = m.ProductID Order By m.ProductID")
        End Function

        Public Shared Function GetNewCounterServiceID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                      ByVal sqlTrans As MySqlTransaction, ByVal invoiceProductLevelID As Integer) As Integer
            Return CInt(StubSql.Query(conn, "Select IfNull(Max(InvoiceID), 0) + 1 From GARLARIA_CounterService_InvoiceDetail Where InvoiceProductLevelID = @p0",
                                      invoiceProductLevelID).Rows(0)(0))
        End Function

        Public Shared Sub AddCounterServiceInvoiceDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal sqlTrans As MySqlTransaction,
                                                         ByVal invoiceID As Integer, ByVal invoiceProductLevelID As Integer,
                                                         ByVal transactionID As Integer, ByVal computerID As Integer,
                                                         ByVal sessionID As Integer, ByVal sessionComputerID As Integer, ByVal saleDate As String,
                                                         ByVal invoiceNo As String, ByVal customerName As String, ByVal businessPlace As String,
                                                         ByVal taxID As String, ByVal contactEMail As String, ByVal contactTelephone As String,
                                                         ByVal invoiceDate As String, ByVal netPrice As Decimal, ByVal paidStaffID As Integer,
                                                         ByVal invoicePayDate As String)
            StubSql.Execute(conn, "Insert Into GARLARIA_CounterService_InvoiceDetail(InvoiceID, InvoiceProductLevelID, TransactionID, ComputerID, SessionID, SessionComputerID, " &
                            "SaleDate, InvoiceNo, CustomerName, BusinessPlace, TaxID, ContactEMail, ContactTelephone, InvoiceDate, NetPrice, PaidStaffID, InvoicePayDate) " &
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)",
                            invoiceID, invoiceProductLevelID, transactionID, computerID, sessionID, sessionComputerID, StubSql.FromSqlLiteral(saleDate),
                            invoiceNo, customerName, businessPlace, taxID, contactEMail, contactTelephone, StubSql.FromSqlLiteral(invoiceDate), netPrice,
                            paidStaffID, StubSql.FromSqlLiteral(invoicePayDate))
        End Sub

        Public Shared Sub AddCounterServiceInvoiceOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal sqlTrans As MySqlTransaction,
                                                              ByVal invoiceOrderTableInfo As DataTable, ByVal invoiceID As Integer,
                                                              ByVal invoiceProductLevelID As Integer, ByVal orderID As Integer,
                                                              ByVal serviceType As String, ByVal paymentDetail As String, ByVal amount As Decimal,
                                                              ByVal pricePerUnit As Decimal, ByVal subTotal As Decimal, ByVal discount As Decimal,
                                                              ByVal totalPrice As Decimal, ByVal isPrintInReceipt As Boolean)
            StubSql.Execute(conn, "Insert Into GARLARIA_CounterService_InvoiceOrderDetail(InvoiceID, InvoiceProductLevelID, OrderID, ServiceType, PaymentDetail, " &
                            "Amount, PricePerUnit, SubTotal, Discount, TotalPrice, IsPrintInReceipt) Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
                            invoiceID, invoiceProductLevelID, orderID, serviceType, paymentDetail, amount, pricePerUnit, subTotal, discount, totalPrice, isPrintInReceipt)
        End Sub

        Public Shared Sub DeleteCounterServiceInvoiceDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                            ByVal invoiceID As Integer, ByVal invoiceProductLevelID As Integer)
            StubSql.Execute(conn, "Delete From GARLARIA_CounterService_InvoiceOrderDetail Where InvoiceID = @p0 AND InvoiceProductLevelID = @p1", invoiceID, invoiceProductLevelID)
            StubSql.Execute(conn, "Delete From GARLARIA_CounterService_InvoiceDetail Where InvoiceID = @p0 AND InvoiceProductLevelID = @p1", invoiceID, invoiceProductLevelID)
        End Sub

        Public Shared Sub AddMemberPrivilegeUseDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal sqlTrans As MySqlTransaction,
                                                      ByVal transactionID As Integer, ByVal computerID As Integer, ByVal orderID As Integer,
                                                      ByVal sessionID As Integer, ByVal sessionComputerID As Integer, ByVal memberID As Integer,
                                                      ByVal memberCode As String, ByVal privilegeRequestID As String, ByVal privilegeID As String,
                                                      ByVal privilegeName As String, ByVal saleDate As String, ByVal shopID As Integer,
                                                      ByVal referenceNo As String, ByVal useAmount As Integer, ByVal remainAmount As Integer,
                                                      ByVal expireDate As String, ByVal staffID As Integer, ByVal insertDateTime As String)
            StubSql.Execute(conn, "Insert Into GARLARIA_MemberPrivilegeUseDetail(TransactionID, ComputerID, OrderID, SessionID, SessionComputerID, MemberID, MemberCode, " &
                            "PrivilegeRequestID, PrivilegeID, PrivilegeName, SaleDate, ShopID, ReferenceNo, UseAmount, RemainAmount, ExpireDate, StaffID, InsertDateTime) " &
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17)",
                            transactionID, computerID, orderID, sessionID, sessionComputerID, memberID, memberCode, privilegeRequestID, privilegeID, privilegeName,
                            StubSql.FromSqlLiteral(saleDate), shopID, referenceNo, useAmount, remainAmount, StubSql.FromSqlLiteral(expireDate), staffID,
                            StubSql.FromSqlLiteral(insertDateTime))
        End Sub

        ''' <summary>Deletes the privilege uses of the order, or of the whole bill when orderID is 0.</summary>
        Public Shared Sub DeleteMemberPrivilegeUseDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                         ByVal transactionID As Integer, ByVal computerID As Integer, ByVal orderID As Integer)
            StubSql.Execute(conn, "Delete From GARLARIA_MemberPrivilegeUseDetail Where TransactionID = @p0 AND ComputerID = @p1 AND (@p2 = 0 OR OrderID = @p2)",
                            transactionID, computerID, orderID)
        End Sub

    End Class

End Namespace
