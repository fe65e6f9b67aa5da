' Dialog that creates a table reservation or edits an existing one, chosen by whether the
' reservation ID given to the constructor is -1. On load it fills the hour, minute and time-round
' combo boxes, then, when editing, copies the stored reservation into the controls. Member and
' walk-in modes share the name and phone boxes, and validation turns the typed member code and
' table name into the reserveMemberID and reserveTableID fields. Submit validates everything,
' passes the values and _reserveData to AddOrUpdateReserveDetail, and closes only on success;
' callers read ClickCancel and ReserveData after the dialog closes.
Imports POSTypeClass
Imports FrontUtil
Imports clsAdjustFormAndControl
Imports pRoMiSeUtil
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule
Imports POSMainManageTransaction.ReserveTableModule


Friend Class frmReserveDetail

    ' CONSTANT
    Private Const FORM_WIDTH As Integer = 808
    Private Const FORM_HEIGHT As Integer = 421

    ''' <summary>
    ''' Minute step of the minute combo: a combo index times this value gives the minute, and a
    ''' minute integer-divided by it gives the index back.
    ''' </summary>
    Private Const RESERVEMINUTERANGE_INHOUR As Integer = 5

    ' InputData
    Private clsVariable As ClassGlobalVariable

    ' Data Table
    Private dtReserveTimeTable As DataTable

    ' Other class
    Private _clickCancel As Boolean
    ''' <summary>
    ''' -1 means a new reservation; loading also resets it to -1 when the stored record is not
    ''' found.
    ''' </summary>
    Private _reserveID As Integer
    Private _reserveProductLevelID As Integer
    ''' <summary>
    ''' Filled by RefershReserveDetail when editing, or created fresh at submit for a new
    ''' reservation, then handed to AddOrUpdateReserveDetail and exposed through ReserveData.
    ''' </summary>
    Private _reserveData As Data_ReserveDetail

    ''' <summary>
    ''' -1 while no valid member is resolved; submit turns -1 into 0 before saving, and on load a
    ''' stored value above 0 selects member mode.
    ''' </summary>
    Private reserveMemberID As Integer
    ''' <summary>
    ''' Set by CheckValidTableName or by the table search dialog; -1 after a failed lookup.
    ''' </summary>
    Private reserveTableID As Integer

    ''' <summary>
    ''' Index of the time round that contains the server's current time, reused by
    ''' ClearAllReserveTextBox; it stays 0 when no round matches.
    ''' </summary>
    Private currentTimeTableIndex As Integer

    ''' <summary>Return value of clicking cancel button when user want to exit form</summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            ' True unless the last submit saved successfully, because the Load handler sets it and
            ' only a successful save clears it.
            Return _clickCancel
        End Get
    End Property

    ''' <summary>Return reserve data which has been saved</summary> 
    Public ReadOnly Property ReserveData() As Data_ReserveDetail
        Get
            Return _reserveData
        End Get
    End Property

    ''' <summary>
    ''' Callers pass -1 as reserveID for a new reservation; the product level ID goes along with it
    ''' when the record is reloaded.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, _
                   ByVal reserveID As Integer, _
                   ByVal reserveProductLevelID As Integer)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Kept for every database call the form makes through POSDBUtil and POSConn.
        clsVariable = clsGlobalVariable

        ' Adjust control location
        Call SetControlPropertyInForm()

        ' Adjust Form location and size by screen resolution
        Dim originalFormSize As New Size(frmReserveDetail.FORM_WIDTH, FORM_HEIGHT)
        ' The fixed design size is scaled to the current screen resolution.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(originalFormSize)

        ' Adjust Form Font by screen resolution
        AdjustForm.AdjustControlByScreenResolution(Me)

        ' Adjust grbReserveDetail location
        AdjustForm.AdjustControlByScreenResolution(Me.grbReserveDetail)

        ' Adjust pnlCustomerType location
        AdjustForm.AdjustControlByScreenResolution(Me.pnlCustomerType)

        _reserveID = reserveID
        _reserveProductLevelID = reserveProductLevelID
    End Sub

