' Stand-in for the maker's POSSessionModule library: cashier sessions (open, close, end of day,
' session bank accounts, session reports) and the end-of-day session settings, rebuilt from its
' callers in src/. Only the members src/ calls are declared.
Namespace POSSessionModule

    ''' <summary>
    ''' Session service held by ClassGlobalVariable.clsManageSession; built on the caller's CDBUtil
    ''' and open connection.
    ''' </summary>
    Public Class POSSessionModule

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        ''' <summary>Looks for this computer's open session; hasCurrentSession comes back False when
        ''' a new session has to be opened.</summary>
        Public Sub SetCurrentSession(ByRef hasCurrentSession As Boolean)
            ' Only a session of the current sale date counts: an earlier day's open session is left
            ' for the caller to close.
            Dim dt As DataTable = StubSql.Query(_conn, "Select SessionID, SessionDate From Session Where ComputerID = @p0 AND ProductLevelID = @p1 " & _
                                                "AND SessionDate = @p2 AND CloseSessionDateTime Is Null Order By SessionID Desc Limit 1",
                                                FrontUtil.clsUtilData.POSComputerID, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSCurrentDate.Date)
            hasCurrentSession = dt.Rows.Count > 0
            If hasCurrentSession Then SetSessionState(CInt(dt.Rows(0)("SessionID")), CDate(dt.Rows(0)("SessionDate")))
        End Sub

        ''' <summary>Asks the opening cash (frmSessionAmount) and writes the session row; False on Cancel.</summary>
        Public Function OpenNewSession(ByVal openCashDrawer As Boolean) As Boolean
            Dim amount As Decimal
            If Not frmSessionAmount.AskAmount("Open session", 0D, amount) Then Return False
            Dim computerID As Integer = FrontUtil.clsUtilData.POSComputerID
            Dim sessionDate As Date = FrontUtil.clsUtilData.POSCurrentDate.Date
            Dim sessionID As Integer = CInt(StubSql.Query(_conn, "Select IfNull(Max(SessionID), 0) + 1 From Session Where ComputerID = @p0", computerID).Rows(0)(0))
            StubSql.Execute(_conn, "Insert Into Session(SessionID, ComputerID, ProductLevelID, SessionDate, OpenSessionDateTime, OpenStaffID, OpenSessionAmount, SessionUpdateDate) " & _
                            "Values(@p0, @p1, @p2, @p3, Now(), @p4, @p5, Now())", sessionID, computerID, FrontUtil.clsUtilData.POSShopID, sessionDate,
                            FrontUtil.clsUtilData.POSStaffData.iStaffID, amount)
            ' The shop's day is open (not ended) from its first session.
            StubSql.Execute(_conn, "Insert Ignore Into SessionEndDayDetail(SessionDate, ProductLevelID, IsEndDay) Values(@p0, @p1, 0)", sessionDate, FrontUtil.clsUtilData.POSShopID)
            SetSessionState(sessionID, sessionDate)
            Return True
        End Function

        Public Sub EditOpenSessionAmount(ByVal sessionID As Integer, ByVal computerID As Integer)
            Dim dt As DataTable = StubSql.Query(_conn, "Select OpenSessionAmount From Session Where SessionID = @p0 AND ComputerID = @p1", sessionID, computerID)
            If dt.Rows.Count = 0 Then Return
            Dim amount As Decimal
            If Not frmSessionAmount.AskAmount("Edit session amount", CDec(dt.Rows(0)(0)), amount) Then Return
            StubSql.Execute(_conn, "Update Session Set OpenSessionAmount = @p0, SessionUpdateDate = Now() Where SessionID = @p1 AND ComputerID = @p2", amount, sessionID, computerID)
        End Sub

        ''' <summary>Closes the open session row (False when it is not open) and prints its slip.</summary>
        Public Function CloseCurrentSession(ByVal sessionID As Integer, ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail,
                                            ByVal isAutoClose As Boolean, ByRef closedSessionID As Integer, ByVal isCloseEndDay As Boolean) As Boolean
            If StubSql.Execute(_conn, "Update Session Set CloseStaffID = @p0, CloseSessionDateTime = Now(), SessionUpdateDate = Now() " & _
                               "Where SessionID = @p1 AND ComputerID = @p2 AND CloseSessionDateTime Is Null", staffData.iStaffID, sessionID, computerID) = 0 Then
                ' Ending the day after its last session was closed: that session stays as it was closed.
                If Not isCloseEndDay OrElse StubSql.Query(_conn, "Select SessionID From Session Where SessionID = @p0 AND ComputerID = @p1", sessionID, computerID).Rows.Count = 0 Then Return False
                closedSessionID = sessionID
                Return True
            End If
            closedSessionID = sessionID
            If FrontUtil.clsUtilData.POSShopProperty("HasBankAccountFeature") <> 0 Then CreateSessionAccount(sessionID, computerID)
            StandInLog.Write("POSSessionModule.PrintCloseSession", "SessionID=" & sessionID, "ComputerID=" & computerID, "StaffID=" & staffData.iStaffID,
                             "IsAutoClose=" & isAutoClose, "IsCloseEndDay=" & isCloseEndDay)
            Return True
        End Function

        ''' <summary>Marks the shop's day ended (SessionEndDayDetail.IsEndDay) with its receipt totals and prints the end-day slip.</summary>
        Public Sub EndCurrentDaySession(ByVal sessionDate As Date, ByVal shopID As Integer, ByVal computerID As Integer,
                                        ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal isAutoClose As Boolean, ByVal closedSessionID As Integer)
            StubSql.Execute(_conn, "Insert Into SessionEndDayDetail(SessionDate, ProductLevelID, EndDayComputerID, EndDayDateTime, EndDayStaffID, IsEndDay) " & _
                            "Values(@p0, @p1, @p2, Now(), @p3, 1) On Duplicate Key Update EndDayComputerID = @p2, EndDayDateTime = Now(), EndDayStaffID = @p3, IsEndDay = 1",
                            sessionDate.Date, shopID, computerID, staffData.iStaffID)
            ReCalculateTotalReceiptAndSalePriceInSessionEndDay(sessionDate, shopID, False)
            StandInLog.Write("POSSessionModule.PrintEndDay", "SessionDate=" & sessionDate.ToString("yyyy-MM-dd"), "ShopID=" & shopID,
                             "ClosedSessionID=" & closedSessionID, "IsAutoClose=" & isAutoClose)
        End Sub

        ''' <summary>
        ''' Ends closeSessionDate without a cashier: this computer's open sessions of that date are
        ''' closed (one is created, opened and closed at once when it had none), then the day ends.
        ''' </summary>
        Public Function AutoCreateAndEndDaySession(ByVal closeSessionDate As Date, ByVal shopID As Integer, ByVal computerID As Integer,
                                                   ByVal staffData As POSTypeClass.Data_StaffDetail) As Boolean
            Dim sessionDate As Date = closeSessionDate.Date
            If StubSql.Query(_conn, "Select SessionID From Session Where ComputerID = @p0 AND SessionDate = @p1", computerID, sessionDate).Rows.Count = 0 Then
                StubSql.Execute(_conn, "Insert Into Session(SessionID, ComputerID, ProductLevelID, SessionDate, OpenSessionDateTime, OpenStaffID, SessionUpdateDate) " & _
                                "Select IfNull(Max(SessionID), 0) + 1, @p0, @p1, @p2, Now(), @p3, Now() From Session Where ComputerID = @p0",
                                computerID, shopID, sessionDate, staffData.iStaffID)
            End If
            Dim closedSessionID As Integer
            For Each row As DataRow In StubSql.Query(_conn, "Select SessionID From Session Where ComputerID = @p0 AND SessionDate = @p1 AND CloseSessionDateTime Is Null",
                                                     computerID, sessionDate).Rows
                CloseCurrentSession(CInt(row("SessionID")), computerID, staffData, True, closedSessionID, True)
            Next
            EndCurrentDaySession(sessionDate, shopID, computerID, staffData, True, closedSessionID)
            Return True
        End Function

        Public Sub CreateSessionAccountWhenCloseYesterdaySessionAndEndDay(ByVal currentDate As Date, ByVal computerID As Integer, ByVal shopID As Integer)
            ' The earlier days' sessions still open here are about to be closed by the caller.
            For Each row As DataRow In StubSql.Query(_conn, "Select SessionID From Session Where ComputerID = @p0 AND ProductLevelID = @p1 " & _
                                                     "AND SessionDate < @p2 AND CloseSessionDateTime Is Null", computerID, shopID, currentDate.Date).Rows
                CreateSessionAccount(CInt(row("SessionID")), computerID)
            Next
        End Sub

        Private Sub SetSessionState(ByVal sessionID As Integer, ByVal sessionDate As Date)
            FrontUtil.clsUtilData.POSCurrentSessionID = sessionID
            FrontUtil.clsUtilData.POSCurrentSessionDate = sessionDate
        End Sub

        ''' <summary>Paid bills of a session (front and real rows, once each): count and total paid.</summary>
        Private Function SessionSale(ByVal sessionID As Integer, ByVal computerID As Integer) As DataRow
            Return StubSql.Query(_conn, "Select Count(*) As NoBill, IfNull(Sum(ReceiptPayPrice), 0) As TotalSale From (" & _
                                 "Select TransactionID, ComputerID, ReceiptPayPrice From OrderTransactionFront Where SessionID = @p0 AND CloseComputerID = @p1 AND TransactionStatusID = 2 " & _
                                 "Union Select TransactionID, ComputerID, ReceiptPayPrice From OrderTransaction Where SessionID = @p0 AND CloseComputerID = @p1 AND TransactionStatusID = 2) s",
                                 sessionID, computerID).Rows(0)
        End Function

        ''' <summary>The session's account (once), holding its opening cash and its paid total.</summary>
        Private Sub CreateSessionAccount(ByVal sessionID As Integer, ByVal computerID As Integer)
            If StubSql.Query(_conn, "Select AccountID From SessionBankAccount Where SessionID = @p0 AND ComputerID = @p1", sessionID, computerID).Rows.Count > 0 Then Return
            StubSql.Execute(_conn, "Insert Into SessionBankAccount(ShopID, SessionID, ComputerID, SessionDate, OpenSessionAmount, TotalSaleAmount, CreateDateTime) " & _
                            "Select ProductLevelID, SessionID, ComputerID, SessionDate, OpenSessionAmount, @p2, Now() From Session Where SessionID = @p0 AND ComputerID = @p1",
                            sessionID, computerID, SessionSale(sessionID, computerID)("TotalSale"))
        End Sub

        Public Sub GetSessionIDForYesterdaySession(ByVal shopID As Integer, ByVal sessionDate As Date, ByRef sessionID As Integer, ByRef computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>The day's number of paid receipts and their total (front and real bills, each once) in its SessionEndDayDetail row.</summary>
        Public Sub ReCalculateTotalReceiptAndSalePriceInSessionEndDay(ByVal saleDate As Date, ByVal shopID As Integer, ByVal isRecalculate As Boolean)
            StubSql.Execute(_conn, "Insert Into SessionEndDayDetail(SessionDate, ProductLevelID, TotalReceipt, TotalSalePrice) Select @p0, @p1, Count(*), IfNull(Sum(ReceiptPayPrice), 0) " & _
                            "From (Select TransactionID, ComputerID, ReceiptPayPrice From OrderTransactionFront Where SaleDate = @p0 AND ShopID = @p1 AND TransactionStatusID = 2 " & _
                            "Union Select TransactionID, ComputerID, ReceiptPayPrice From OrderTransaction Where SaleDate = @p0 AND ShopID = @p1 AND TransactionStatusID = 2) paid " & _
                            "On Duplicate Key Update TotalReceipt = Values(TotalReceipt), TotalSalePrice = Values(TotalSalePrice)", saleDate.Date, shopID)
        End Sub

        Public Sub DisplayCurrentSaleInSession(ByVal sessionID As Integer, ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail,
                                               ByVal sessionDate As Date)
            Dim sale As DataRow = SessionSale(sessionID, computerID)
            Dim session As DataTable = StubSql.Query(_conn, "Select OpenSessionAmount From Session Where SessionID = @p0 AND ComputerID = @p1", sessionID, computerID)
            Dim openAmount As Decimal = If(session.Rows.Count = 0, 0D, CDec(session.Rows(0)(0)))
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(
                String.Format(Globalization.CultureInfo.InvariantCulture, "Session {0} ({1:yyyy-MM-dd}){2}Open amount: {3:0.00}{2}Bills: {4}{2}Total sale: {5:0.00}",
                              sessionID, sessionDate, vbLf, openAmount, sale("NoBill"), CDec(sale("TotalSale"))), "Current sale", MessageBoxIcon.Information)
        End Sub

        Public Sub SearchAndReprintCompleteSession(ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub SearchAndReprintAllSessionInOneDay(ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>The shop's accounts of sessions dated startDate to endDate; accountStatus "" for any status.</summary>
        Public Function SearchSessionBankAccountInfo(ByVal startDate As Date, ByVal endDate As Date, ByVal shopID As Integer,
                                                     ByVal accountStatus As String) As List(Of POSTypeClass.Data_SessionAccountInfo)
            Return StubSql.Query(_conn, "Select * From SessionBankAccount Where ShopID = @p0 AND SessionDate Between @p1 AND @p2 AND (@p3 = '' OR AccountStatus = @p3) " & _
                                 "Order By SessionDate, AccountID", shopID, startDate.Date, endDate.Date, If(accountStatus, "")).Rows.Cast(Of DataRow)().Select(AddressOf ToAccountInfo).ToList()
        End Function

        ''' <summary>The account, or Nothing when there is none.</summary>
        Public Function GetSessionBankAccountInfo(ByVal accountID As Integer, ByVal accountShopID As Integer) As POSTypeClass.Data_SessionAccountInfo
            Dim dt As DataTable = StubSql.Query(_conn, "Select * From SessionBankAccount Where AccountID = @p0 AND ShopID = @p1", accountID, accountShopID)
            Return If(dt.Rows.Count = 0, Nothing, ToAccountInfo(dt.Rows(0)))
        End Function

        Public Function PrintSessionAccountInformation(ByVal accountID As Integer, ByVal accountShopID As Integer, ByVal printStaffID As Integer,
                                                       ByRef sessionInfo As POSTypeClass.Data_SessionAccountInfo, ByRef resultText As String) As Boolean
            sessionInfo = GetSessionBankAccountInfo(accountID, accountShopID)
            If sessionInfo Is Nothing Then
                resultText = "Session account " & accountID & " not found."
                Return False
            End If
            Return PrintSessionAccountInformation(printStaffID, sessionInfo, resultText)
        End Function

        Public Function PrintSessionAccountInformation(ByVal printStaffID As Integer, ByVal sessionInfo As POSTypeClass.Data_SessionAccountInfo,
                                                       ByRef resultText As String) As Boolean
            StandInLog.Write("POSSessionModule.PrintSessionAccountInformation", StandInLog.Fields(sessionInfo, "AccountID", "AccountShopID", "SessionID", "TotalSaleAmount"),
                             "PrintStaffID=" & printStaffID)
            Return True
        End Function

        Private Shared Function ToAccountInfo(ByVal row As DataRow) As POSTypeClass.Data_SessionAccountInfo
            Return New POSTypeClass.Data_SessionAccountInfo() With {.AccountID = CInt(row("AccountID")), .AccountShopID = CInt(row("ShopID")),
                .SessionID = CInt(row("SessionID")), .ComputerID = CInt(row("ComputerID")), .SessionDate = CDate(row("SessionDate")),
                .OpenSessionAmount = CDec(row("OpenSessionAmount")), .TotalSaleAmount = CDec(row("TotalSaleAmount")), .AccountStatus = CStr(row("AccountStatus"))}
        End Function

    End Class

    ''' <summary>The session amount dialog: nudAmount, btnOK, btnCancel.</summary>
    Friend Class frmSessionAmount
        Inherits Form

        Friend WithEvents nudAmount As NumericUpDown
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button

        Private Sub New(ByVal titleText As String, ByVal amount As Decimal)
            Me.Text = titleText
            Me.Name = "frmSessionAmount"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(320, 130)
            Me.Controls.Add(New Label() With {.Text = "Amount", .Location = New Point(16, 20), .Size = New Size(90, 26)})
            nudAmount = New NumericUpDown() With {.Name = "nudAmount", .DecimalPlaces = 2, .Maximum = 99999999D, .Value = amount,
                                                  .Location = New Point(110, 18), .Size = New Size(190, 26)}
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(60, 70), .Size = New Size(90, 36)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(170, 70), .Size = New Size(90, 36)}
            Me.Controls.AddRange(New Control() {nudAmount, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>True with the amount entered when OK is pressed.</summary>
        Friend Shared Function AskAmount(ByVal titleText As String, ByVal currentAmount As Decimal, ByRef amount As Decimal) As Boolean
            Using dlg As New frmSessionAmount(titleText, currentAmount)
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                amount = dlg.nudAmount.Value
                Return True
            End Using
        End Function

    End Class

    ''' <summary>
    ''' End-of-day session settings, read from the SessionEndDayPropertyData program property text
    ''' (TransactionModule.CheckCanEndDay).
    ''' </summary>
    ''' <summary>Program property keys of the session module.</summary>
    Public Class POSProgramPropertyEnum
        Public Enum SmallmartProgramKeyEnum
            SessionEndDayPropertyData
        End Enum
    End Class

    Public Class SessionEndDayProperty_Data

        ''' <summary>Which stock count must exist before the day may end. 0 is left for "no
        ''' stock count needed".</summary>
        Public Enum StockCountBeforeEndDayType
            StockDocumentType = 1
            XDocumentType = 2
        End Enum

        Public CheckStockCountBeforeEndDayType As StockCountBeforeEndDayType

        ''' <summary>The property text's fields are separated by "|" (as the table zone property's); the first is the
        ''' stock count type's number. A field that is not a number leaves it 0, no stock count needed.</summary>
        Public Shared Function SetSessionEndDayProperty(ByVal propertyText As String) As SessionEndDayProperty_Data
            Dim data As New SessionEndDayProperty_Data()
            Dim stockCountType As Integer
            If Integer.TryParse(propertyText.Split("|"c)(0).Trim(), stockCountType) Then data.CheckStockCountBeforeEndDayType = CType(stockCountType, StockCountBeforeEndDayType)
            Return data
        End Function

    End Class

    ''' <summary>Imported by src/TransactionModule.RefreshAndNewTransaction.vb; nothing of it is called.</summary>
    Public Class FrontSessionModule
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSSessionFunction
    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class clsSessionDataAccess
    End Class

End Namespace
