' Stand-in for the maker's POSRedeemPoint library: member reward points (total, redeem dialog,
' points on activation, offline member for reward) and prepaid cards, rebuilt from its callers
' in src/. Only the members src/ calls are declared.
Namespace POSRedeemPoint

    Public Class POSRewardAndRedeemPoint

        Public Shared Function SetTransactionIDForDiscountFromRedeem(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
            ' The bill's discounts paid with redeemed points follow its orders to the bill it joins.
            Return StubSql.Execute(conn, "Update DiscountFromRedeemPoint Set TransactionID = @p2, ComputerID = @p3 Where TransactionID = @p0 AND ComputerID = @p1", _
                                   fromTransID, fromTransComID, toTransID, toTransComID)
        End Function

        Public Shared Function MemberTotalRewardPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer) As Decimal
            Return CDec(StubSql.Query(conn, "Select IfNull(Sum(RewardPoint), 0) From MemberRewardPoint Where MemberID = @p0", memberID).Rows(0)(0))
        End Function

        ''' <summary>Redeem dialog; memberID 0 opens it with no member.</summary>
        Public Shared Sub RedeemPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer)
            Using f As New frmRedeemPoint(dbUtil, conn, memberID)
                f.ShowDialog()
            End Using
        End Sub

        Public Shared Sub Prepaid_ManagePrepaidInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            Using f As New frmPrepaidInfo(conn)
                f.ShowDialog()
            End Using
        End Sub

        Public Shared Function Prepaid_CheckCanPayTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                              ByVal transDetail As POSTypeClass.Data_TransactionDetail) As Boolean
            ' A bill that tops up a prepaid card (OrderPrepaidTopupInfoFront rows) tops up its member's: it is not paid without one.
            If transDetail.CustomerDetail.iMemberID <> 0 OrElse StubSql.Query(conn, "Select OrderDetailID From OrderPrepaidTopupInfoFront " & _
                    "Where TransactionID = @p0 AND ComputerID = @p1", transDetail.TransactionID, transDetail.ComputerID).Rows.Count = 0 Then Return True
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("Set the member whose prepaid card this bill tops up before paying.", "Prepaid", MessageBoxIcon.Exclamation)
            Return False
        End Function

        Public Shared Sub SetOffLineMemberForCalculateRewardPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                  ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                  ByVal memberCode As String, ByVal shopID As Integer, ByVal staffID As Integer,
                                                                  ByVal updateComputerID As Integer, ByVal reasonText As String)
            ' The member code given to the bill for its reward points while members are offline (the last one given counts).
            StubSql.Execute(conn, "Replace Into OfflineMemberForRewardPoint(TransactionID, ComputerID, MemberCode, ShopID, StaffID, UpdateComputerID, ReasonText, UpdateDateTime) " & _
                            "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, Now())", transactionID, computerID, memberCode, shopID, staffID, updateComputerID, reasonText)
        End Sub

        Public Shared Function InsertRewardPointWhenActivateMembner(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                    ByVal shopID As Integer, ByVal memberID As Integer, ByVal updateStaffID As Integer,
                                                                    ByVal updateDateTime As String, ByVal computerID As Integer,
                                                                    ByVal rewardPoint As Decimal, ByRef returnRewardPoint As Decimal,
                                                                    ByRef resultText As String) As Boolean
            Try
                returnRewardPoint = rewardPoint
                If returnRewardPoint = 0 Then
                    Dim t As DataTable = StubSql.Query(conn, "Select s.RewardPoint From Members m Join MemberActivateRenewSetting s On s.SettingFor = 1 And s.MemberGroupID In (m.MemberGroupID, -99) " &
                                                       "Where m.MemberID = @p0 Order By s.MemberGroupID = -99", memberID)
                    If t.Rows.Count > 0 Then returnRewardPoint = CDec(t.Rows(0)(0))
                End If
                If returnRewardPoint <> 0 Then
                    StubSql.Execute(conn, "Insert Into MemberRewardPoint (MemberID, RewardPoint, ShopID, ComputerID, StaffID, UpdateDate) Values (@p0, @p1, @p2, @p3, @p4, @p5)",
                                    memberID, returnRewardPoint, shopID, computerID, updateStaffID, StubSql.FromSqlLiteral(updateDateTime))
                End If
                resultText = ""
                Return True
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
        End Function

        Public Shared Sub VoidHoldPaymentByRedeemWhenEndDay(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                            ByVal sessionDate As Date, ByVal shopID As Integer, ByVal staffID As Integer,
                                                            ByVal computerID As Integer)
            ' Points redeemed on a bill (DiscountFromRedeemPoint) are held until the bill is paid: those on the bills of the
            ' shop and day (front or real) that were not paid are voided, so the bill no longer carries them.
            StubSql.Execute(conn, "Delete r From DiscountFromRedeemPoint r Join (Select TransactionID, ComputerID, TransactionStatusID From OrderTransactionFront " & _
                            "Where SaleDate = @p0 AND ShopID = @p1 Union Select TransactionID, ComputerID, TransactionStatusID From OrderTransaction " & _
                            "Where SaleDate = @p0 AND ShopID = @p1) b On b.TransactionID = r.TransactionID AND b.ComputerID = r.ComputerID " & _
                            "Where b.TransactionStatusID Not In (@p2, @p3)", sessionDate.Date, shopID,
                            CInt(POSTypeClass.TransactionStatus.PaySuccess), CInt(POSTypeClass.TransactionStatus.OtherReceiptPaidSuccess))
        End Sub

    End Class

    ''' <summary>Redeem dialog: the member's code and the points to redeem; OK writes a negative MemberRewardPoint row
    ''' when the member has that many points, else shows why in lblMessage and stays open.</summary>
    Friend Class frmRedeemPoint
        Inherits Form

        Friend WithEvents txtMemberCode As TextBox
        Friend WithEvents txtRedeemPoint As TextBox
        Friend WithEvents lblMessage As Label
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer)
            _dbUtil = dbUtil
            _conn = conn
            Me.Name = "frmRedeemPoint"
            Me.Text = "Redeem point"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(320, 150)
            txtMemberCode = New TextBox() With {.Name = "txtMemberCode", .Location = New Point(12, 12), .Size = New Size(296, 24)}
            If memberID > 0 Then
                Dim member As DataTable = StubSql.Query(conn, "Select MemberCode From Members Where MemberID = @p0", memberID)
                If member.Rows.Count > 0 Then txtMemberCode.Text = member.Rows(0)(0).ToString()
            End If
            txtRedeemPoint = New TextBox() With {.Name = "txtRedeemPoint", .Location = New Point(12, 44), .Size = New Size(296, 24)}
            lblMessage = New Label() With {.Name = "lblMessage", .Location = New Point(12, 76), .Size = New Size(296, 24)}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .Location = New Point(122, 108), .Size = New Size(90, 32)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(218, 108), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {txtMemberCode, txtRedeemPoint, lblMessage, btnOK, btnCancel})
            Me.CancelButton = btnCancel
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim member As DataTable = StubSql.Query(_conn, "Select MemberID From Members Where MemberCode = @p0", txtMemberCode.Text.Trim())
            Dim point As Decimal
            If member.Rows.Count = 0 Then
                lblMessage.Text = "Member not found"
            ElseIf Not Decimal.TryParse(txtRedeemPoint.Text, point) OrElse point <= 0 Then
                lblMessage.Text = "Invalid point"
            ElseIf point > POSRewardAndRedeemPoint.MemberTotalRewardPoint(_dbUtil, _conn, CInt(member.Rows(0)(0))) Then
                lblMessage.Text = "Not enough reward point"
            Else
                StubSql.Execute(_conn, "Insert Into MemberRewardPoint(MemberID, RewardPoint, ShopID, ComputerID, StaffID, UpdateDate) Values(@p0, @p1, @p2, @p3, @p4, Now())",
                                CInt(member.Rows(0)(0)), -point, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSStaffData.iStaffID)
                Me.DialogResult = DialogResult.OK
            End If
        End Sub
    End Class

    ''' <summary>Prepaid info: btnSearch shows the balance (MemberPrepaid) of the member in txtMemberCode in lblBalance.</summary>
    Friend Class frmPrepaidInfo
        Inherits Form

        Friend WithEvents txtMemberCode As TextBox
        Friend WithEvents btnSearch As Button
        Friend WithEvents lblBalance As Label
        Friend WithEvents btnClose As Button
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal conn As MySqlConnection)
            _conn = conn
            Me.Name = "frmPrepaidInfo"
            Me.Text = "Prepaid info"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(320, 120)
            txtMemberCode = New TextBox() With {.Name = "txtMemberCode", .Location = New Point(12, 12), .Size = New Size(200, 24)}
            btnSearch = New Button() With {.Name = "btnSearch", .Text = "Search", .Location = New Point(218, 10), .Size = New Size(90, 28)}
            lblBalance = New Label() With {.Name = "lblBalance", .Location = New Point(12, 46), .Size = New Size(296, 24)}
            btnClose = New Button() With {.Name = "btnClose", .Text = "Close", .DialogResult = DialogResult.Cancel, .Location = New Point(218, 78), .Size = New Size(90, 32)}
            Me.Controls.AddRange(New Control() {txtMemberCode, btnSearch, lblBalance, btnClose})
            Me.AcceptButton = btnSearch
            Me.CancelButton = btnClose
        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            Dim balance As DataTable = StubSql.Query(_conn, "Select p.Balance From MemberPrepaid p Inner Join Members m On m.MemberID = p.MemberID Where m.MemberCode = @p0", txtMemberCode.Text.Trim())
            lblBalance.Text = If(balance.Rows.Count = 0, "No prepaid", CDec(balance.Rows(0)(0)).ToString("0.00"))
        End Sub
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSRedeemPoint
    End Class

End Namespace