#Region " Setting Form "

    ''' <summary>Set property in form (in case that window form designer can not set)</summary>
    Private Sub SetControlPropertyInForm()
        ' Load Text in Control
        Call SetTextInControl()
    End Sub

    ''' <summary>Set Text in Control</summary>
    Private Sub SetTextInControl()
        Me.grbReserveDetail.Text = "รายละเอียดการจอง"
        Me.optMember.Text = "สมาชิก รหัสสมาชิก"
        Me.optNonMember.Text = "ลูกค้าทั่วไป"
        Me.xcmdSearchMember.Text = "สมาชิกเก่า"
        Me.xcmdNewMember.Text = "สมาชิกใหม่"
        Me.lblCustomerFirstName.Text = "ชื่อ"
        Me.lblCustomerLastName.Text = "นามสกุล"
        Me.lblReserveDate.Text = "วันที่จอง"
        Me.lblReserveTimeTable.Text = "รอบเวลาที่จอง"
        Me.lblReserveTime.Text = "เวลาที่จอง"
        Me.lblNothing1.Text = ":"
        Me.lblTableName.Text = "โต๊ะที่จอง"
        Me.lblNoCustomer.Text = "จำนวนลูกค้า"
        Me.lblReserveTelephone.Text = "เบอร์ติดต่อ"
        Me.lblReserveNote.Text = "หมายเหตุ"
        Me.lblInsertDate.Text = "วันที่ทำการจอง"
        Me.lblInsertStaff.Text = "ผู้ทำการจอง"
        Me.xcmdSearchTableName.Text = "..."
        Me.xcmdSubmitReserve.Text = "ตกลง"
        Me.xcmdCancel.Text = "ยกเลิก"
        Me.Text = "รายละเอียดของการจอง"
    End Sub

#End Region

