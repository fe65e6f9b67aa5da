' Stand-in for the maker's POSRedeemPoint library: member reward points (total, redeem dialog,
' points on activation, offline member for reward) and prepaid cards, rebuilt from its callers
' in src/. Only the members src/ calls are declared.
Namespace POSRedeemPoint

    Public Class POSRewardAndRedeemPoint

        Public Shared Function SetTransactionIDForDiscountFromRedeem(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function MemberTotalRewardPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer) As Decimal
            Return CDec(StubSql.Query(conn, "Select IfNull(Sum(RewardPoint), 0) From MemberRewardPoint Where MemberID = @p0", memberID).Rows(0)(0))
        End Function

        ''' <summary>Redeem dialog; memberID 0 opens it with no member.</summary>
        Public Shared Sub RedeemPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal memberID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub Prepaid_ManagePrepaidInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            Throw New NotImplementedException()
        End Sub

        Public Shared Function Prepaid_CheckCanPayTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                              ByVal transDetail As POSTypeClass.Data_TransactionDetail) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Sub SetOffLineMemberForCalculateRewardPoint(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                                                                  ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                  ByVal memberCode As String, ByVal shopID As Integer, ByVal staffID As Integer,
                                                                  ByVal updateComputerID As Integer, ByVal reasonText As String)
            Throw New NotImplementedException()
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
            Throw New NotImplementedException()
        End Sub

    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSRedeemPoint
    End Class

End Namespace
