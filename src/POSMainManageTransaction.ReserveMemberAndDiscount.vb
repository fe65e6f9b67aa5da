Option Explicit On

Imports System.Data
Imports MySql.Data.MySqlClient
Imports POSTypeClass
Imports FrontUtil
Imports POSMySQL
Partial Public Class POSMainManageTransaction

#Region "Report"
    Public Sub Report_OrderBookRecord()

        ' Each report call builds a new report object with the current staff, so staff changes
        ' between calls are picked up and nothing is kept between reports.
        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplayOrderBookRecordReport()
    End Sub

    Public Sub Report_ReturnProduct()

        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplayReturnProductReport()
    End Sub

    Public Sub Report_SumamrySaleByTimeRange()

        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplaySaleReportByTimeRange()
    End Sub

    Public Sub Report_SaleByProduct()
        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplaySaleByProductReport()
    End Sub

    Public Sub Report_Philippines_POSXReading()
        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplaySaleStatic_XReadingReport()
    End Sub

    Public Sub Report_Philippines_POSZReading()
        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplaySaleStatic_ZReadingReport()
    End Sub
#End Region

#Region "Reserve Table"
    ''' <summary>
    ''' Function for reserve table.
    ''' </summary>
    ''' <param name="isUpdateReserve">Return value if user update reserve after close form.</param>
    ''' <param name="resultText">Return Error Message.</param>
    ''' <remarks>Return False if error. (not shop property or any exption)
    ''' </remarks>
    Public Function ReserveTable(ByRef isUpdateReserve As Boolean, ByRef resultText As String) As Boolean

        ' A HasReserveFeature value of 0 returns before any form is created, and isUpdateReserve
        ' is left unchanged.
        If clsUtilData.POSShopProperty("HasReserveFeature") = 0 Then
            resultText = "This shop does not has Reserve Feature."
            Return False
        End If
        Dim frmReserveList As New frmDisplayReserveList(clsVariable)

        ' ShowDialog blocks until the list form closes, so UpdateReserveDetail is read only after
        ' the user is done.
        frmReserveList.ShowDialog()
        isUpdateReserve = frmReserveList.UpdateReserveDetail
        frmReserveList.Dispose()

        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Function for refresh Reserve Detail data.
    ''' </summary>
    ''' <param name="reserveID">Reserve ID want to search.</param>
    ''' <param name="reserveProductLevelID">Reserve Product Level ID want to search.</param>
    ''' <param name="reserveData">Return reserve detail.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Result of search reserve detail</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_GetReserveDetail(ByVal reserveID As Integer, ByVal reserveProductLevelID As Integer, ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean
        Return ReserveTableModule.RefershReserveDetail(clsVariable, reserveID, reserveProductLevelID, reserveData, resultText)
    End Function


    ''' <summary>
    ''' Get reserve detail for view list by reserve status and date
    ''' </summary>
    ''' <param name="viewStatus">This parameter mean ListViewStatus for get in this condition.</param>
    ''' <param name="reserveStartDate">First Reserve Date of view.</param>
    ''' <param name="reserveEndDate">Last Reserve Date of view.</param>
    ''' <param name="tableZoneID">If customer select only Table zone, This parameter will have value.</param>
    ''' <param name="timeTableID">If customer select Time Table, This parameter will have value.</param>
    ''' <param name="listOrderType">This parameter mean Order or sort of Reserve List.</param>
    ''' <param name="reserveList">Result list of reserve detail.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_SearchReserveListByDate(ByVal viewStatus As Data_ReserveDetail.ReserveViewStatus, ByVal reserveStartDate As Date, ByVal reserveEndDate As Date, _
                                                         ByVal tableZoneID As Integer, ByVal timeTableID As Integer, ByVal listOrderType As Data_ReserveDetail.ReserveViewOrderBy, _
                                                         ByRef reserveList As List(Of Data_ReserveDetail), ByRef resultText As String) As Boolean

        ' Any exception becomes a False return with the full exception text, including the stack
        ' trace, in resultText. reserveList is set to an empty list, so callers can iterate it
        ' without a null check.
        Try
            reserveList = ReserveTableModule.SearchReserveListByDate(clsVariable, viewStatus, reserveStartDate, reserveEndDate, tableZoneID, timeTableID, listOrderType)
        Catch ex As Exception
            reserveList = New List(Of Data_ReserveDetail)
            resultText = ex.ToString
            Return False
        End Try
        ' An empty resultText is the success marker callers check.
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Get reserve detail for view list by reserve status and Table ID
    ''' </summary>
    ''' <param name="viewStatus">This parameter mean ListViewStatus for get in this condition.</param>
    ''' <param name="reserveDate">Reserve Date (No time) of view.</param>
    ''' <param name="tableID">Table ID want to view reserve list.</param>
    ''' <param name="listOrderType">This parameter mean Order or sort of Reserve List.</param>
    ''' <param name="reserveList">Result list of reserve detail.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_SearchReserveListByTableID(ByVal viewStatus As Data_ReserveDetail.ReserveViewStatus, ByVal reserveDate As Date, ByVal tableID As Integer, ByVal listOrderType As Data_ReserveDetail.ReserveViewOrderBy, _
                                                            ByRef reserveList As List(Of Data_ReserveDetail), ByRef resultText As String) As Boolean

        ' This has the same error rule as the date search. On an exception reserveList is empty,
        ' never Nothing.
        Try
            reserveList = ReserveTableModule.SearchReserveListByTableID(clsVariable, viewStatus, reserveDate, tableID, listOrderType)
        Catch ex As Exception
            reserveList = New List(Of Data_ReserveDetail)
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Add Reserve of this shop.
    ''' </summary>
    ''' <param name="reserveDate">Reserve Date of this reserve.</param>
    ''' <param name="timeTableID">This parameter mean Time Table of this reserve.</param>
    ''' <param name="reserveTime">This parameter mean Time of this reserve.</param>
    ''' <param name="reserveTableID">Table of this reserving.</param>
    ''' <param name="reserveMemberID">Member ID of customer or cutomer want to reserve.</param>
    ''' <param name="reserveFirstName">First Name of this reservation.</param>
    ''' <param name="reserveLastName">Last Name of this reservation.</param>
    ''' <param name="reserveTelephoneNo">Telephone Number of this reservation.</param>
    ''' <param name="noCustomer">Number of Customer of this reservation.</param>
    ''' <param name="reserveNote">Note of this reservation.</param>
    ''' <param name="reserveData">Return form user.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_AddNewReserveDetail(ByVal reserveDate As Date, ByVal timeTableID As Integer, ByVal reserveTime As Date, ByVal reserveTableID As Integer, _
                                                   ByVal reserveMemberID As Integer, ByVal reserveFirstName As String, ByVal reserveLastName As String, ByVal reserveTelephoneNo As String, _
                                                   ByVal noCustomer As Integer, ByVal reserveNote As String, _
                                                   ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean

        ' Setting both IDs to -1 is how this class asks AddOrUpdateReserveDetail for an insert.
        ' Any incoming reserveData is discarded.
        reserveData = New Data_ReserveDetail
        reserveData.ReserveID = -1
        reserveData.ReserveProductLevelID = -1

        Return ReserveTableModule.AddOrUpdateReserveDetail(clsVariable, reserveDate, timeTableID, reserveTime, reserveTableID, reserveMemberID, reserveFirstName, reserveLastName, reserveTelephoneNo, noCustomer, reserveNote, reserveData, resultText)

    End Function

    ''' <summary>
    ''' Update Reserve by Reserve ID and Reserve product Level ID.
    ''' </summary>
    ''' <param name="editReserveID">This parameter mean ID of reserve detail.</param>
    ''' <param name="editReserveProductLevelID">This parameter mean Product Level ID of reserve detail.</param>
    ''' <param name="reserveDate">Reserve Date of this reserve.</param>
    ''' <param name="timeTableID">Time Table of this reserve.</param>
    ''' <param name="reserveTime">This parameter mean Time of this reserve.</param>
    ''' <param name="reserveTableID">Table of this reserve.</param>
    ''' <param name="reserveMemberID">Member ID of customer or cutomer want to reserve.</param>
    ''' <param name="reserveFirstName">First Name of this reservation.</param>
    ''' <param name="reserveLastName">Last Name of this reservation.</param>
    ''' <param name="reserveTelephoneNo">Telephone Number of this reservation.</param>
    ''' <param name="noCustomer">Number of Customer of this reservation.</param>
    ''' <param name="reserveNote">Note of this reservation.</param>
    ''' <param name="reserveData">Return form user.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_UpdateReserveDetail(ByVal editReserveID As Integer, ByVal editReserveProductLevelID As Integer, ByVal reserveDate As Date, ByVal timeTableID As Integer, ByVal reserveTime As Date, ByVal reserveTableID As Integer, _
                                                    ByVal reserveMemberID As Integer, ByVal reserveFirstName As String, ByVal reserveLastName As String, ByVal reserveTelephoneNo As String, _
                                                     ByVal noCustomer As Integer, ByVal reserveNote As String, _
                                                    ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean
        ' The stored reservation is loaded into reserveData first, so the update below works on
        ' its current IDs. If loading fails, resultText comes from RefershReserveDetail and
        ' nothing is saved.
        If Not ReserveTableModule.RefershReserveDetail(clsVariable, editReserveID, editReserveProductLevelID, reserveData, resultText) Then
            Return False
        End If

        ' This goes through the overload below. If the loaded record has ReserveID 0, the call
        ' becomes an insert.
        Return ReserveTable_UpdateReserveDetail(reserveDate, timeTableID, reserveTime, reserveTableID, reserveMemberID, reserveFirstName, reserveLastName, reserveTelephoneNo, noCustomer, reserveNote, reserveData, resultText)

    End Function

    ''' <summary>
    ''' Update Reserve by Reserve User data.
    ''' </summary>
    ''' <param name="reserveDate">Reserve Date of this reserve.</param>
    ''' <param name="timeTableID">Time Table of this reserve.</param>
    ''' <param name="reserveTime">This parameter mean Time of this reserve.</param>
    ''' <param name="reserveTableID">Table of this reserve.</param>
    ''' <param name="reserveMemberID">Member ID of customer or cutomer want to reserve.</param>
    ''' <param name="reserveFirstName">First Name of this reservation.</param>
    ''' <param name="reserveLastName">Last Name of this reservation.</param>
    ''' <param name="reserveTelephoneNo">Telephone Number of this reservation.</param>
    ''' <param name="noCustomer">Number of Customer of this reservation.</param>
    ''' <param name="reserveNote">Note of this reservation.</param>
    ''' <param name="reserveData">Return form user.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_UpdateReserveDetail(ByVal reserveDate As Date, ByVal timeTableID As Integer, ByVal reserveTime As Date, ByVal reserveTableID As Integer, _
                                          ByVal reserveMemberID As Integer, ByVal reserveFirstName As String, ByVal reserveLastName As String, ByVal reserveTelephoneNo As String, _
                                          ByVal noCustomer As Integer, ByVal reserveNote As String, _
                                          ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean

        ' A ReserveID of 0 is treated as no stored reservation. It is turned into -1 in both IDs
        ' so AddOrUpdateReserveDetail inserts a new reservation instead of updating one.
        If reserveData.ReserveID = 0 Then
            reserveData.ReserveID = -1
            reserveData.ReserveProductLevelID = -1
        End If

        Return ReserveTableModule.AddOrUpdateReserveDetail(clsVariable, reserveDate, timeTableID, reserveTime, reserveTableID, reserveMemberID, reserveFirstName, reserveLastName, reserveTelephoneNo, noCustomer, reserveNote, reserveData, resultText)

    End Function

    ''' <summary>
    ''' Confirm Reserve detail that user select (Set reserve status = Confirm)
    ''' Use Reserve ID and Reserve Product Level ID from ReserveData parameter.
    ''' </summary>
    ''' <param name="reserveData">Reserve detail that want to Confirm.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successful, False if error.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_ConfirmReserve(ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean

        Return ReserveTableModule.ConfirmReserve(clsVariable, reserveData, resultText)

    End Function

    ''' <summary>
    ''' Cancel Reserve detail that user select (Set reserve status = Cancel)
    ''' Use Reserve ID and Reserve Product Level ID from ReserveData parameter.
    ''' </summary>
    ''' <param name="reserveData">Reserve detail that want to Cancel.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_CancelReserve(ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean

        Return ReserveTableModule.CancelReserve(clsVariable, reserveData, resultText)

    End Function

    ''' <summary>
    ''' Function for open new bill from Reserve Table
    ''' </summary>
    ''' <param name="reserveID">Reserve ID of this reservation</param>
    ''' <param name="reserveProductLevelID">Reserve Product Level ID of this reservation.</param>
    ''' <param name="tableID">Table ID of this reservation.</param>
    ''' <param name="noOfCustomer">Number of customers this reservation.</param>
    ''' <param name="saleMode">Sale Mode of Retail, Dining, Buffet or Deposit.</param>
    ''' <param name="transactionID">Transaction ID of this reservation.</param>
    ''' <param name="computerID">Computer ID of this reservation</param>
    ''' <param name="returnTableStatus">Return table status.</param>
    ''' <param name="resultText">Return Error.</param>
    ''' <returns>Return True if successfull.</returns>
    ''' <remarks></remarks>
    Public Function OpenNewTransactionFromReserveTable(ByVal reserveID As Integer, ByVal reserveProductLevelID As Integer, ByVal tableID As Integer, ByVal noOfCustomer As Integer, ByVal saleMode As Integer, _
                                                   ByRef transactionID As Integer, ByRef computerID As Integer, ByRef returnTableStatus As TableStatus, ByRef resultText As String) As Boolean

        ' The table status is not passed on. Only the transaction and computer IDs come back from
        ' the open call.
        Return ManageTableModule.OpenNewTransactionFromReserveTable(clsVariable, reserveID, reserveProductLevelID, tableID, noOfCustomer, saleMode, transactionID, computerID, resultText)

    End Function

    ''' <summary>
    ''' Get Current Reserve Time Table not included disable timetable.
    ''' </summary>
    ''' <returns>Return list of reserve time table.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_ListCurrentReserveRoundTimeTable() As List(Of Data_ReserveTimeTableDetail)

        Return ReserveTableModule.GetCurrentReserveRoundTimeTableList(clsVariable)

    End Function

    ''' <summary>
    ''' Add new Reserve Time Table of this shop.
    ''' </summary>
    ''' <param name="timeTableName">Name of reserve Time Table.</param>
    ''' <param name="startTime">Start round time of this time table.</param>
    ''' <param name="endTime">End round time of this time table.</param>
    ''' <param name="timeTableData">Return result from user.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successfull.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_AddNewRoundTimeTable(ByVal timeTableName As String, ByVal startTime As Date, ByVal endTime As Date, _
                                                 ByRef timeTableData As Data_ReserveTimeTableDetail, ByRef resultText As String) As Boolean


        ' A timeTableID of -1 sends the add through the same add-or-update path as an edit.
        Return ReserveTable_UpdateRoundTimeTable(-1, timeTableName, startTime, endTime, timeTableData, resultText)

    End Function

    ''' <summary>
    ''' Update Reserve Time Table of this shop that select by Time Table ID.
    ''' </summary>
    ''' <param name="timeTableID">ID of reserve Time Table want to edit.</param>
    ''' <param name="timeTableName">Name of reserve Time Table.</param>
    ''' <param name="startTime">Start round time of this time table.</param>
    ''' <param name="endTime">End round time of this time table.</param>
    ''' <param name="timeTableData">Return result from user.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successfull.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_UpdateRoundTimeTable(ByVal timeTableID As Integer, ByVal timeTableName As String, ByVal startTime As Date, ByVal endTime As Date, _
                                                 ByRef timeTableData As Data_ReserveTimeTableDetail, ByRef resultText As String) As Boolean

        Return ReserveTableModule.AddOrUpdateReserveRoundTimeTable(clsVariable, timeTableID, timeTableName, startTime, endTime, timeTableData, resultText)

    End Function

    ''' <summary>
    ''' Delete Reserve Time Table of this shop.
    ''' </summary>
    ''' <param name="timeTableID">ID of reserve Time Table want to delete.</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>Return True if successfull.</returns>
    ''' <remarks></remarks>
    Public Function ReserveTable_DeleteRoundTimeTable(ByVal timeTableID As Integer, ByRef resultText As String) As Boolean

        ' The ID is passed as text, for example 12 becomes "12".
        Return ReserveTableModule.DeleteReserveRoundTimeTable(clsVariable, CStr(timeTableID), resultText)

    End Function

#End Region

#Region "view order detail"
    ''' <summary>
    ''' function  for view order detail
    ''' </summary>
    ''' <param name="tableID">current tableID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ViewOrderDetail(ByVal tableID As Integer, ByRef resultText As String) As Boolean
        Dim tblTransactionID As DataTable
        Dim statusListText As String
        ' This builds a comma-separated list of the three table status codes, used as the filter
        ' for the lookup below.
        statusListText = CStr(TableStatus.Status_NoOrder) & "," & CStr(TableStatus.Status_HasOrder) & ", " & CStr(TableStatus.Status_CheckBill)

        tblTransactionID = POSDBSQLFront.POSManageTransaction.GetCurrentTransactionIDComputerID(clsVariable.POSDBUtil, clsVariable.POSConn, tableID, statusListText, FrontUtil.clsUtilData.POSShopID)
        ' No open transaction was found for the table in the listed statuses. The table is forced
        ' to Status_Inactive before returning False, so this call changes table state even on
        ' failure.
        If tblTransactionID.Rows.Count = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 56, "ไม่พบรายการของโต๊ะที่เลือก อาจเป็นไปได้ที่รายการของโต๊ะตัวนี้ถูกปิดโดยเครื่องอื่น หรือสถานะของโต๊ะค้างไว้ โปรแกรมจะทำการปิดโต๊ะตัวนี้")
            ManageTableModule.CloseSelectTableInThisTransaction(clsVariable, TableStatus.Status_Inactive, tableID)
            Return False
        End If

        ' From here statusListText holds the table name, not the status list.
        statusListText = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, tableID)
        ' Only the first matching row is used. If several transactions match the table, the others
        ' are not shown.
        Return TransactionModule.DisplayTransactionOrderDetail(clsVariable, CInt(tblTransactionID.Rows(0)("TransactionID")), CInt(tblTransactionID.Rows(0)("ComputerID")), statusListText, resultText)

    End Function

    Public Function ViewOrderDetail(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal resultText As String) As Boolean

        ' No table name is passed when viewing by transaction and computer ID.
        Return TransactionModule.DisplayTransactionOrderDetail(clsVariable, transactionID, computerID, "", resultText)

    End Function

    ''' <summary>
    ''' function for print transacation Reference No
    ''' </summary>
    ''' <param name="resultText">return error</param>
    ''' <returns>return true if success</returns>
    ''' <remarks></remarks>
    Public Function PrintTransactionReferenceNo(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        Return TransactionModule.PrintTransactionReferenceNoToPrinter(clsVariable, transactionID, computerID, resultText)

    End Function
#End Region

#Region "Manage Member Discount"
    ''' <summary>
    ''' Get total reward point of member id.
    ''' </summary>
    ''' <param name="memberID">member id that want to know reward reward point.</param>
    ''' <returns>total reward point</returns>
    ''' <remarks></remarks>
    Public Function GetMemberTotalRewardPoint(ByVal memberID As Integer) As Decimal

        Return POSRedeemPoint.POSRewardAndRedeemPoint.MemberTotalRewardPoint(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)

    End Function

    Public Sub Prepaid_ViewInfo()
        POSRedeemPoint.POSRewardAndRedeemPoint.Prepaid_ManagePrepaidInfo(clsVariable.POSDBUtil, clsVariable.POSConn)

    End Sub

    ''' <summary>
    ''' Redeem cash from member reward point (Old function, canot redeem member to transaction)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MemberRedeemPoint()
        ' Zero opens the redeem dialog with no member, the same value this class uses elsewhere
        ' for no member.
        MemberRedeemPoint(0)
    End Sub

    ''' <summary>
    ''' Display dialog for redeem point
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MemberRedeemPoint(ByVal memberID As Integer)
        POSRedeemPoint.POSRewardAndRedeemPoint.RedeemPoint(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)
    End Sub

    ''' <summary>
    ''' Redeem cash from member reward point (Can set member to transaction after redeem point)
    ''' </summary>
    ''' <param name="transDetail">Transaction that set redeem point, If set member in transaction complete. member will set to this transDetail</param>
    ''' <remarks></remarks>
    Public Sub MemberRedeemPoint(ByRef transDetail As Data_TransactionDetail, ByRef refreshTransaction As Boolean)
        ' The member passed to redeem is taken from the transaction's MemberDiscountID, not from
        ' CustomerDetail.iMemberID.
        POSRedeemPoint.POSRewardAndRedeemPoint.RedeemPoint(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionDiscountDetail.MemberDiscountID)
        ' This is always set to False, whatever happened in the redeem dialog.
        refreshTransaction = False
    End Sub

    ''' <summary>
    ''' Get total reward point of member id.
    ''' </summary>
    ''' <param name="memberID">member id that want to know reward reward point.</param>
    ''' <returns>total reward point</returns>
    ''' <remarks></remarks>
    Public Function Member_TotalRewardPoint(ByVal memberID As Integer) As Decimal

        Return POSRedeemPoint.POSRewardAndRedeemPoint.MemberTotalRewardPoint(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)

    End Function


    Public Function Member_SetMemberToTransaction(ByVal memberID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim groupID As Integer
        ' A memberID of 0 means clear the member and is checked against the Clear_Member
        ' permission. Any other value is checked against Set_Member. The groupID returned by the
        ' check is overwritten below.
        If memberID = 0 Then
            If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Clear_Member, groupID, resultText) Then
                Return False
            End If
        Else
            If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Set_Member, groupID, resultText) Then
                Return False
            End If
        End If

        Try
            Dim tblData As DataTable
            Dim memCode As String, memFirstName As String, memLastName As String, memFullName As String
            ' Only positive IDs are looked up. Zero, and any negative value, takes the clearing
            ' branch with empty names and group 0.
            If memberID > 0 Then
                tblData = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)
                If tblData.Rows.Count = 0 Then
                    ' A member ID with no matching row gets price group 0.
                    groupID = 0
                    memCode = ""
                    memFirstName = ""
                    memLastName = ""
                    memFullName = ""
                Else
                    ' The promotion price group depends on the member's group and the current POS
                    ' date, so the same member can get a different group on another day.
                    groupID = clsVariable.clsManageOrder.GetMemberPromotionPriceGroupID(transDetail, CInt(tblData.Rows(0)("MemberGroupID")), clsUtilData.POSCurrentDate)
                    memCode = CStr(tblData.Rows(0)("MemberCode"))
                    memFirstName = CStr(tblData.Rows(0)("MemberFirstName"))
                    memLastName = CStr(tblData.Rows(0)("MemberLastName"))
                    ' The full name joins first and last name with two spaces, for example "Ann" and
                    ' "Lee" give "Ann  Lee". This is the value written to the transaction.
                    memFullName = memFirstName & "  " & memLastName
                End If
            Else
                groupID = 0
                memCode = ""
                memFirstName = ""
                memLastName = ""
                memFullName = ""
                ' An existing member discount is reset only when one is applied, so clearing a
                ' transaction with no member discount leaves its discounts alone.
                If transDetail.TransactionDiscountDetail.MemberDiscountID <> 0 Then
                    clsVariable.clsManageOrder.ResetMemberDiscount(transDetail)
                End If

            End If

            ' The database row is written before any field of transDetail changes, so if this
            ' update throws, the in-memory transaction keeps its previous customer data and the
            ' method returns False.
            POSTransactionSQL.UpdateMemberDataInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, _
                                                            memberID, groupID, memFullName)

            transDetail.CustomerDetail.szCustomerFirstName = memFirstName
            transDetail.CustomerDetail.szCustomerLastName = memLastName
            transDetail.CustomerDetail.szCustomerFullName = memFullName
            transDetail.CustomerDetail.iMemberID = memberID
            transDetail.CustomerDetail.szMemberCode = memCode


            ' Discounts and the summary are recalculated only when the member differs from the one
            ' holding the member discount, or when the member is being cleared. Setting the same
            ' member again skips the recalculation. Both sides of Or are always evaluated.
            If transDetail.TransactionDiscountDetail.MemberDiscountID <> memberID Or memberID = 0 Then
                ' The promotion package check runs only when POSPromotionPackageFeature is
                ' nonzero. The discount and summary refresh below runs either way.
                If Not clsUtilData.POSPromotionPackageFeature = 0 Then
                    clsVariable.clsManageOrder.CheckAndResetPromotionPackageCurrentMemberAndReCalculateDiscount(transDetail, memberID)
                End If
                clsVariable.clsManageOrder.RefreshTransactionDiscountDetailAndSummary(True, True, transDetail)
            End If

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' This method is Shared, so it cannot use clsVariable. The connection objects are passed in by
    ''' the caller.
    ''' </summary>
    Public Shared Function Member_SetOfflineMemberForCalculateRewardPoint(ByVal dbUtil As POSControl.CDBUtil, ByVal conn As MySqlConnection, _
                                      ByVal memberCode As String, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try
            ' When the offline-member feature is off, nothing is saved and the method returns
            ' True.
            If clsUtilData.POSHasOfflineMemberForReward Then
                Dim staffID As Integer, reasonText As String
                ' An empty member code needs no authorization and is recorded under the logged-in
                ' staff with an empty reason. A non-empty code needs staff authorization first.
                If memberCode = "" Then
                    staffID = clsUtilData.POSStaffData.iStaffID
                    reasonText = ""
                Else
                    Dim authorizeData As Data_POSAuthorize
                    authorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(dbUtil, conn, _
                                                                       clsUtilData.POSStaffData.iStaffID, "OfflineMemberForRewardPoint", _
                                                                         POSLanguageFunction.GetLanguageText(1, 118, "ไม่อนุญาตให้บันทึกสมาชิกแบบออฟไลน์"), _
                                                                         POSLanguageFunction.GetLanguageText(1, 119, "ไม่อนุญาตให้บันทึกสมาชิกแบบออฟไลน์เนื่องจากท่านไม่มีสิทธิ์"), _
                                                                         True, True, True, 10002)
                    ' An AuthorizeStaffID of -1 ends the call without saving the offline member.
                    ' It still returns True with an empty resultText, so the caller cannot tell
                    ' this apart from success by the return value.
                    If authorizeData.AuthorizeStaffID = -1 Then
                        resultText = ""
                        Return True
                    End If
                    staffID = authorizeData.AuthorizeStaffID
                    reasonText = authorizeData.AllReasonText
                End If

                POSRedeemPoint.POSRewardAndRedeemPoint.SetOffLineMemberForCalculateRewardPoint(dbUtil, conn, transDetail.TransactionID, transDetail.ComputerID, _
                                                                                               memberCode, clsUtilData.POSShopID, staffID, _
                                                                                               clsUtilData.POSComputerID, reasonText)
            End If

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

#End Region

#Region "Manage Discount Type (This function call from frmFrontMain)"

    ''' <summary>
    ''' Every discount entry point below runs the same Discount permission check. It passes the
    ''' price group returned by that check into the dialog, so the check must stay before the dialog
    ''' call.
    ''' </summary>
    Public Function Discount_Member(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.Member_Discount, groupID, transDetail, resultText)

    End Function

    Public Function Discount_Staff(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.Staff_Discount, groupID, transDetail, resultText)

    End Function

    Public Function Discount_Coupon(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.Coupon_Discount, groupID, transDetail, resultText)

    End Function

    Public Function Discount_Voucher(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.Voucher_Discount, groupID, transDetail, resultText)

    End Function

    Public Function Discount_VoucherCoupon(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.Discount_VoucherCoupon, groupID, transDetail, resultText)

    End Function

    Public Function Discount_Other(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        Return clsVariable.clsManageOrder.DiscountDialog(DiscountType.OtherDiscount, groupID, transDetail, resultText)

    End Function

    Public Function Discount_Fast(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        ' The fast discount dialog takes no discount type. Only the price group and transaction
        ' are passed.
        Return clsVariable.clsManageOrder.FastDiscountDialog(groupID, transDetail, resultText)

    End Function


    ''' <summary>
    ''' This function for open dialog vor manage transaction discount (add or remove discount)
    ''' </summary>
    ''' <param name="resultText">Error Detail</param>
    ''' <returns>Return True if success (or cancel) / False if cannot finding transaction or cannot create ClsManegeOrder.</returns>
    ''' <remarks></remarks>
    Public Function Discount_ManageDiscountDialog(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim groupID As Integer
        If Not CanUseThisFunction(clsVariable, transDetail, ManageOrderOperation.Discount, groupID, resultText) Then
            Return False
        End If
        ' This dialog both adds and removes discounts on the transaction passed in, using the
        ' group from the check above.
        Return clsVariable.clsManageOrder.ManageTransactionDiscount(groupID, transDetail, resultText)

    End Function


#End Region


#Region "Cash In/Cash Out"

    Public Function CashInOut_ManageCashIn(ByRef resultText As String) As Boolean

        ' Cash In is gated by the same POSHasCashOutFeature flag as Cash Out, so turning that flag
        ' off disables both.
        If Not clsUtilData.POSHasCashOutFeature Then
            resultText = POSLanguageFunction.GetLanguageText(1, 23, "ไม่สามารถเรียกระบบ Cash In ได้เนื่องจากไม่มีสิทธิ์ใช้")
            Return False
        End If

        ' The two flags choose the mode. False, False is cash in. True, False is cash out. False,
        ' True is shop expense.
        Return TransactionModule.ManageCashInOutAndShopExpense(clsVariable, False, False, resultText)

    End Function

    Public Function CashInOut_ManageCashOut(ByRef resultText As String) As Boolean

        If Not clsUtilData.POSHasCashOutFeature Then
            resultText = POSLanguageFunction.GetLanguageText(1, 24, "ไม่สามารถเรียกระบบ Cash Out ได้เนื่องจากไม่มีสิทธิ์ใช้")
            Return False
        End If

        Return TransactionModule.ManageCashInOutAndShopExpense(clsVariable, True, False, resultText)

    End Function

    Public Function ShopExpense_ManageExpense(ByRef resultText As String) As Boolean

        ' Expense has its own feature flag, separate from cash in and cash out.
        If Not clsUtilData.POSHasShopExpenseFeature Then
            resultText = POSLanguageFunction.GetLanguageText(1, 113, "ไม่สามารถเรียกระบบ Expense ได้เนื่องจากไม่มีสิทธิ์ใช้")
            Return False
        End If

        Return TransactionModule.ManageCashInOutAndShopExpense(clsVariable, False, True, resultText)

    End Function


#End Region

#Region "reprint and void and clone transaction"
    Public Function ReprintTransaction(ByRef resultText As String) As Boolean
        ' RePrintBillOption 0 blocks reprint. 2 requires staff authorization. Any other nonzero
        ' value reprints under the logged-in staff.
        If clsUtilData.POSComputerProperty("RePrintBillOption") = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(1, 25, "โปรแกรมไม่อนุญาตให้พิมพ์ใบเสร็จซ้ำ")
            Return False
        End If
        Try
            Dim authorizeData As New Data_POSAuthorize
            If clsUtilData.POSComputerProperty("RePrintBillOption") = 2 Then    'if authorize
                Dim requiredNote As Boolean
                ' A note is required only when the shop property is exactly 1.
                If clsUtilData.POSShopProperty("RequiredNoteForReprintTransaction") = 1 Then
                    requiredNote = True
                Else
                    requiredNote = False
                End If
                authorizeData = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                clsUtilData.POSStaffData.iStaffID, "RePrintBillDetail", _
                                                                    POSLanguageFunction.GetLanguageText(1, 26, "ไม่อนุญาตให้พิมพ์ใบเสร็จ"), _
                                                                    POSLanguageFunction.GetLanguageText(1, 27, "ไม่สามารถให้พิมพ์ใบเสร็จซ้ำได้เพราะท่านไม่มีสิทธิ์"), _
                                                                    True, True, requiredNote, 3)
                ' An AuthorizeStaffID of -1 skips the reprint but still returns True with an empty
                ' resultText.
                If authorizeData.AuthorizeStaffID = -1 Then
                    resultText = ""
                    Return True
                End If
            Else
                ' Without authorization, the reprint is recorded under the logged-in staff.
                authorizeData.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID
            End If
            Dim clsVoid As New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
            ' The authorization data passed here decides which staff the reprint is recorded
            ' under.
            clsVoid.ReprintTransaction(authorizeData)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True

    End Function

    Public Function VoidTransaction(ByRef resultText As String) As Boolean

        Try
            Dim authorizeData As New Data_POSAuthorize

            ' No authorization prompt is raised here. The void runs with the logged-in staff as
            ' the authorizing staff.
            authorizeData.AuthorizeStaffID = clsUtilData.POSStaffData.iStaffID

            Dim clsVoid As New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
            clsVoid.VoidTransaction(authorizeData)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        ' Sending sales to the second database happens only after the void returned without an
        ' exception, and only when POS2ReceiptAccountType is 4. This call sits outside the Try, so
        ' an exception from it reaches the caller instead of becoming resultText.
        If clsUtilData.POS2ReceiptAccountType = 4 Then
            TransactionModule.PickTransaction_SendSaleTo2ndDB(clsVariable)
        End If
        resultText = ""
        Return True


    End Function

    Public Function CloneOrderFromCompleteTransaction(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Return TransactionModule.CloneOrderToTransaction(clsVariable, transDetail, resultText)

    End Function

    Public Function ChangeProductFromCompleteTransaction(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Return TransactionModule.ChangeOrderFromCloseTransaction(clsVariable, transDetail, resultText)

    End Function


#End Region

#Region "Deposit Transaction"
    ''' <summary>
    ''' function after select transaction from pick transaction
    ''' </summary>
    ''' <param name="transDetail">current return transcation detail</param>
    ''' <param name="resultText">current error detail </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Deposit_CreateNewTransactionFromDeposit(ByVal depositTransactionID As Integer, ByVal depositComputerID As Integer, ByVal toSaleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return DepositTransactionModule.CreateNewTransactionFromDeposit(clsVariable, depositTransactionID, depositComputerID, toSaleMode, transDetail, resultText)
    End Function

    ''' <summary>
    ''' Function for get number of current deposit transaction by Pickup Date
    ''' </summary>
    ''' <param name="shopID">Shop ID of this database.</param>
    ''' <param name="depositStatus">Deposit Status of search condition. ("" = all)</param>
    ''' <returns>Number of current deposit</returns>
    ''' <remarks>Only Normal Deposit, not cancel deposit</remarks>
    Public Function Deposit_GetNumberOfCurrentDepositByPickupDate(ByVal shopID As Integer, ByVal depositStatus As String) As Integer
        ' True counts by pickup date.
        Return DepositTransactionModule.GetNumberOfCurrentDepositTransaction(clsVariable, True, depositStatus)
    End Function

    ''' <summary>
    ''' Function for get number of current deposit transaction by Deposit Date
    ''' </summary>
    ''' <param name="shopID">Shop ID of this database.</param>
    ''' <param name="depositStatus">Deposit Status of search condition. ("" = all)</param>
    ''' <returns>Number of current deposit</returns>
    ''' <remarks>Only Normal Deposit, not cancel deposit</remarks>
    Public Function Deposit_GetNumberOfCurrentDepositByDepositDate(ByVal shopID As Integer, ByVal depositStatus As String) As Integer
        ' False counts by deposit date.
        Return DepositTransactionModule.GetNumberOfCurrentDepositTransaction(clsVariable, False, depositStatus)
    End Function

    ''' <summary>
    ''' Function for list all deposit for indirect search by Pickup date
    ''' </summary>
    ''' <param name="shopID">Shop ID of this deposit.</param>
    ''' <param name="depositStatus">Deposit Status of search condition. ("" = all)</param>
    ''' <param name="startDate">Start search date.</param>
    ''' <param name="endDate">End search date.</param>
    ''' <param name="depositList">Return deposit list</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>True if successful. False = Error (Cannot add data into list)</returns>
    ''' <remarks>All status, not include cancel deposit</remarks>
    Public Function Deposit_ListDepositByPickupDate(ByVal shopID As Integer, ByVal depositStatus As String, ByVal startDate As Date, ByVal endDate As Date, _
                                                    ByRef depositList As List(Of Data_DepositTransactionDetail), ByRef resultText As String) As Boolean

        ' True tells the shared search to filter on pickup date.
        Return Deposit_ListDepositByDate(True, shopID, depositStatus, startDate, endDate, depositList, resultText)

    End Function

    ''' <summary>
    ''' Function for list all deposit for indirect search by Deposit date
    ''' </summary>
    ''' <param name="shopID">Shop ID of this deposit.</param>
    ''' <param name="depositStatus">Deposit Status of search condition. ("" = all)</param>
    ''' <param name="startDate">Start search date.</param>
    ''' <param name="endDate">End search date.</param>
    ''' <param name="depositList">Return deposit list</param>
    ''' <param name="resultText">Return Error Text ("" = No Error)</param>
    ''' <returns>True if successful. False = Error (Cannot add data into list)</returns>
    ''' <remarks>All status, not include cancel deposit</remarks>
    Public Function Deposit_ListDepositByDepositDate(ByVal shopID As Integer, ByVal depositStatus As String, ByVal startDate As Date, ByVal endDate As Date, _
                                                     ByRef depositList As List(Of Data_DepositTransactionDetail), ByRef resultText As String) As Boolean

        ' False tells the shared search to filter on deposit date.
        Return Deposit_ListDepositByDate(False, shopID, depositStatus, startDate, endDate, depositList, resultText)

    End Function

    Public Sub Deposit_DisplayProductFromDepositReport()
        Dim dis As New POSFrontReport.POSDisplayFrontReport(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSStaffData)
        dis.DisplayProductFromDepositTransaction()
    End Sub

    ''' <summary>
    ''' Search and list filling share one Try, so an exception from either becomes False with the
    ''' exception text in resultText.
    ''' </summary>
    Private Function Deposit_ListDepositByDate(ByVal isFromPickupDate As Boolean, ByVal shopID As Integer, ByVal depositStatus As String, ByVal startDate As Date, ByVal endDate As Date, _
                                               ByRef depositList As List(Of Data_DepositTransactionDetail), ByRef resultText As String) As Boolean
        Try
            'Search list of Transaction ID in this date.
            Dim tblDeposit As DataTable = DepositTransactionSQL.SearchListOfDepositByDate(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                startDate, endDate, shopID, POSLanguageFunction.POSLangID, _
                                                                CInt(clsUtilData.POSMainProperty("FrontSystemType")), depositStatus, isFromPickupDate)

            ' The success flag and resultText come from the list-filling step, not from the
            ' search.
            Return DepositTransactionModule.Deposit_InsertDataIntoDepositList(clsVariable, tblDeposit, depositList, resultText)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

    End Function

    Public Function Deposit_ListSummaryDepositProductByPickupDate(ByVal shopID As Integer, ByVal depositStatus As String, ByVal startDate As Date, ByVal endDate As Date, _
                                                                  ByRef depositProductList As List(Of Data_DepositProductDetailByDate), ByRef resultText As String) As Boolean

        Return Deposit_ListDepositByProduct(True, shopID, depositStatus, startDate, endDate, depositProductList, resultText)

    End Function


#End Region

End Class