#Region " Search Table ID "

    ''' <summary>
    ''' Cancel leaves _clickCancel True, so the caller knows nothing was saved.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' Resolves the typed table name to reserveTableID by searching the shop's tables, taking the
    ''' first matching row. On empty text or no match it shows a message, refocuses the box, sets
    ''' the ID to -1 and returns False.
    ''' </summary>
    Private Function CheckValidTableName() As Boolean
        If Me.txtTableName.Text = "" Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่โต๊ะที่ต้องการจองก่อน", "Invalid Data", MessageBoxIcon.Hand)
            Me.txtTableName.Select()

            Me.reserveTableID = -1

            Return False
        End If

        Dim dtTable As DataTable = POSTransactionSQL.SearchForTable(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(Me.txtTableName.Text), clsUtilData.POSShopID)
        If dtTable.Rows.Count = 0 Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("ไม่พบโต๊ะในฐานข้อมูล กรุณาใส่โต๊ะที่ต้องการจองใหม่", "Invalid Data", MessageBoxIcon.Hand)
            Me.txtTableName.Select()

            Me.reserveTableID = -1

            Return False
        Else
            ' Submit reruns this lookup from the text even after the search dialog set the ID, so
            ' the saved ID matches the visible name.
            Me.reserveTableID = dtTable.Rows(0).Item("TableID")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Resolves the member code to reserveMemberID, rejecting an empty code, an unknown code, an
    ''' inactive member or an expired one. Every rejection shows a message, refocuses the code box,
    ''' sets the ID to -1 and returns False.
    ''' </summary>
    Private Function CheckValidMemberCode() As Boolean
        If Me.txtMemberCode.Text = "" Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่รหัสสมาชิกก่อน", "Invalid Data", MessageBoxIcon.Hand)
            Me.txtMemberCode.Select()

            Me.reserveMemberID = -1

            Return False
        End If

        Dim dtMember As DataTable = POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(Me.txtMemberCode.Text))
        If dtMember.Rows.Count = 0 Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("ไม่พบสมาชิกที่ใช้รหัสนี้ในฐานข้อมูล กรุณาตรวจสอบรหัสใหม่อีกครั้ง", "ผิดพลาด", MessageBoxIcon.Hand)
            Me.txtMemberCode.Select()

            Me.reserveMemberID = -1

            Return False
        End If

        ' Check Active
        If dtMember.Rows(0).Item("Activated") = 0 Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("สถานะของสมาชิกผู้นี้ไม่อยู่ในสถานะแอ็คทีฟ กรุณาติดต่อเจ้าหน้าที่ด้วย", "ผิดพลาด", MessageBoxIcon.Hand)
            Me.txtMemberCode.Select()

            Me.reserveMemberID = -1

            Return False
        End If

        ' Check Expired date
        If Not IsDBNull(dtMember.Rows(0).Item("MemberExpiration")) Then
            ' Day difference from the POS date to the expiration date. It is negative only once
            ' the expiration day has passed: POS date the 10th and expiration the 9th gives -1 and
            ' is rejected, while expiration on the 10th gives 0 and passes. A null expiration
            ' skips this check.
            If DateDiff(DateInterval.Day, clsUtilData.POSCurrentDate, dtMember.Rows(0).Item("MemberExpiration")) < 0 Then
                Call POSFrontAuthorizeAndMessage.MessageDialog("สมาชิกคนนี้หมดอายุแล้ว กรุณาติดต่อเจ้าหน้าที่ก่อน", "ผิดพลาด", MessageBoxIcon.Hand)
                Me.txtMemberCode.Select()

                Me.reserveMemberID = -1

                Return False
            End If
        End If

        Me.reserveMemberID = dtMember.Rows(0).Item("MemberID")

        Return True
    End Function

    ''' <summary>Check valid reserve data, beside table detail</summary> 
    Private Function CheckValidReserveData() As Boolean
        ' Walk-in needs only a first name, while member mode needs a valid member code. Each
        ' failing check returns at once, so later checks don't run.
        If Me.optNonMember.Checked Then
            Me.reserveMemberID = -1
            If Trim(Me.txtCustomerFirstName.Text) = "" Then
                Call POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่ชื่อลูกค้าที่ทำการจองก่อน", "Invalid Data", MessageBoxIcon.Hand)
                Me.txtMemberCode.Select()

                Me.reserveMemberID = -1
                Me.txtCustomerFirstName.Select()

                Return False
            End If
        ElseIf Me.optMember.Checked Then
            If CheckValidMemberCode() = False Then
                Return False
            End If
        End If

        ' The table lookup runs on every submit, which refreshes reserveTableID from the table
        ' name box.
        If CheckValidTableName() = False Then
            Return False
        End If

        ' Check Date between GAP time
        Dim fromTime As DateTime
        Dim toTime As DateTime
        Dim reserveDate As New DateTime

        Dim reserveTime As DateTime

        reserveDate = Me.dtpReserveDate.Value
        ' Only the date part is compared, so a reservation for today passes.
        If reserveDate.Date < clsUtilData.POSCurrentDate Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("วันที่จองต้องมากกว่าวันที่ปัจจุบัน กรุณาเลือกวันที่จองใหม่", "Invalid Data", MessageBoxIcon.Hand)
            Me.dtpReserveDate.Select()
            Return False
        End If

        ' The combo's selected index is used as a row index into dtReserveTimeTable, which holds
        ' because the combo was filled from that table in the same order.
        fromTime = CDate(dtReserveTimeTable.Rows(Me.cboReserveTimeTable.SelectedIndex).Item("StartTime"))
        toTime = CDate(dtReserveTimeTable.Rows(Me.cboReserveTimeTable.SelectedIndex).Item("EndTime"))
        ' Hour and minute come from the combo text (for example "08" and "05" convert to 8 and 5).
        ' Today's date is used because only the time of day is matched against the round.
        reserveTime = New DateTime(Now.Year, Now.Month, Now.Day, Me.cboReserveHour.Text, Me.cboReserveMinute.Text, 0)

        If pRoMiSeUtil.pRoMiSeUtil.IsTimeBetween(reserveTime, fromTime, toTime) = False Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("เวลาจองที่เลือกไม่อยู่ในรอบเวลาที่เลือก กรุณาเลือกเวลาที่จองใหม่", "Invalid Data", MessageBoxIcon.Hand)
            Me.cboReserveHour.Select()
            Return False
        End If

        ' Check No Customer
        If Trim(Me.txtNoCustomer.Text) = "" Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่จำนวนลูกค้าที่จองก่อน", "Invalid Data", MessageBoxIcon.Hand)
            Me.txtNoCustomer.Select()
            Return False
        ElseIf IsNumeric(Me.txtNoCustomer.Text) = False Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("จำนวนลูกค้าต้องเป็นตัวเลขเท่านั้น กรุณาเลือกจำนวนลูกค้าที่จองใหม่", "Invalid Data", MessageBoxIcon.Hand)
            Me.txtNoCustomer.Select()
            Return False
        End If

        Return True
    End Function

    Private Sub xcmdSubmitReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmitReserve.Click
        If CheckValidReserveData() = False Then
            Exit Sub
        End If

        ' Walk-in customers and unresolved members are stored as member ID 0.
        If Me.reserveMemberID = -1 Then
            Me.reserveMemberID = 0
        End If

        ' Full reservation timestamp, combining the picker's date with the chosen hour and minute.
        Dim reserveDateTime As DateTime = New DateTime(Me.dtpReserveDate.Value.Year, Me.dtpReserveDate.Value.Month, Me.dtpReserveDate.Value.Day, Me.cboReserveHour.Text, Me.cboReserveMinute.Text, 0)
        Dim noOfCustomer As Integer = CInt(Me.txtNoCustomer.Text)

        ' For a new reservation a fresh record with -1 IDs is passed to AddOrUpdateReserveDetail.
        If _reserveID = -1 Then
            _reserveData = New Data_ReserveDetail
            _reserveData.ReserveID = -1
            _reserveData.ReserveProductLevelID = -1
        End If

        Dim errMessage As String = ""
        If AddOrUpdateReserveDetail(clsVariable, _
                                    Me.dtpReserveDate.Value, _
                                    dtReserveTimeTable.Rows(Me.cboReserveTimeTable.SelectedIndex).Item("TimeTableID"), _
                                    reserveDateTime, _
                                    Me.reserveTableID, _
                                    Me.reserveMemberID, _
                                    Trim(Me.txtCustomerFirstName.Text), _
                                    Trim(Me.txtCustomerLastName.Text), _
                                    Trim(Me.txtReserveTelephone.Text), _
                                    noOfCustomer, _
                                    Trim(Me.txtReserveNote.Text), _
                                    _reserveData, _
                                    errMessage) = False Then
            ' On failure the dialog stays open with its input, so the user can correct it and
            ' submit again.
            Call POSFrontAuthorizeAndMessage.MessageDialog("มีข้อผิดพลาดเกิดขึ้น" & vbLf & errMessage, "ไม่สามารถทำการเปลี่ยนแปลงการจองได้", MessageBoxIcon.Stop)
        Else
            ' This is the only path that clears _clickCancel.
            _clickCancel = False

            Me.Close()
        End If
    End Sub

#End Region

#Region " Load Form "

    ''' <summary>
    ''' The combos must be filled before a stored reservation is loaded, because loading sets their
    ''' SelectedIndex.
    ''' </summary>
    Private Sub frmReserveDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set clickCancel = true
        _clickCancel = True

        ' Load No Hour and Minute into combobox
        Call LoadReserveHourMinuteIntoCombobox()

        ' Load time table into combobox
        Call LoadReserveTimeTableIntoCombobox()

        ' Make member and walk-in radio button to default
        Me.optNonMember.Checked = True

        ' clear reserve member ID
        Me.reserveMemberID = -1

        ' if reserve ID is not -1 then load data, otherwise set reserve date to current date
        If _reserveID <> -1 Then
            Call LoadReserveDetailIntoControlAndReserveData()
        Else
            Me.dtpReserveDate.Value = clsUtilData.POSCurrentDate
        End If
    End Sub

    ''' <summary>
    ''' Hour items are "00" to "09", then 10 to 23, so the hour index equals the hour. Minute items
    ''' are "00" and "05", then 10 to 55, and index i stands for i*5 minutes.
    ''' </summary>
    Private Sub LoadReserveHourMinuteIntoCombobox()
        ' Load No Hour 0-23 into combobox
        Me.cboReserveHour.Items.Clear()
        For i As Integer = 0 To 23
            If i < 10 Then
                Me.cboReserveHour.Items.Add("0" & i)
            Else
                Me.cboReserveHour.Items.Add(i)
            End If
        Next

        ' Load No Minute 0 - 55 by step = 5 into combobox
        Me.cboReserveMinute.Items.Clear()
        For i As Integer = 0 To 11
            If i <= 1 Then
                ' Start increase from 0 to 5
                ' and highest number is 55
                Me.cboReserveMinute.Items.Add("0" & CStr(i * RESERVEMINUTERANGE_INHOUR))
            Else
                Me.cboReserveMinute.Items.Add(i * RESERVEMINUTERANGE_INHOUR)
            End If
        Next

        ' Set default selected hour and minute
        Me.cboReserveHour.SelectedIndex = Now.Hour
        ' The default minute rounds down to the step: at 14:37 the hour index is 14 and the minute
        ' index is 7, which shows "35".
        Me.cboReserveMinute.SelectedIndex = Now.Minute \ RESERVEMINUTERANGE_INHOUR
    End Sub

    Private Sub LoadReserveTimeTableIntoCombobox()
        Me.cboReserveTimeTable.Items.Clear()
        ' Rounds are listed for the current shop, and each row's position becomes its combo index.
        Me.dtReserveTimeTable = POSRestaurantReserveSQL.ListReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)

        ' The current round is found from the server's clock, not the local one.
        Dim currentDateTime As DateTime = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim timeToName As DateTime
        Dim timeFromName As DateTime
        Dim tableTimeTableName As String
        For i As Integer = 0 To dtReserveTimeTable.Rows.Count - 1

            If Not IsDBNull(dtReserveTimeTable.Rows(i).Item("TimeTableName")) Then
                tableTimeTableName = dtReserveTimeTable.Rows(i).Item("TimeTableName")
            Else
                tableTimeTableName = ""
            End If
            Me.cboReserveTimeTable.Items.Add(tableTimeTableName)

            timeFromName = CDate(dtReserveTimeTable.Rows(i).Item("StartTime"))
            timeToName = CDate(dtReserveTimeTable.Rows(i).Item("EndTime"))
            ' The loop does not stop at a match, so when rounds overlap the last matching one is
            ' selected.
            If pRoMiSeUtil.pRoMiSeUtil.IsTimeBetween(currentDateTime, timeFromName, timeToName) Then
                Me.currentTimeTableIndex = i
            End If
        Next

        ' Guard needed because an empty combo can't take SelectedIndex 0.
        If Me.cboReserveTimeTable.Items.Count > 0 Then
            Me.cboReserveTimeTable.SelectedIndex = Me.currentTimeTableIndex
        End If
    End Sub

    Private Sub LoadReserveDetailIntoControlAndReserveData()
        ' Load Reserve data into txtbox
        Dim errMessage As String = ""
        ' RefershReserveDetail fills _reserveData and reports problems through errMessage. A
        ' non-empty message disables submit and leaves the controls at their defaults.
        Call RefershReserveDetail(clsVariable, _reserveID, _reserveProductLevelID, _reserveData, errMessage)
        If errMessage <> "" Then
            Call POSFrontAuthorizeAndMessage.MessageDialog("มีข้อผิดพลาดเกิดขึ้น" & vbLf & errMessage, "Error", MessageBoxIcon.Stop)
            Me.xcmdSubmitReserve.Enabled = False
            Exit Sub
        End If

        ' A ReserveID of -1 from the refresh means the record wasn't found, and the form switches
        ' to new-reservation mode.
        If _reserveData.ReserveID <> -1 Then
            If _reserveData.ReserveMemberID > 0 Then
                ' The radio buttons are set before the text boxes are filled, because their
                ' CheckedChanged handlers clear the name and phone boxes.
                Me.optMember.Checked = True
                Me.optNonMember.Checked = False

                ' The member code is looked up from the stored member ID for display. If the
                ' member is not found the box stays empty, but reserveMemberID still keeps the
                ' stored ID.
                Dim dtMember As DataTable = POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _reserveData.ReserveMemberID)
                If dtMember.Rows.Count <> 0 Then
                    Me.txtMemberCode.Text = dtMember.Rows(0).Item("MemberCode")
                Else
                    Me.txtMemberCode.Text = ""
                End If

                Me.reserveMemberID = _reserveData.ReserveMemberID
            Else
                Me.optMember.Checked = False
                Me.optNonMember.Checked = True

                Me.txtMemberCode.Text = ""
            End If
            Me.txtCustomerFirstName.Text = _reserveData.ReserveFirstName
            Me.txtCustomerLastName.Text = _reserveData.ReserveLastName
            Me.txtReserveTelephone.Text = _reserveData.ReserveTelephone
            Me.txtReserveNote.Text = _reserveData.ReserveNote
            Me.dtpReserveDate.Value = _reserveData.ReserveDate

            ' Selects the round whose TimeTableID matches; if none matches, the round chosen at
            ' load stays selected.
            For i As Integer = 0 To Me.dtReserveTimeTable.Rows.Count - 1
                If Me.dtReserveTimeTable.Rows(i).Item("TimeTableID") = _reserveData.ReserveTimeTableID Then
                    Me.cboReserveTimeTable.SelectedIndex = i
                    Exit For
                End If
            Next

            ' Nothing here is the default DateTime, so an unset stored time falls back to 00:00.
            If _reserveData.ReserveTime <> Nothing Then
                Me.cboReserveHour.SelectedIndex = _reserveData.ReserveTime.Hour
                ' Minutes that are not on the step are rounded down, so 12:47 shows as 12:45.
                Me.cboReserveMinute.SelectedIndex = _reserveData.ReserveTime.Minute \ RESERVEMINUTERANGE_INHOUR
            Else
                Me.cboReserveHour.SelectedIndex = 0
                Me.cboReserveMinute.SelectedIndex = 0
            End If

            Me.txtNoCustomer.Text = _reserveData.NoOfCustomer
            Me.txtTableName.Text = _reserveData.TableName
            Me.txtInsertStaff.Text = _reserveData.InsertStaffFirstName & "  " & _reserveData.InsertStaffLastName
            If _reserveData.InsertDateTime <> Nothing Then
                Me.txtInsertDate.Text = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(_reserveData.InsertDateTime, clsUtilData.StringFormat_PrintReceiptDateTime, clsUtilData.CurrentCultureString)
            Else
                Me.txtInsertDate.Text = ""
            End If

            ' Any other status value leaves the submit button as it was.
            Select Case _reserveData.ReserveStatus
                Case 3
                    ' Valid Reserved
                    Me.xcmdSubmitReserve.Enabled = True
                Case 4, 10, 14
                    ' Status that can not be changed
                    Me.xcmdSubmitReserve.Enabled = False
            End Select
        Else
            ' Resetting _reserveID makes submit build a new record.
            _reserveID = -1
            ' Clear whole all TEXTBOX
            Call ClearAllReserveTextBox()
        End If
    End Sub

    ''' <summary>
    ''' Resets the controls to the same defaults a new reservation gets at load.
    ''' </summary>
    Private Sub ClearAllReserveTextBox()
        Me.txtCustomerFirstName.Text = ""
        Me.txtCustomerLastName.Text = ""
        Me.txtMemberCode.Text = ""
        Me.txtReserveTelephone.Text = ""
        Me.dtpReserveDate.Value = clsUtilData.POSCurrentDate
        Me.cboReserveTimeTable.SelectedIndex = Me.currentTimeTableIndex
        Me.cboReserveHour.SelectedIndex = Now.Hour
        Me.cboReserveMinute.SelectedIndex = Now.Minute \ RESERVEMINUTERANGE_INHOUR
        Me.txtNoCustomer.Text = ""
        Me.txtTableName.Text = ""
        Me.txtReserveNote.Text = ""
        Me.txtInsertStaff.Text = ""
        Me.txtInsertDate.Text = ""
    End Sub

