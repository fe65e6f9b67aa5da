Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
''' <summary>
''' Shared helpers that build MySQL statements by string concatenation and run them through the
''' given CDBUtil. Every method takes its connection from the caller, and only some of them also
''' take a transaction.
''' </summary>
Public Class POSRestaurantReserveSQL
    ''' <summary>
    ''' Lists ReserveType 1 reservations for a product level within an inclusive date range, joined
    ''' with the table name and the round name. A zoneID or timeTableID of -1, or an empty
    ''' reserveStatus, drops that filter. startDate and endDate are concatenated unquoted, so the
    ''' caller passes complete SQL date literals. The staff referenced by the returned rows comes
    ''' back through dtStaff.
    ''' </summary>
    Public Shared Function ListReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal startDate As String, ByVal endDate As String, ByVal reserveStatus As String, ByVal zoneID As Integer, ByVal timeTableID As Integer, ByVal strOrderBy As String, ByRef dtStaff As DataTable) As DataTable
        Dim strSQL As String, strStatusID As String, strTimeTableID As String, strZoneID As String
        If zoneID <> -1 Then
            strZoneID = " AND t.ZoneID = " & zoneID & " "
        Else
            strZoneID = ""
        End If
        If timeTableID <> -1 Then
            strTimeTableID = " AND rd.TimeTableID = " & timeTableID & " "
        Else
            strTimeTableID = " "
        End If
        If reserveStatus <> "" Then
            ' reserveStatus is a comma-separated list such as "3,10". ToIntegerList turns it into
            ' "3, 10" and throws if any item is not an integer.
            strStatusID = " AND rd.ReserveStatusID In (" & ToIntegerList(reserveStatus) & ") "
        Else
            strStatusID = " "
        End If
        ' The caller supplies only the column list, because "Order by" is added when the statement
        ' is assembled below.
        If strOrderBy = "" Then
            strOrderBy = " rd.ReserveDate, rd.ReserveTime, rd.ReserveFirstName, rd.ReserveLastName "
        End If
        ' The LEFT OUTER JOIN keeps reservations that have no ReserveLink row; their TransactionID
        ' and ComputerID come back as DBNull. The INNER JOINs drop reservations whose TableNo or
        ' round row is missing.
        strSQL = "Select rd.*, t.TableName, rr.TimeTableName, rl.TransactionID, rl.ComputerID From ReserveDetail rd INNER JOIN TableNo t ON rd.TableID = t.TableID " & _
                  " INNER JOIN ReserveRoundTimeTable rr ON rd.TimeTableID = rr.TimeTableID " & _
                  " LEFT OUTER JOIN ReserveLink rl ON rd.ReserveID = rl.ReserveID AND rd.ProductLevelID = rl.ProductLevelID " & _
                  "Where rd.ProductLevelID = " & productLevelID & " AND rd.ReserveDate >= " & startDate & " AND rd.ReserveDate <= " & endDate & " AND " & _
                  " rd.ReserveType = 1 " & strZoneID & strStatusID & strTimeTableID & "Order by " & strOrderBy
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        ' Must run after the list query, because the staff lookup reads the InsertStaffID,
        ' UpdateStaffID and CancelStaffID columns of these rows.
        dtStaff = GetStaffForReserveDetail(dbUtil, objCnn, dt)
        Return dt
    End Function

    ''' <summary>
    ''' Returns the same result shape as ListReserveDetail, but for one table on one date. Here
    ''' strOrderBy is also a bare column list; it receives the " Order By " prefix below, and an
    ''' empty value falls back to date, time and name order.
    ''' </summary>
    Public Shared Function ListReserveDetailByTableID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal reserveDate As String, ByVal reserveStatus As String, ByVal tableID As Integer, ByVal strOrderBy As String, ByRef dtStaff As DataTable) As DataTable
        Dim strSQL As String, strStatusID As String
        If reserveStatus <> "" Then
            strStatusID = " AND rd.ReserveStatusID In (" & ToIntegerList(reserveStatus) & ") "
        Else
            strStatusID = ""
        End If
        If strOrderBy = "" Then
            strOrderBy = " Order By  rd.ReserveDate, rd.ReserveTime, rd.ReserveFirstName, rd.ReserveLastName "
        Else
            strOrderBy = " Order By " & strOrderBy
        End If
        strSQL = "Select rd.*, t.TableName, rr.TimeTableName, rl.TransactionID, rl.ComputerID From ReserveDetail rd INNER JOIN TableNo t ON rd.TableID = t.TableID " & _
                  " INNER JOIN ReserveRoundTimeTable rr ON rd.TimeTableID = rr.TimeTableID " & _
                  " LEFT OUTER JOIN ReserveLink rl ON rd.ReserveID = rl.ReserveID AND rd.ProductLevelID = rl.ProductLevelID " & _
                  "Where rd.ProductLevelID = " & productLevelID & " AND rd.ReserveDate = " & reserveDate & " AND rd.TableID = " & tableID & " AND " & _
                  "  rd.ReserveType = 1 " & strStatusID & strOrderBy
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        dtStaff = GetStaffForReserveDetail(dbUtil, objCnn, dt)
        Return dt
    End Function

    ''' <summary>
    ''' Collects the insert, update and cancel staff IDs found in the rows into one comma list and
    ''' fetches those staff records in a single query, so the input table must contain all three
    ''' columns. preStaffID only skips an ID equal to the one added just before it. For example,
    ''' rows (5,5,0) then (7,5,0) yield "5, 7, 5"; repeats in an IN list do not change the result.
    ''' </summary>
    Public Shared Function GetStaffForReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtReserveDetail As DataTable) As DataTable
        Dim strSQL As String
        Dim strStaffID As String = ""
        Dim preStaffID As Integer = 0
        For i As Integer = 0 To dtReserveDetail.Rows.Count - 1
            ' A staff ID of 0 is treated as no staff and skipped.
            If dtReserveDetail.Rows(i)("InsertStaffID") <> 0 And preStaffID <> dtReserveDetail.Rows(i)("InsertStaffID") Then
                strStaffID = strStaffID & dtReserveDetail.Rows(i)("InsertStaffID") & ", "
                preStaffID = dtReserveDetail.Rows(i)("InsertStaffID")
            End If
            If dtReserveDetail.Rows(i)("UpdateStaffID") <> 0 And preStaffID <> dtReserveDetail.Rows(i)("UpdateStaffID") Then
                strStaffID = strStaffID & dtReserveDetail.Rows(i)("UpdateStaffID") & ", "
                preStaffID = dtReserveDetail.Rows(i)("UpdateStaffID")
            End If
            If dtReserveDetail.Rows(i)("CancelStaffID") <> 0 And preStaffID <> dtReserveDetail.Rows(i)("CancelStaffID") Then
                strStaffID = strStaffID & dtReserveDetail.Rows(i)("CancelStaffID") & ", "
                preStaffID = dtReserveDetail.Rows(i)("CancelStaffID")
            End If
        Next
        ' Mid drops the trailing ", ", so "5, 7, " becomes "5, 7". With no IDs, "-1" keeps the IN
        ' list from being empty, which MySQL would reject as a syntax error.
        If strStaffID <> "" Then
            strStaffID = Mid(strStaffID, 1, Len(strStaffID) - 2)
        Else
            strStaffID = "-1"
        End If
        strSQL = "Select StaffID, StaffCode, StaffFirstName, StaffLastName From Staffs Where StaffID IN (" & strStaffID & ") "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function GetReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer) As DataTable
        ' Fetches one reservation by the key pair ReserveID and ProductLevelID, with the same
        ' joined columns as the list queries. An empty table means there is no match, or that its
        ' table or round row is missing.
        Dim strSQL As String = "Select rd.*, t.TableName, rr.TimeTableName, rl.TransactionID, rl.ComputerID From ReserveDetail rd INNER JOIN TableNo t ON rd.TableID = t.TableID " & _
                  " INNER JOIN ReserveRoundTimeTable rr ON rd.TimeTableID = rr.TimeTableID " & _
                  " LEFT OUTER JOIN ReserveLink rl ON rd.ReserveID = rl.ReserveID AND rd.ProductLevelID = rl.ProductLevelID " & _
                  "Where rd.ReserveID = " & reserveID & " AND rd.ProductLevelID = " & productLevelID
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function GetReserveTimeStaffMember(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer) As DataTable
        ' Returns only the time, member and last updating staff of one reservation, identified by
        ' the same key pair.
        Dim strSQL As String = "Select ReserveTime, ReserveMemberID, UpdateStaffID From ReserveDetail Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID & " "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function GetReserveRoundTimeTableName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal timeTableID As Integer, ByVal shopID As Integer) As String
        ' shopID is matched against the ProductLevelID column of the rounds.
        Dim strSQL As String = "Select TimeTableName From ReserveRoundTimeTable Where TimeTableID = " & timeTableID & " AND ProductLevelID = " & shopID
        Dim dtTimeTable As DataTable
        dtTimeTable = dbUtil.List(strSQL, objCnn)
        ' Returns an empty string rather than failing when no round matches.
        If dtTimeTable.Rows.Count = 0 Then Return ""
        Return dtTimeTable.Rows(0)("TimeTableName")
    End Function

    ''' <summary>
    ''' The next ReserveID is one above the largest ID in either the live table or the history table
    ''' for the product level, so IDs already moved by MoveReserveDetailToHistory are not handed out
    ''' again. Examples: a history maximum of 40 and a live maximum of 38 gives 41; a live maximum
    ''' of 45 gives 46; both tables empty gives 1. Both reads go through objTrans, so the caller can
    ''' insert with the result in the same transaction.
    ''' </summary>
    Public Shared Function GetNewReserveID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productLevelID As Integer) As Integer
        Dim strSQL As String = "Select Max(ReserveID) as MaxReserveID From ReserveDetailHistory Where ProductLevelID = " & productLevelID
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        Dim newReserveID1, newReserveID2 As Integer
        If dt.Rows.Count = 0 Then
            newReserveID1 = 1
        Else
            ' Max over no matching rows returns one row holding DBNull rather than zero rows, so
            ' this branch is the one that handles a product level with no history.
            If Not IsDBNull(dt.Rows(0)("MaxReserveID")) Then
                newReserveID1 = dt.Rows(0)("MaxReserveID") + 1
            Else
                newReserveID1 = 1
            End If
        End If
        strSQL = "Select Max(ReserveID) as MaxReserveID From ReserveDetail Where ProductLevelID = " & productLevelID
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        If dt.Rows.Count = 0 Then
            Return newReserveID1
        Else
            If Not IsDBNull(dt.Rows(0)("MaxReserveID")) Then
                ' The live maximum wins only when it is at least the history-based candidate, so
                ' the larger of the two plus one is returned.
                If dt.Rows(0)("MaxReserveID") >= newReserveID1 Then
                    Return dt.Rows(0)("MaxReserveID") + 1
                Else
                    Return newReserveID1
                End If
            Else
                Return newReserveID1
            End If
        End If
    End Function

    ''' <summary>
    ''' Inserts a reservation with ReserveStatusID 3 and ReserveType 1, which are values the list
    ''' and availability queries filter on. The reference fields are set to 0, and
    ''' UpdateDate/UpdateStaffID start equal to the insert values. Text fields pass through
    ''' ReplaceSuitableStringForSQL and are quoted here. reserveDate, reserveTime and insertDateTime
    ''' are concatenated as given, so they must already be SQL literals. Returns whatever sqlExecute
    ''' returns.
    ''' </summary>
    Public Shared Function InsertNewReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                  ByVal reserveID As Integer, ByVal productLevelID As Integer, ByVal reserveDate As String, ByVal reserveTimeTableID As Integer, _
                                                  ByVal reserveTime As String, ByVal reserveFirstName As String, ByVal reserveLastName As String, ByVal memberID As Integer, _
                                                  ByVal reserveNote As String, ByVal noCustomer As Integer, ByVal tableID As Integer, ByVal reserveTelephone As String, _
                                                  ByVal insertDateTime As String, ByVal insertStaffID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Insert INTO ReserveDetail(ReserveID, ProductLevelID, ReserveDate, TimeTableID, ReserveTime,  ReserveFirstName, ReserveLastName, ReserveMemberID, " & _
                "ReserveStatusID, ReserveType, ReserveNote,  NoOfCustomer, ReferenceYear, ReferenceMonth ,ReferenceID, TableID, ReserveTelephone, " & _
                " InsertDate, InsertStaffID, UpdateDate, UpdateStaffID) VALUES(" & _
                reserveID & ", " & productLevelID & ", " & reserveDate & ", " & reserveTimeTableID & ", " & reserveTime & ", '" & _
                ReplaceSuitableStringForSQL(reserveFirstName) & "', '" & ReplaceSuitableStringForSQL(reserveLastName) & "', " & memberID & ", " & _
                CStr(3) & ", 1, '" & ReplaceSuitableStringForSQL(reserveNote) & "', " & noCustomer & ", 0, 0, 0, " & tableID & ", '" & _
                ReplaceSuitableStringForSQL(reserveTelephone) & "', " & insertDateTime & ", " & insertStaffID & ", " & insertDateTime & ", " & insertStaffID & " ) "
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Rewrites the editable fields of one reservation inside objTrans. ReserveStatusID,
    ''' ReserveType and the insert and cancel columns stay unchanged, so status changes go through
    ''' the dedicated methods below.
    ''' </summary>
    Public Shared Function UpdateReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal reserveID As Integer, ByVal productLevelID As Integer, ByVal reserveDate As String, ByVal reserveTimeTableID As Integer, _
                                               ByVal reserveTime As String, ByVal reserveFirstName As String, ByVal reserveLastName As String, ByVal memberID As Integer, _
                                               ByVal reserveNote As String, ByVal noCustomer As Integer, ByVal tableID As Integer, ByVal reserveTelephone As String, _
                                               ByVal updateDateTime As String, ByVal updateStaffID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update ReserveDetail Set ReserveDate = " & reserveDate & ", TimeTableID = " & reserveTimeTableID & ", ReserveTime = " & reserveTime & ", " & _
                "ReserveFirstName = '" & ReplaceSuitableStringForSQL(reserveFirstName) & "', " & _
                "ReserveLastName = '" & ReplaceSuitableStringForSQL(reserveLastName) & "', " & _
                "ReserveMemberID = " & memberID & ", " & _
                "ReserveNote = '" & ReplaceSuitableStringForSQL(reserveNote) & "', " & _
                "NoOfCustomer = " & noCustomer & ", " & _
                "TableID = " & tableID & ", " & _
                "ReserveTelephone = '" & ReplaceSuitableStringForSQL(reserveTelephone) & "', " & _
                "UpdateDate = " & updateDateTime & ", " & _
                "UpdateStaffID = " & updateStaffID & " " & _
                "Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Sets status 4 and records the cancel note, time and staff; this is where the CancelStaffID
    ''' read by GetStaffForReserveDetail gets filled. UpdateDate is not touched, and the statement
    ''' runs without a transaction.
    ''' </summary>
    Public Shared Function CancelReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer, _
                                                ByVal cancelNote As String, ByVal cancelDateTime As String, ByVal cancelStaffID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update ReserveDetail  Set ReserveStatusID = " & CStr(4) & ", " & _
                "CancelNote = '" & ReplaceSuitableStringForSQL(cancelNote) & "', " & _
                "CancelDate = " & cancelDateTime & ", " & _
                "CancelStaffID = " & cancelStaffID & " " & _
                "Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Sets status 10, which ListAvialableReserveDetailForThisTable and the auto-cancel pass treat
    ''' as valid alongside 3. A row at status 10 is never cancelled for lateness by that pass.
    ''' </summary>
    Public Shared Function ConfirmReserveDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer, _
                                               ByVal updateDateTime As String, ByVal updateStaffID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update ReserveDetail Set ReserveStatusID = " & CStr(10) & ", " & _
                "UpdateDate = " & updateDateTime & ", " & _
                "UpdateStaffID = " & updateStaffID & " " & _
                "Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Writes any status value and no other column; the auto-cancel pass uses it with 14.
    ''' </summary>
    Public Shared Function UpdateReserveStatus(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer, ByVal reserveStatus As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update ReserveDetail Set ReserveStatusID = " & reserveStatus & " " & _
                "Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Deletes any existing links for the reservation key pair before inserting, so calling this
    ''' again replaces the link instead of adding a second one. Only the insert's result is
    ''' returned.
    ''' </summary>
    Public Shared Function InsertNewReserveLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer, _
                                              ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Delete From ReserveLink Where ReserveID = " & reserveID & " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Insert INTO ReserveLink(ReserveID, ProductLevelID, TransactionID, ComputerID) VALUES(" & reserveID & ", " & productLevelID & ", " & transID & ", " & transComID & ")"
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function GetTransactionFromReserveLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal reserveID As Integer, ByVal productLevelID As Integer) As DataTable
        Dim strSQL As String
        ' Implicit inner join on both TransactionID and ComputerID. The result is empty when no
        ' link exists or when the linked transaction row is absent.
        strSQL = "Select ot.* From ReserveLink rl, OrderTransactionFront ot Where rl.ReserveID = " & reserveID & " AND rl.ProductLevelID = " & productLevelID & " AND " & _
                " rl.TransactionID = ot.TransactionID AND rl.ComputerID = ot.ComputerID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    '*******************************************************
    '***************Reserve Round Time Table****************
    '*******************************************************
    Public Shared Function GetNewReserveRoundTimeTableID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer) As Integer
        ' Returns Max + 1 over all rounds of the product level, including those marked Deleted, so
        ' soft-deleted IDs are not reused. An empty table gives 1 through the DBNull branch. These
        ' reads do not use a transaction.
        Dim strSQL As String = "Select Max(TimeTableID) as TimeTableID From ReserveRoundTimeTable Where ProductLevelID = " & productLevelID
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then
            Return 1
        Else
            If Not IsDBNull(dt.Rows(0)("TimeTableID")) Then
                Return dt.Rows(0)("TimeTableID") + 1
            Else
                Return 1
            End If
        End If
    End Function

    Public Shared Function InsertNewReserveRoundTimeTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal timeTableID As Integer, ByVal productLevelID As Integer, _
                                               ByVal timeTableName As String, ByVal startTime As String, ByVal endTime As String) As Integer
        Dim strSQL As String
        ' New rounds start with Deleted 0, so ListReserveRoundTimeTable shows them. startTime and
        ' endTime are concatenated as given and must be SQL literals.
        strSQL = "Insert INTO ReserveRoundTimeTable(TimeTableID, ProductLevelID, TimeTableName, StartTime, EndTime,  Deleted ) VALUES(" & timeTableID & ", " & productLevelID & ", '" & _
                 ReplaceSuitableStringForSQL(timeTableName) & "', " & startTime & ", " & endTime & ", " & "0)"
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function UpdateReserveRoundTimeTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal timeTableID As Integer, ByVal productLevelID As Integer, _
                                           ByVal timeTableName As String, ByVal startTime As String, ByVal endTime As String) As Integer
        Dim strSQL As String
        ' Changes only the name and times. The Deleted flag is untouched, so a deleted round stays
        ' hidden.
        strSQL = "Update ReserveRoundTimeTable  Set TimeTableName = '" & ReplaceSuitableStringForSQL(timeTableName) & "', " & _
                 "StartTime = " & startTime & ", " & _
                 "EndTime = " & endTime & " " & _
                 "Where TimeTableID = " & timeTableID & " AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Soft delete: rows stay in the table with Deleted = 1, so the round joins of the reservation
    ''' queries, which have no Deleted filter, still find them. strTimeTableID is a comma list such
    ''' as "2,5", validated by ToIntegerList.
    ''' </summary>
    Public Shared Function DeleteReserveRoundTimeTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal strTimeTableID As String, ByVal productLevelID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update ReserveRoundTimeTable  Set Deleted = 1 Where TimeTableID In (" & ToIntegerList(strTimeTableID) & ") AND ProductLevelID = " & productLevelID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Validates and normalises a comma-separated integer list for IN clauses. Each item is trimmed
    ''' and parsed with the invariant culture, so " 4,14 " becomes "4, 14". An empty input, a
    ''' trailing comma, an out-of-range number or any non-integer item makes Integer.Parse throw
    ''' before any SQL is built.
    ''' </summary>
    Private Shared Function ToIntegerList(ByVal values As String) As String
        Dim parts() As String = values.Split(","c)
        For i As Integer = 0 To parts.Length - 1
            parts(i) = Integer.Parse(parts(i).Trim(), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(", ", parts)
    End Function

    Public Shared Function ListReserveRoundTimeTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer) As DataTable
        Dim strSQL As String
        ' Only rounds with Deleted = 0 are returned.
        strSQL = "Select * From ReserveRoundTimeTable Where ProductLevelID = " & productLevelID & " AND Deleted = 0 "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    '*******************************************************
    '***************Reserve Table Zone and Table No*********
    '*******************************************************
    Public Shared Function ListTableZone(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer) As DataTable
        Dim strSQL As String
        ' TableZone is keyed by ShopID, which is matched here against productLevelID; deleted
        ' zones are excluded.
        strSQL = "Select * From TableZone Where ShopID = " & productLevelID & " AND Deleted = 0 "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Lists non-deleted tables with their zone name for the shop, ordered by name. A zoneID of -1
    ''' lists all of the shop's zones.
    ''' </summary>
    Public Shared Function ListTableNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal zoneID As Integer, ByVal productLevelID As Integer) As DataTable
        Dim strSQL As String, strZone As String
        If zoneID <> -1 Then
            ' The fragment ends in "AND " because it is placed directly before the t.Deleted
            ' condition.
            strZone = "t.ZoneID = " & zoneID & " AND "
        Else
            strZone = " "
        End If
        strSQL = "Select t.*, tz.ZoneName From TableNo t, TableZone tz Where " & strZone & " t.Deleted = 0 AND  tz.ZoneID = t.ZoneID AND tz.ShopID = " & productLevelID & " Order by t.TableName "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function SearchTableByName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal tableName As String) As DataTable
        Dim strSQL As String
        ' Prefix match: the name is followed by %, so "A" finds "A1" and "A12".
        strSQL = "Select t.*, tz.ZoneName From TableNo t, TableZone tz Where t.TableName Like '" & ReplaceSuitableStringForSQL(tableName) & "%' AND t.Deleted = 0 AND  tz.ZoneID = t.ZoneID AND tz.ShopID = " & productLevelID & " Order by t.TableName "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function SearchTableByTableID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal tableID As Integer) As DataTable
        Dim strSQL As String
        ' Returns no rows for a deleted table or for a table whose zone belongs to another shop.
        strSQL = "Select t.*, tz.ZoneName From TableNo t, TableZone tz Where t.TableID = " & tableID & " AND t.Deleted = 0 AND  tz.ZoneID = t.ZoneID AND tz.ShopID = " & productLevelID & " Order by t.TableName "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function ListAvialableReserveDetailForThisTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                  ByVal tableID As Integer, _
                                                                  ByVal productLevelID As Integer, _
                                                                  ByVal reserveDate As String) As DataTable
        Dim strSQL As String
        Dim strStatusID As String = CStr(3) & ", " & CStr(10)
        ' Only statuses 3 and 10 count, so rows cancelled with 4 or auto-cancelled with 14 are
        ' excluded. Results are ordered by time, then first name.
        strSQL = "Select * From ReserveDetail Where ProductLevelID = " & productLevelID & " AND ReserveDate = " & reserveDate & " AND " & _
                 " TableID = " & tableID & " AND ReserveType = 1 AND " & _
                 "ReserveStatusID IN (" & strStatusID & ") Order by ReserveTime, ReserveFirstName "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Moves every reservation dated before beforeReserveDate, together with its links, from the
    ''' live tables to the history tables inside objTrans. History rows with the same IDs are
    ''' deleted first, so the copy cannot collide with or duplicate them. Both tables are copied
    ''' before the live rows are deleted, links before details. The caller commits or rolls back.
    ''' </summary>
    Public Shared Function MoveReserveDetailToHistory(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productLevelID As Integer, ByVal beforeReserveDate As String) As Integer
        Dim strSQL As String
        strSQL = "Select ReserveID From ReserveDetail Where ReserveDate < " & beforeReserveDate & " AND ProductLevelID = " & productLevelID
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        Dim strReserveID As String = ""
        For i As Integer = 0 To dt.Rows.Count - 1
            strReserveID = strReserveID & dt.Rows(i)("ReserveID") & ", "
        Next
        'Delete all beforeReserveDate record if any
        If strReserveID <> "" Then
            ' Trims the trailing ", ". With no qualifying rows, the method returns before changing
            ' anything.
            strReserveID = Mid(strReserveID, 1, Len(strReserveID) - 2)
        Else
            Exit Function
        End If
        strSQL = "Delete From ReserveLinkHistory Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From ReserveDetailHistory Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        'Insert all beforeReserveDate record if any from table reservelink and ReserveDetail to history
        strSQL = "Insert INTO ReserveLinkHistory(ReserveID, ProductLevelID, TransactionID, ComputerID) Select ReserveID, ProductLevelID, TransactionID, ComputerID From ReserveLink Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        ' The column list is read from ReserveDetailHistory and used both as the insert target and
        ' as the select list, so ReserveDetail needs a column of the same name for each history
        ' column.
        Dim strColumnName As String = POSDBSQLFront.POSGenerateDBSQL.GenerateAllColumnSQL(dbUtil, objCnn, objTrans, "ReserveDetailHistory", New String() {}, False)
        strSQL = "Insert INTO ReserveDetailHistory(" & strColumnName & ") Select " & strColumnName & " From ReserveDetail Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ")"
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        'Delete all record if any from table reservelink and ReserveDetail
        strSQL = "Delete From ReserveLink Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        strSQL = "Delete From ReserveDetail Where ProductLevelID = " & productLevelID & " AND ReserveID IN (" & strReserveID & ") "
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Processes the reservations of reserveDate for a product level. Those with no time, and
    ''' status-3 ones that fail the time check, are set to status 14. Tables of the remaining
    ''' reservations in the current round are then marked Status 2. releaseReserveTime is a number
    ''' of minutes added to server time; for example, 15 at a server time of 18:00 gives a cutoff of
    ''' 18:15.
    ''' </summary>
    Public Shared Function SetReserveStatusInTableNoAndAutoCancelReserve(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal reserveDate As String, ByVal releaseReserveTime As Integer) As Integer
        Dim strSQL As String
        Dim strValid As String = CStr(3) & ", " & CStr(10)
        Dim strTableID As String = ""
        ' Uses the database server's clock rather than the local one, both to pick the round and
        ' to build the cutoff.
        Dim serverDateTime1 As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(dbUtil, objCnn)
        Dim serverDateTime2 As Date = serverDateTime1.AddMinutes(releaseReserveTime)
        strSQL = "Select ZoneID From TableZone Where ShopID = " & productLevelID & " AND Deleted = 0 "
        Dim dtZoneID As DataTable = dbUtil.List(strSQL, objCnn), strZone As String = ""
        For i As Integer = 0 To dtZoneID.Rows.Count - 1
            strZone = strZone & dtZoneID.Rows(i)("ZoneID") & ", "
        Next
        ' The zone list covers only the shop's non-deleted zones. "-1" when there are none keeps
        ' the IN list non-empty.
        If strZone = "" Then strZone = "-1" Else strZone = Mid(strZone, 1, Len(strZone) - 2)

        strSQL = "Select * From ReserveRoundTimeTable Where ProductLevelID = " & productLevelID & " AND Deleted = 0 Order by TimeTableID "
        Dim dtRoundTimeTable As DataTable = dbUtil.List(strSQL, objCnn)
        Dim reserveTimeTableID As Integer
        Dim startTime, endTime As Date
        ' Picks the first round, in TimeTableID order, for which IsTimeBetween holds for the
        ' server time. If none does, reserveTimeTableID stays 0, and only reservations with
        ' TimeTableID 0 would mark a table below.
        For i As Integer = 0 To dtRoundTimeTable.Rows.Count - 1
            startTime = dtRoundTimeTable.Rows(i)("StartTime")
            endTime = dtRoundTimeTable.Rows(i)("EndTime")
            If IsTimeBetween(serverDateTime1, startTime, endTime) Then
                reserveTimeTableID = dtRoundTimeTable.Rows(i)("TimeTableID")
                Exit For
            End If
        Next
        strSQL = "Select rd.ReserveID, rd.ProductLevelID, rd.ReserveTime, rd.ReserveStatusID, rd.TableID, rd.TimeTableID From ReserveDetail rd Where rd.ProductLevelID = " & productLevelID & " AND rd.ReserveStatusID IN (" & strValid & " ) AND ReserveDate = " & reserveDate & " AND ReserveType = 1 "
        ' From here on, dtRoundTimeTable holds reservation rows, not rounds.
        dtRoundTimeTable = dbUtil.List(strSQL, objCnn)
        Dim flag As Boolean
        strSQL = "Lock Table ReserveDetail WRITE, ReserveDetail rd WRITE, TableNo t WRITE, TableNo WRITE;"
        For i As Integer = 0 To dtRoundTimeTable.Rows.Count - 1
            flag = True
            ' A reservation with no time is set to 14 whatever its status.
            If IsDBNull(dtRoundTimeTable.Rows(i)("ReserveTime")) Then
                UpdateReserveStatus(dbUtil, objCnn, dtRoundTimeTable.Rows(i)("ReserveID"), dtRoundTimeTable.Rows(i)("ProductLevelID"), 14)
                flag = False
            End If
            If flag Then
                ' Only 3 and 10 can occur, because the query above restricts to them.
                Select Case dtRoundTimeTable.Rows(i)("ReserveStatusID")
                    Case 3
                        Dim reserveTime As Date = dtRoundTimeTable.Rows(i)("ReserveTime")
                        ' A status-3 reservation for which CompareOnlyTime against the cutoff is
                        ' negative is set to 14 and is not counted for table marking.
                        If CompareOnlyTime(reserveTime, serverDateTime2) < 0 Then
                            UpdateReserveStatus(dbUtil, objCnn, dtRoundTimeTable.Rows(i)("ReserveID"), dtRoundTimeTable.Rows(i)("ProductLevelID"), 14)
                            flag = False
                        Else
                            flag = True
                        End If
                    Case 10
                        flag = True
                End Select
            End If
            If flag Then
                ' Only surviving reservations in the current round mark their table. TableIDs may
                ' repeat, which the IN list tolerates.
                If dtRoundTimeTable.Rows(i)("TimeTableID") = reserveTimeTableID Then
                    strTableID = strTableID & dtRoundTimeTable.Rows(i)("TableID") & ", "
                End If
            End If
        Next

        ' Every Status 2 in the shop's zones is cleared first, so tables whose reservations were
        ' cancelled or belong to another round lose the mark. The next statement then sets 2 only
        ' on tables currently at 0, leaving other statuses untouched. Neither statement runs in a
        ' transaction.
        strSQL = "Update TableNo Set Status = 0 Where Status = 2 AND ZoneID IN (" & strZone & ") "
        dbUtil.sqlExecute(strSQL, objCnn)
        If strTableID <> "" Then
            strTableID = Mid(strTableID, 1, Len(strTableID) - 2)
            strSQL = "Update TableNo Set Status = 2 Where TableID IN (" & strTableID & ") AND Status = 0 "
            dbUtil.sqlExecute(strSQL, objCnn)
        End If
        strSQL = "UnLock Tables;"
    End Function

End Class
