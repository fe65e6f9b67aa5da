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
            Throw New NotImplementedException()
        End Sub

        Public Function OpenNewSession(ByVal openCashDrawer As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub EditOpenSessionAmount(ByVal sessionID As Integer, ByVal computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Function CloseCurrentSession(ByVal sessionID As Integer, ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail,
                                            ByVal isAutoClose As Boolean, ByRef closedSessionID As Integer, ByVal isCloseEndDay As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub EndCurrentDaySession(ByVal sessionDate As Date, ByVal shopID As Integer, ByVal computerID As Integer,
                                        ByVal staffData As POSTypeClass.Data_StaffDetail, ByVal isAutoClose As Boolean, ByVal closedSessionID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Function AutoCreateAndEndDaySession(ByVal closeSessionDate As Date, ByVal shopID As Integer, ByVal computerID As Integer,
                                                   ByVal staffData As POSTypeClass.Data_StaffDetail) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub CreateSessionAccountWhenCloseYesterdaySessionAndEndDay(ByVal currentDate As Date, ByVal computerID As Integer, ByVal shopID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub GetSessionIDForYesterdaySession(ByVal shopID As Integer, ByVal sessionDate As Date, ByRef sessionID As Integer, ByRef computerID As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub ReCalculateTotalReceiptAndSalePriceInSessionEndDay(ByVal saleDate As Date, ByVal shopID As Integer, ByVal isRecalculate As Boolean)
            Throw New NotImplementedException()
        End Sub

        Public Sub DisplayCurrentSaleInSession(ByVal sessionID As Integer, ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail,
                                               ByVal sessionDate As Date)
            Throw New NotImplementedException()
        End Sub

        Public Sub SearchAndReprintCompleteSession(ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail)
            Throw New NotImplementedException()
        End Sub

        Public Sub SearchAndReprintAllSessionInOneDay(ByVal computerID As Integer, ByVal staffData As POSTypeClass.Data_StaffDetail)
            Throw New NotImplementedException()
        End Sub

        Public Function SearchSessionBankAccountInfo(ByVal startDate As Date, ByVal endDate As Date, ByVal shopID As Integer,
                                                     ByVal accountStatus As String) As List(Of POSTypeClass.Data_SessionAccountInfo)
            Throw New NotImplementedException()
        End Function

        Public Function GetSessionBankAccountInfo(ByVal accountID As Integer, ByVal accountShopID As Integer) As POSTypeClass.Data_SessionAccountInfo
            Throw New NotImplementedException()
        End Function

        Public Function PrintSessionAccountInformation(ByVal accountID As Integer, ByVal accountShopID As Integer, ByVal printStaffID As Integer,
                                                       ByRef sessionInfo As POSTypeClass.Data_SessionAccountInfo, ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Function PrintSessionAccountInformation(ByVal printStaffID As Integer, ByVal sessionInfo As POSTypeClass.Data_SessionAccountInfo,
                                                       ByRef resultText As String) As Boolean
            Throw New NotImplementedException()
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

        Public Shared Function SetSessionEndDayProperty(ByVal propertyText As String) As SessionEndDayProperty_Data
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>Imported by src/TransactionModule.10.vb; nothing of it is called.</summary>
    Public Class FrontSessionModule
    End Class

    ''' <summary>Imported by src/ManageTransactionForWebServiceModule.vb; nothing of it is called.</summary>
    Public Class POSSessionFunction
    End Class

    ''' <summary>Imported by src/frmCancelReserveReason.vb; nothing of it is called.</summary>
    Public Class clsSessionDataAccess
    End Class

End Namespace