#End Region

#Region " Search Member "

    ''' <summary> Handles the CheckedChanged event of the optMember control. </summary>
    Private Sub optMember_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMember.CheckedChanged
        ' Set Customer firstname and lastname READONLY to TRUE
        Me.txtCustomerFirstName.ReadOnly = True
        ' The handler does not look at Checked, so it also runs when optMember is unchecked. In
        ' member mode the names come only from the member lookup, which is why the name boxes are
        ' read-only.
        Me.txtCustomerLastName.ReadOnly = True

        ' The phone is cleared so a walk-in's number doesn't carry over to the member.
        Me.txtReserveTelephone.Text = ""

        ' Enable control
        Me.txtMemberCode.Enabled = True
        Me.xcmdSearchMember.Enabled = True
        Me.xcmdNewMember.Enabled = True

        Me.txtMemberCode.Select()
    End Sub

    ''' <summary>Handles the CheckedChanged event of the optNonMember control</summary>
    Private Sub optNonMember_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNonMember.CheckedChanged
        ' Like the member handler, this runs on both check and uncheck. It clears the names and
        ' phone so member details don't stay on a walk-in reservation.
        Me.txtCustomerFirstName.ReadOnly = False
        Me.txtCustomerLastName.ReadOnly = False

        Me.txtCustomerFirstName.Text = ""
        Me.txtCustomerLastName.Text = ""
        Me.txtReserveTelephone.Text = ""

        Me.txtCustomerFirstName.Select()

        ' Disable control
        Me.txtMemberCode.Enabled = False
        Me.xcmdSearchMember.Enabled = False
        Me.xcmdNewMember.Enabled = False
    End Sub

    ''' <summary>
    ''' Enter validates the code and, on success, fills the names and phone from the member record.
    ''' </summary>
    Private Sub txtMemberCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMemberCode.KeyPress
        ' If key enter press then check valid member
        If e.KeyChar = ChrW(Keys.Enter) Then
            If CheckValidMemberCode() Then
                ' Add member information to textbox
                Call LoadMemberDetailIntoTextBox(Me.reserveMemberID)
            End If
        End If
    End Sub

    Private Sub xcmdSearchMember_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSearchMember.Click
    End Sub

    Private Sub xcmdNewMember_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdNewMember.Click
    End Sub

    ''' <summary>
    ''' Fills the boxes from the member's full detail in the current POS language. An unknown ID
    ''' returns early and leaves every box and reserveMemberID unchanged.
    ''' </summary>
    Private Sub LoadMemberDetailIntoTextBox(ByVal memberID As Integer)
        Dim dtMember As DataTable = POSMemberStaff.GetMemberFullDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID, POSLanguageFunction.POSLangID)

        If dtMember.Rows.Count = 0 Then
            Exit Sub
        End If

        Me.txtMemberCode.Text = dtMember.Rows(0).Item("MemberCode")
        Me.txtCustomerFirstName.Text = dtMember.Rows(0).Item("MemberFirstName")
        Me.txtCustomerLastName.Text = dtMember.Rows(0).Item("MemberLastName")
        If Not IsDBNull(dtMember.Rows(0).Item("MemberTelephone")) Then
            Me.txtReserveTelephone.Text = dtMember.Rows(0).Item("MemberTelephone")
        Else
            Me.txtReserveTelephone.Text = ""
        End If

        Me.reserveMemberID = memberID
    End Sub

#End Region

#Region " No. Customer "

    ''' <summary>
    ''' Only digits and Backspace are let through, while Enter moves focus to the table name box.
    ''' </summary>
    Private Sub txtNoCustomer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNoCustomer.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                ' If enter pressed, then show next textbox
                Me.txtTableName.Select()

            Case "0"c To "9"c, ChrW(Keys.Back)
                ' Pass

            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' An empty or non-positive count becomes 1. Otherwise one is added and the result is formatted
    ''' with the amount format, so "3" becomes 4.
    ''' </summary>
    Private Sub xcmdIncreaseNoOfCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdIncreaseNoOfCustomer.Click
        If Trim(Me.txtNoCustomer.Text) = "" Then
            Me.txtNoCustomer.Text = 1
        ElseIf CDbl(Me.txtNoCustomer.Text) <= 0 Then
            Me.txtNoCustomer.Text = 1
        Else
            Me.txtNoCustomer.Text = Format(CDbl(Me.txtNoCustomer.Text) + 1, clsUtilData.StringFormat_Amount)
        End If
    End Sub

    ''' <summary>
    ''' The count never goes below 1: empty text or any value up to 1 becomes 1, while "3" becomes 2
    ''' with the amount format.
    ''' </summary>
    Private Sub xcmdDecreaseNoOfCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdDecreaseNoOfCustomer.Click
        If Trim(Me.txtNoCustomer.Text) = "" Then
            Me.txtNoCustomer.Text = 1
        ElseIf CDbl(Me.txtNoCustomer.Text) <= 1 Then
            Me.txtNoCustomer.Text = 1
        Else
            Me.txtNoCustomer.Text = Format(CDbl(Me.txtNoCustomer.Text) - 1, clsUtilData.StringFormat_Amount)
        End If
    End Sub

#End Region

#Region " Search Table "

    ''' <summary>
    ''' Enter checks the typed table name right away, so an unknown table is reported before submit.
    ''' </summary>
    Private Sub txtTableName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTableName.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                ' If enter pressed, then check valid table name
                CheckValidTableName()
        End Select
    End Sub

    Private Sub xcmdSearchTableName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSearchTableName.Click
        ' Search Table
        Dim searchTableForm As New frmSearchTable(Me.clsVariable)
        searchTableForm.ShowDialog()
        If searchTableForm.SelectTableID <> -1 Then
            Me.reserveTableID = searchTableForm.SelectTableID
            Me.txtTableName.Text = searchTableForm.SelectTableName
        End If
        ' Disposed explicitly, because a form shown with ShowDialog is not disposed when it
        ' closes.
        searchTableForm.Dispose()
    End Sub

#End Region

End Class
