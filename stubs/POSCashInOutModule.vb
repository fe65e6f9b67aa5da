' Stand-in for the maker's POSCashInOutModule library: cash-in, cash-out and shop-expense
' entries of a session, and the cash-in rows written for other receipts, rebuilt from its
' callers in src/. Only the members src/ calls are declared.
Namespace POSCashInOutModule

    Public Class POSCashInOutModule

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _staffID As Integer

        ''' <summary>staffID is the staff the cash entries are recorded under (the authorising
        ''' staff in TransactionModule.ManageCashInOutAndShopExpense).</summary>
        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, Optional ByVal staffID As Integer = 0)
            _dbUtil = dbUtil
            _conn = conn
            _staffID = staffID
        End Sub

        ''' <summary>Kinds of CashInOutDetail rows (CashType): cash in 0 (as the other-receipt caller passes), cash out 1, shop expense 2.</summary>
        Friend Enum CashType
            CashIn = 0
            CashOut = 1
            ShopExpense = 2
        End Enum

        Public Sub ManageCashInTransaction()
            ManageCashEntries(CashType.CashIn, "Cash In")
        End Sub

        Public Sub ManageCashOutTransaction()
            ManageCashEntries(CashType.CashOut, "Cash Out")
        End Sub

        Public Sub ManageExpenseTransaction()
            ManageCashEntries(CashType.ShopExpense, "Expense")
        End Sub

        ''' <summary>Opens frmCashInOut on the entries of this kind of the computer's current session and sale date.</summary>
        Private Sub ManageCashEntries(ByVal type As CashType, ByVal title As String)
            Using dlg As New frmCashInOut(Me, type, title)
                dlg.ShowDialog()
            End Using
        End Sub

        Friend Function ListEntries(ByVal type As CashType) As DataTable
            Return StubSql.Query(_conn, "Select CashInOutID, CashAmount, Note From CashInOutDetail Where CashType = @p0 AND ShopID = @p1 AND ComputerID = @p2 " & _
                                 "AND SessionID = @p3 AND SaleDate = @p4 Order By CashInOutID", CInt(type), FrontUtil.clsUtilData.POSShopID, _
                                 FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSCurrentDate.Date)
        End Function

        Friend Sub AddEntry(ByVal type As CashType, ByVal amount As Decimal, ByVal note As String)
            StubSql.Execute(_conn, "Insert Into CashInOutDetail(CashType, ShopID, ComputerID, SessionID, SaleDate, CashAmount, Note, StaffID, InsertDateTime) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, Now())", CInt(type), FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, _
                            FrontUtil.clsUtilData.POSCurrentSessionID, FrontUtil.clsUtilData.POSCurrentDate.Date, amount, note, _staffID)
        End Sub

        Public Sub DeleteCashInCashOutDataFromTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            StubSql.Execute(_conn, "Delete From CashInOutDetail Where TransactionID = @p0 AND TransactionComputerID = @p1", transactionID, computerID)
            resultText = ""
        End Sub

        Public Sub InsertCashInCashOutDataFromTransaction(ByVal productIDList() As Integer, ByVal sessionID As Integer, ByVal computerID As Integer,
                                                          ByVal priceList() As Decimal, ByVal saleDate As Date, ByVal note As String,
                                                          ByVal cashType As Integer, ByVal isFromTransaction As Boolean,
                                                          ByVal transactionID As Integer, ByVal transactionComputerID As Integer)
            ' One entry of cashType for each product and its price, noted with the product's name; one from a bill carries the bill.
            For i As Integer = 0 To productIDList.Length - 1
                StubSql.Execute(_conn, "Insert Into CashInOutDetail(CashType, ShopID, ComputerID, SessionID, SaleDate, CashAmount, Note, StaffID, InsertDateTime, " & _
                                "ProductID, TransactionID, TransactionComputerID) Values(@p0, @p1, @p2, @p3, @p4, @p5, Concat(@p6, IfNull((Select ProductName " & _
                                "From Products Where ProductID = @p7), '')), @p8, Now(), @p7, @p9, @p10)", cashType, FrontUtil.clsUtilData.POSShopID, computerID, _
                                sessionID, saleDate.Date, priceList(i), note, productIDList(i), _staffID, If(isFromTransaction, transactionID, 0), _
                                If(isFromTransaction, transactionComputerID, 0))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The cash-in, cash-out or expense dialog: the entries so far (lstEntry), a new entry's amount (txtAmount,
    ''' above 0) and note (txtNote) written by btnAdd, and btnClose.
    ''' </summary>
    Friend Class frmCashInOut
        Inherits Form

        Friend WithEvents lstEntry As ListBox
        Friend WithEvents txtAmount As TextBox
        Friend WithEvents txtNote As TextBox
        Friend WithEvents btnAdd As Button
        Friend WithEvents btnClose As Button
        Private ReadOnly _module As POSCashInOutModule
        Private ReadOnly _type As POSCashInOutModule.CashType

        Public Sub New(ByVal cashModule As POSCashInOutModule, ByVal type As POSCashInOutModule.CashType, ByVal title As String)
            _module = cashModule
            _type = type
            Me.Name = "frmCashInOut"
            Me.Text = title
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 300)
            lstEntry = New ListBox() With {.Name = "lstEntry", .Location = New Point(12, 12), .Size = New Size(396, 180)}
            txtAmount = New TextBox() With {.Name = "txtAmount", .Location = New Point(12, 204), .Size = New Size(120, 24)}
            txtNote = New TextBox() With {.Name = "txtNote", .Location = New Point(142, 204), .Size = New Size(266, 24)}
            btnAdd = New Button() With {.Name = "btnAdd", .Text = "Add", .Location = New Point(222, 256), .Size = New Size(90, 32)}
            btnClose = New Button() With {.Name = "btnClose", .Text = "Close", .DialogResult = DialogResult.OK, .Location = New Point(318, 256), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {lstEntry, txtAmount, txtNote, btnAdd, btnClose})
            Me.CancelButton = btnClose
            ShowEntries()
        End Sub

        Private Sub ShowEntries()
            lstEntry.Items.Clear()
            For Each row As DataRow In _module.ListEntries(_type).Rows
                lstEntry.Items.Add(CDec(row("CashAmount")).ToString("#,##0.00") & "  " & row("Note").ToString())
            Next
        End Sub

        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
            Dim amount As Decimal
            If Not Decimal.TryParse(txtAmount.Text, amount) OrElse amount <= 0 Then Return
            _module.AddEntry(_type, amount, txtNote.Text.Trim())
            txtAmount.Text = ""
            txtNote.Text = ""
            ShowEntries()
        End Sub

    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class ClassCashInOutData
    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class ClassCashInOut
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class CashInOut
    End Class

End Namespace
