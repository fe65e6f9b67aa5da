' Maps restaurant table reservations and reservation time rounds between database rows and the
' Data_ReserveDetail and Data_ReserveTimeTableDetail objects for the current shop. A list search
' turns the chosen view status and sort order into filter and ORDER BY text, then runs a query
' that also fills a staff table. It then builds one detail object per row, looking up insert,
' update and cancel staff names in that staff table. Write operations stamp the database server's
' current time and the logged-in staff, then apply the same change to the caller's ByRef object. A
' ReserveID or TimeTableID of -1 marks an item not yet stored, and the write and refresh functions
' return a Boolean with error or message text in resultText.
Imports System.Data
Imports POSMySQL
Imports POSTypeClass
Imports POSDBSQLFront.POSMainManageTransactionSQL
Imports POSDBSQLFront.POSUtilSQL
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSDBSQLFront.POSManageTransaction

Module ReserveTableModule

    ''' <summary>
    ''' Lists reservations of the current shop whose date falls in the given range, filtered by zone
    ''' and time round and sorted as requested. Both dates are sent as MySQL date text with no time
    ''' part.
    ''' </summary>
    Friend Function SearchReserveListByDate(ByVal clsVariable As ClassGlobalVariable, ByVal viewStatus As Data_ReserveDetail.ReserveViewStatus, ByVal reserveStartDate As Date, ByVal reserveEndDate As Date, ByVal tableZoneID As Integer, ByVal timeTableID As Integer, ByVal listOrderType As Data_ReserveDetail.ReserveViewOrderBy) As List(Of Data_ReserveDetail)
        Dim dtStaff, dtResult As DataTable
        Dim strStartDate, strEndDate As String
        strStartDate = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(reserveStartDate)
        strEndDate = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(reserveEndDate)
        Dim strViewStatus As String = ""
        Dim strOrderBy As String = ""
        GetReserveViewStatusAndOrderByString(viewStatus, listOrderType, strViewStatus, strOrderBy)
        ' A fresh table is handed to the list query along with the filters;
        ' InsertReserveDataIntoList later searches it by StaffID to fill in staff names for each
        ' reservation.
        dtStaff = New DataTable
        dtResult = POSRestaurantReserveSQL.ListReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, strStartDate, strEndDate, _
                                                             strViewStatus, tableZoneID, timeTableID, strOrderBy, dtStaff)
        Return InsertReserveDataIntoList(clsVariable, dtResult, dtStaff)
    End Function

    ''' <summary>
    ''' Converts the caller's view and sort enums into the two text fragments the reserve SQL
    ''' helpers receive. The results come back through the ByRef arguments rather than a return
    ''' value.
    ''' </summary>
    Private Sub GetReserveViewStatusAndOrderByString(ByVal viewStatus As Data_ReserveDetail.ReserveViewStatus, ByVal listOrderType As Data_ReserveDetail.ReserveViewOrderBy, _
                                                     ByRef strViewStatus As String, ByRef strOrderBy As String)
        Select Case viewStatus
            Case Data_ReserveDetail.ReserveViewStatus.All
                strViewStatus = ""
            Case Data_ReserveDetail.ReserveViewStatus.CurrentReserve
                ' Each status enum concatenated with & becomes its numeric value as text, so this
                ' case yields three status IDs separated by ", ", and Reserved yields two.
                strViewStatus = Data_ReserveDetail.ReserveDetailStatus.Reserved & ", " & Data_ReserveDetail.ReserveDetailStatus.ConfirmReserve & ", " & Data_ReserveDetail.ReserveDetailStatus.CheckIn
            Case Data_ReserveDetail.ReserveViewStatus.Reserved
                strViewStatus = Data_ReserveDetail.ReserveDetailStatus.Reserved & ", " & Data_ReserveDetail.ReserveDetailStatus.ConfirmReserve
            Case Data_ReserveDetail.ReserveViewStatus.Cancel
                strViewStatus = Data_ReserveDetail.ReserveDetailStatus.Cancel
            Case Data_ReserveDetail.ReserveViewStatus.Expired
                strViewStatus = Data_ReserveDetail.ReserveDetailStatus.Expired
            Case Data_ReserveDetail.ReserveViewStatus.NoShow
                strViewStatus = Data_ReserveDetail.ReserveDetailStatus.CheckIn
            ' All and any value not listed leave the status text empty, so no status IDs are
            ' passed.
            Case Else
                strViewStatus = ""
        End Select

        ' Each order choice is a list of column names padded with spaces. Later columns break
        ' ties, so reservations at the same date and time are sorted by first and last name.
        Select Case listOrderType
            Case Data_ReserveDetail.ReserveViewOrderBy.ReserveTime
                strOrderBy = " ReserveDate, ReserveTime, ReserveFirstName, ReserveLastName "
            Case Data_ReserveDetail.ReserveViewOrderBy.MemberName
                strOrderBy = " ReserveFirstName, ReserveLastName, ReserveDate, ReserveTime "
            Case Data_ReserveDetail.ReserveViewOrderBy.Table
                strOrderBy = " TableName, ReserveDate, ReserveTime "
            Case Data_ReserveDetail.ReserveViewOrderBy.Status
                strOrderBy = " ReserveStatusID, ReserveDate, ReserveTime, ReserveFirstName, ReserveLastName "
            ' An unrecognised sort choice gives an empty order string.
            Case Else
                strOrderBy = ""
        End Select
    End Sub

    ''' <summary>
    ''' Same as the date search, but for a single date and table, using the same status and order
    ''' conversion.
    ''' </summary>
    Friend Function SearchReserveListByTableID(ByVal clsVariable As ClassGlobalVariable, ByVal viewStatus As Data_ReserveDetail.ReserveViewStatus, ByVal reserveDate As Date, ByVal tableID As Integer, _
                                               ByVal listOrderType As Data_ReserveDetail.ReserveViewOrderBy) As List(Of Data_ReserveDetail)
        Dim strSelectedDate As String
        strSelectedDate = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(reserveDate)
        Dim strViewStatus As String = ""
        Dim strOrderBy As String = ""
        Dim dtStaff, dtResult As DataTable

        GetReserveViewStatusAndOrderByString(viewStatus, listOrderType, strViewStatus, strOrderBy)
        dtStaff = New DataTable
        dtResult = POSRestaurantReserveSQL.ListReserveDetailByTableID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, strSelectedDate, strViewStatus, tableID, strOrderBy, dtStaff)
        Return InsertReserveDataIntoList(clsVariable, dtResult, dtStaff)
    End Function

    ''' <summary>
    ''' Builds one detail object per row, in the row order the query returned. An empty table gives
    ''' an empty list, never Nothing.
    ''' </summary>
    Friend Function InsertReserveDataIntoList(ByVal clsVariable As ClassGlobalVariable, ByVal dtReserve As DataTable, ByVal dtStaff As DataTable) As List(Of Data_ReserveDetail)
        Dim reserveList As New List(Of Data_ReserveDetail)

        For iRow As Integer = 0 To dtReserve.Rows.Count - 1
            reserveList.Add(InsertNewReserveDataForDataRow(clsVariable, dtReserve.Rows(iRow), dtStaff))
        Next
        Return reserveList
    End Function

    ''' <summary>
    ''' Turns one reservation row into a Data_ReserveDetail, then attaches insert, update and, when
    ''' present, cancel staff details. It looks up the staff names in dtStaff by each staff ID
    ''' column.
    ''' </summary>
    Friend Function InsertNewReserveDataForDataRow(ByVal clsVariable As ClassGlobalVariable, ByVal rReserveData As DataRow, ByVal dtStaff As DataTable) As Data_ReserveDetail
        Dim reserveDetail As Data_ReserveDetail
        Dim staffRow As DataRow()
        Dim staffCode, staffFirst, staffLast As String

        ' DBNull values are replaced by writing defaults into the row itself, so the caller's
        ' DataTable is changed. New Date is DateTime.MinValue, and the ID columns default to 0.
        If IsDBNull(rReserveData("InsertDate")) Then rReserveData("InsertDate") = New Date
        If IsDBNull(rReserveData("UpdateDate")) Then rReserveData("UpdateDate") = New Date
        If IsDBNull(rReserveData("CancelDate")) Then rReserveData("CancelDate") = New Date
        If IsDBNull(rReserveData("CancelNote")) Then rReserveData("CancelNote") = ""
        If IsDBNull(rReserveData("TransactionID")) Then rReserveData("TransactionID") = 0
        If IsDBNull(rReserveData("ComputerID")) Then rReserveData("ComputerID") = 0
        Dim decTotalPreOrderPrice, decPreOrderDeposit As Decimal
        ' When a pre-order column is DBNull, missing or not convertible to Decimal, the exception
        ' is swallowed and the amount becomes 0.
        Try
            decTotalPreOrderPrice = rReserveData("PreOrderTotalPrice")
        Catch ex As Exception
            decTotalPreOrderPrice = 0
        End Try
        Try
            decPreOrderDeposit = rReserveData("PreOrderDeposit")
        Catch ex As Exception
            decPreOrderDeposit = 0
        End Try
        ' The remaining columns are read as they are, so a DBNull in any of them is not replaced
        ' here. ReserveNote is trimmed of leading and trailing spaces.
        reserveDetail = Data_ReserveDetail.NewReserveDetail(rReserveData("ReserveID"), _
                                                            rReserveData("ProductLevelID"), _
                                                            rReserveData("ReserveDate"), _
                                                            rReserveData("ReserveTime"), _
                                                            rReserveData("TimeTableID"), _
                                                            rReserveData("TimeTableName"), _
                                                            rReserveData("ReserveMemberID"), _
                                                            rReserveData("ReserveFirstName"), _
                                                            rReserveData("ReserveLastName"), _
                                                            Trim(rReserveData("ReserveNote")), _
                                                            rReserveData("ReserveTelephone"), _
                                                            rReserveData("ReserveStatusID"), _
                                                            rReserveData("TableID"), _
                                                            rReserveData("TableName"), _
                                                            rReserveData("NoOfCustomer"), _
                                                            rReserveData("TransactionID"), _
                                                            rReserveData("ComputerID"), _
                                                            decTotalPreOrderPrice, _
                                                            decPreOrderDeposit)

        ' The filter is built by joining text, e.g. InsertStaffID 12 gives "StaffID = 12". When no
        ' staff row matches, the code, first name and last name are blank, but the staff ID itself
        ' is still stored.
        staffRow = dtStaff.Select("StaffID = " & rReserveData("InsertStaffID"))
        If staffRow.Length = 0 Then
            staffCode = ""
            staffFirst = ""
            staffLast = ""
        Else
            staffCode = staffRow(0).Item("StaffCode")
            staffFirst = staffRow(0).Item("StaffFirstName")
            staffLast = staffRow(0).Item("StaffLastName")
        End If
        Data_ReserveDetail.SetInputStaffDetail(reserveDetail, rReserveData("InsertDate"), rReserveData("InsertStaffID"), _
                                               staffCode, staffFirst, staffLast)

        staffRow = dtStaff.Select("StaffID = " & rReserveData("UpdateStaffID"))
        If staffRow.Length = 0 Then
            staffCode = ""
            staffFirst = ""
            staffLast = ""
        Else
            staffCode = staffRow(0).Item("StaffCode")
            staffFirst = staffRow(0).Item("StaffFirstName")
            staffLast = staffRow(0).Item("StaffLastName")
        End If
        Data_ReserveDetail.SetUpdateStaffDetail(reserveDetail, rReserveData("UpdateDate"), rReserveData("UpdateStaffID"), _
                                               staffCode, staffFirst, staffLast)

        ' Cancel details are set only when CancelStaffID is nonzero. For a reservation that was
        ' never cancelled, the object keeps whatever cancel values NewReserveDetail gave it.
        If rReserveData("CancelStaffID") <> 0 Then
            staffRow = dtStaff.Select("StaffID = " & rReserveData("CancelStaffID"))
            If staffRow.Length = 0 Then
                staffCode = ""
                staffFirst = ""
                staffLast = ""
            Else
                staffCode = staffRow(0).Item("StaffCode")
                staffFirst = staffRow(0).Item("StaffFirstName")
                staffLast = staffRow(0).Item("StaffLastName")
            End If
            Data_ReserveDetail.SetCancelStaffDetail(reserveDetail, rReserveData("CancelDate"), _
                                                    rReserveData("CancelStaffID"), staffCode, staffFirst, staffLast, _
                                                    rReserveData("CancelNote"))

        End If
        Return reserveDetail
    End Function

    ''' <summary>
    ''' Reloads one reservation by its ID and product level ID, building the staff table from the
    ''' fetched rows. It returns True even when the reservation is not found.
    ''' </summary>
    Friend Function RefershReserveDetail(ByVal clsVariable As ClassGlobalVariable, ByVal reserveID As Integer, ByVal reserveProductLevelID As Integer, _
                                         ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean
        Dim dtReserve, dtStaff As DataTable

        Try
            dtReserve = POSRestaurantReserveSQL.GetReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, reserveID, reserveProductLevelID)
            ' The staff query is run only when a row exists, and only the first row is used.
            If dtReserve.Rows.Count <> 0 Then
                dtStaff = POSRestaurantReserveSQL.GetStaffForReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtReserve)
                reserveData = InsertNewReserveDataForDataRow(clsVariable, dtReserve.Rows(0), dtStaff)
            Else
                ' A missing reservation comes back as a new object with both IDs set to -1. That
                ' is the same marker AddOrUpdateReserveDetail treats as "insert new", so saving it
                ' creates a fresh reservation.
                reserveData = New Data_ReserveDetail
                reserveData.ReserveID = -1
                reserveData.ReserveProductLevelID = -1
            End If
            resultText = ""
            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new reservation when reserveData.ReserveID is -1; otherwise it updates the
    ''' existing one. It then updates reserveData in place so the caller does not have to reload it.
    ''' </summary>
    Friend Function AddOrUpdateReserveDetail(ByVal clsVariable As ClassGlobalVariable, ByVal reserveDate As Date, ByVal timeTableID As Integer, _
                                             ByVal reserveTime As Date, ByVal reserveTableID As Integer, _
                                             ByVal reserveMemberID As Integer, ByVal reserveFirstName As String, ByVal reserveLastName As String, _
                                             ByVal reserveTelephoneNo As String, ByVal noCustomer As Integer, ByVal reserveNote As String, _
                                             ByRef reserveData As Data_ReserveDetail, _
                                             ByRef resultText As String) As Boolean
        Dim conn As MySql.Data.MySqlClient.MySqlTransaction
        Dim newReserveID, newReserveProductLevelID As Integer
        Dim strReserveDate As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(reserveDate)
        Dim strReserveTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(reserveTime)
        Dim tableName As Object
        Dim timeTableName As Object
        ' The server time is read once, before the transaction. The same instant is written to the
        ' database and used for the staff stamps on the object, so the two agree.
        Dim serverDateTime As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim currentDateTimeText As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(serverDateTime)

        ' The Serializable transaction covers both fetching the next reserve ID and the insert, so
        ' both run inside one transaction.
        conn = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            If reserveData.ReserveID = -1 Then
                newReserveID = POSRestaurantReserveSQL.GetNewReserveID(clsVariable.POSDBUtil, clsVariable.POSConn, conn, clsUtilData.POSShopID)
                ' A new reservation takes the current shop ID as its product level ID. The pair
                ' (ReserveID, ProductLevelID) is what later calls use to find it.
                newReserveProductLevelID = clsUtilData.POSShopID
                POSRestaurantReserveSQL.InsertNewReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, conn, newReserveID, newReserveProductLevelID, _
                                                               strReserveDate, timeTableID, strReserveTime, _
                                                               reserveFirstName, reserveLastName, reserveMemberID, reserveNote, noCustomer, _
                                                               reserveTableID, reserveTelephoneNo, currentDateTimeText, clsUtilData.POSStaffData.iStaffID)
            Else
                newReserveID = reserveData.ReserveID
                newReserveProductLevelID = reserveData.ReserveProductLevelID
                POSRestaurantReserveSQL.UpdateReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, conn, newReserveID, newReserveProductLevelID, _
                                               strReserveDate, timeTableID, strReserveTime, _
                                               reserveFirstName, reserveLastName, reserveMemberID, reserveNote, noCustomer, _
                                               reserveTableID, reserveTelephoneNo, currentDateTimeText, clsUtilData.POSStaffData.iStaffID)
            End If
            ' The commit happens before the names are looked up. On any failure the transaction is
            ' rolled back and reserveData is left as it was.
            conn.Commit()
        Catch ex As Exception
            conn.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        ' The table name and time round name are fetched after the commit, outside the
        ' transaction, only to fill in the returned object.
        tableName = GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, reserveTableID)
        timeTableName = POSRestaurantReserveSQL.GetReserveRoundTimeTableName(clsVariable.POSDBUtil, clsVariable.POSConn, timeTableID, clsUtilData.POSShopID)
        ' The object is rebuilt only for a new reservation, with status Reserved, zero transaction
        ' and computer IDs, and zero pre-order amounts. The current staff is recorded as its
        ' creator.
        If reserveData.ReserveID = -1 Then
            reserveData = Data_ReserveDetail.NewReserveDetail(newReserveID, newReserveProductLevelID, reserveDate, reserveTime, timeTableID, timeTableName, _
                                                              reserveMemberID, reserveFirstName, reserveLastName, reserveNote, _
                                                              reserveTelephoneNo, Data_ReserveDetail.ReserveDetailStatus.Reserved, _
                                                              reserveTableID, tableName, noCustomer, 0, 0, 0, 0)
            Data_ReserveDetail.SetInputStaffDetail(reserveData, serverDateTime, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                                   clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName)
        Else
            ' On update, only the edited fields are overwritten. Status, pre-order amounts and
            ' cancel details already on the object are kept.
            reserveData.ReserveDate = reserveDate
            reserveData.ReserveTime = reserveTime
            reserveData.ReserveFirstName = reserveFirstName
            reserveData.ReserveLastName = reserveLastName
            reserveData.ReserveMemberID = reserveMemberID
            reserveData.ReserveNote = reserveNote
            reserveData.ReserveTelephone = reserveTelephoneNo
            reserveData.NoOfCustomer = noCustomer
            reserveData.TableID = reserveTableID
            reserveData.TableName = tableName
            reserveData.ReserveTimeTableID = timeTableID
            reserveData.ReserveTimeTableName = timeTableName
        End If
        ' Both paths stamp the update staff with the server time read before the transaction.
        Data_ReserveDetail.SetUpdateStaffDetail(reserveData, serverDateTime, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                               clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Asks the user to confirm, then marks the reservation confirmed in the database and stamps
    ''' the current staff as its last updater on the object.
    ''' </summary>
    Friend Function ConfirmReserve(ByVal clsVariable As ClassGlobalVariable, ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean
        ' Declining returns False with an empty resultText. A caller can tell a declined dialog
        ' from a database error, which also returns False, by whether resultText is empty.
        If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog("คุณกำลังยืนยันการจองนี้ ซึ่งเมื่อยืนยันแล้วจะไม่สามารถกลับไปเปลี่ยนรายละเอียดการจองได้อีก", "") <> Windows.Forms.DialogResult.Yes Then
            resultText = ""
            Return False
        End If

        Dim serverDateTime As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        Try
            ' The confirm time is the database server's clock, not the local machine's.
            POSRestaurantReserveSQL.ConfirmReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, reserveData.ReserveID, reserveData.ReserveProductLevelID, _
                                                         pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(serverDateTime), clsUtilData.POSStaffData.iStaffID)
            ' The object is updated only after the database call succeeds; on an exception it is
            ' left unchanged.
            Data_ReserveDetail.SetUpdateStaffDetail(reserveData, serverDateTime, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                              clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName)
            resultText = ""
            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cancels a reservation after a confirmation dialog and a required reason entered through the
    ''' authorize dialog. It records the reason on both the database row and the object.
    ''' </summary>
    Friend Function CancelReserve(ByVal clsVariable As ClassGlobalVariable, ByRef reserveData As Data_ReserveDetail, ByRef resultText As String) As Boolean
        Dim result As Data_POSAuthorize
        Dim serverDate As Date

        ' Unlike ConfirmReserve, declining here returns True with an empty resultText, so the
        ' caller receives the same result as after a successful cancel.
        If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog("คุณกำลังยกเลิกการจองนี้ ซึ่งเมื่อยกเลิกแล้วจะไม่สามารถกลับไปเปลี่ยนรายละเอียดการจองได้อีก", "ยืนยันยกเลิกการจอง") <> Windows.Forms.DialogResult.Yes Then
            resultText = ""
            Return True
        End If

        ' The authorize dialog is checked with the cancel-reserve authorize code. An empty reason
        ' text stops the cancel, returning False with a message in resultText, and nothing is
        ' written.
        result = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.AuthorizeReason(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                    POSMySQL.POSControl.CDBUtil.CheckAuthorizeCode.POSFrontAuthorize_CancelReserve)
        If result.AllReasonText = "" Then
            resultText = "กรุณาใส่เหตุผลในการยกเลิกการจองก่อน"
            Return False
        End If

        serverDate = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' This database call is not wrapped in a Try, so its exceptions pass to the caller. In
        ' that case reserveData keeps its old status.
        POSRestaurantReserveSQL.CancelReserveDetail(clsVariable.POSDBUtil, clsVariable.POSConn, reserveData.ReserveID, reserveData.ReserveProductLevelID, _
                                                    result.AllReasonText, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(serverDate), _
                                                    clsUtilData.POSStaffData.iStaffID)
        ' The status is set to Cancel only on the in-memory object; the database side is handled
        ' by the call above.
        reserveData.ReserveStatus = Data_ReserveDetail.ReserveDetailStatus.Cancel

        ' The update stamp and the cancel stamp use the same server time and staff, and the cancel
        ' stamp also stores the reason text.
        Data_ReserveDetail.SetUpdateStaffDetail(reserveData, serverDate, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                              clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName)
        Data_ReserveDetail.SetCancelStaffDetail(reserveData, serverDate, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSStaffData.szStaffCode, _
                                              clsUtilData.POSStaffData.szStaffFirstName, clsUtilData.POSStaffData.szStaffLastName, result.AllReasonText)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Saves a reservation time round for the current shop: -1 as timeTableID inserts one under a
    ''' newly fetched ID, and any other value updates that ID. On success, timeTableData is replaced
    ''' with the saved values.
    ''' </summary>
    Friend Function AddOrUpdateReserveRoundTimeTable(ByVal clsVariable As ClassGlobalVariable, ByVal timeTableID As Integer, ByVal timeTableName As String, _
                                                     ByVal startTime As Date, ByVal endTime As Date, _
                                                     ByRef timeTableData As Data_ReserveTimeTableDetail, _
                                                     ByRef resultText As String) As Boolean
        Dim startTimeText As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(startTime)
        Dim endTimeText As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(endTime)

        ' The trimmed name is the one stored in the database and put on the returned object.
        timeTableName = Trim(timeTableName)

        Try
            If timeTableID = -1 Then
                timeTableID = POSRestaurantReserveSQL.GetNewReserveRoundTimeTableID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
                POSRestaurantReserveSQL.InsertNewReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, timeTableID, clsUtilData.POSShopID, timeTableName, startTimeText, endTimeText)
            Else
                POSRestaurantReserveSQL.UpdateReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, timeTableID, clsUtilData.POSShopID, timeTableName, startTimeText, endTimeText)
            End If
            ' This is only reached when the insert or update succeeded, so on failure
            ' timeTableData stays as the caller passed it. startTime and endTime are kept as full
            ' dates here, but are stored as date-time text.
            timeTableData = Data_ReserveTimeTableDetail.NewTimeTableDetail(timeTableID, clsUtilData.POSShopID, timeTableName, startTime, endTime)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Loads every time round of the current shop, in the order the query returns them.
    ''' </summary>
    Friend Function GetCurrentReserveRoundTimeTableList(ByVal clsVariable As ClassGlobalVariable) As List(Of Data_ReserveTimeTableDetail)
        Dim listResult As New List(Of Data_ReserveTimeTableDetail)
        Dim dtResult As DataTable

        dtResult = POSRestaurantReserveSQL.ListReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
        For iRow As Integer = 0 To dtResult.Rows.Count - 1
            ' Null name and time columns are replaced in the table itself with an empty string or
            ' DateTime.MinValue before each object is built.
            If IsDBNull(dtResult.Rows(iRow).Item("TimeTableName")) Then dtResult.Rows(iRow).Item("TimeTableName") = ""
            If IsDBNull(dtResult.Rows(iRow).Item("StartTime")) Then dtResult.Rows(iRow).Item("StartTime") = New Date
            If IsDBNull(dtResult.Rows(iRow).Item("EndTime")) Then dtResult.Rows(iRow).Item("EndTime") = New Date
            listResult.Add(Data_ReserveTimeTableDetail.NewTimeTableDetail(dtResult.Rows(iRow).Item("TimeTableID"), _
                                                                          dtResult.Rows(iRow).Item("ProductLevelID"), _
                                                                          dtResult.Rows(iRow).Item("TimeTableName"), _
                                                                          dtResult.Rows(iRow).Item("StartTime"), _
                                                                          dtResult.Rows(iRow).Item("EndTime")))
        Next
        Return listResult
    End Function

    ''' <summary>
    ''' Deletes the time rounds named by groupOfTimeTableID for the current shop. The text is passed
    ''' on as given, and any failure returns False with the exception text.
    ''' </summary>
    Friend Function DeleteReserveRoundTimeTable(ByVal clsVariable As ClassGlobalVariable, ByVal groupOfTimeTableID As String, _
                                                ByRef resultText As String) As Boolean
        Try
            POSRestaurantReserveSQL.DeleteReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, groupOfTimeTableID, clsUtilData.POSShopID)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function
End Module
