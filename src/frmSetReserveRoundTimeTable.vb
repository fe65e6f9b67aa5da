' A form for maintaining reservation round time tables, each with a name and a start and end time.
' On load it fills the hour and minute combo boxes, then shows the stored rounds from
' ReserveTableModule in a list view. Add or Edit unlocks the entry fields and sets
' editTimeTableIndex: -1 means a new round, otherwise it is the list row being changed, shown in
' red. Update checks the fields, saves through AddOrUpdateReserveRoundTimeTable and writes the
' result back into that row. Delete sends the selected ids to the module first and removes the
' rows only after it succeeds.
Imports System.Drawing.Color

Imports FrontCenterObjectLib.Class_Function
Imports FrontUtil.clsUtilData
Imports pRoMiSeUtil

Imports POSTypeClass

''' <summary>
''' The list view is both the display and the form's working copy: hidden sub-item columns keep each
''' round's raw hour, minute and id, so editing and saving never re-query the module.
''' </summary>
Friend Class frmSetReserveRoundTimeTable

    'Const
    Private Const FORM_WIDTH As Integer = 624
    ''' <summary>
    ''' These are base pixel sizes; the constructor scales them to the current screen resolution
    ''' before applying them to the form.
    ''' </summary>
    Private Const FORM_HEIGHT As Integer = 464

    ''' <summary>
    ''' These are sub-item indexes. Index 0 is the item's own text, which
    ''' InsertUpdatePointSettingIntoListview leaves empty, so the name lands at 1. Their order must
    ''' match the order of the SubItems.Add calls there.
    ''' </summary>
    Private Const POSITION_TIMETABLENAME As Integer = 1
    Private Const POSITION_STARTTIME As Integer = 2
    Private Const POSITION_ENDTIME As Integer = 3
    ''' <summary>
    ''' Columns 4 to 8 hold raw numbers that xcmdEditTimeTable_Click reads back; -1 in an hour or
    ''' minute column marks a time that was not set.
    ''' </summary>
    Private Const POSITION_STARTHOUR As Integer = 4
    Private Const POSITION_STARTMINUTE As Integer = 5
    Private Const POSITION_ENDHOUR As Integer = 6
    Private Const POSITION_ENDMINUTE As Integer = 7
    Private Const POSITION_TIMETABLEID As Integer = 8

    Private Const RESERVEMINUTERANGE_INHOUR As Integer = 5      '5 minute for interval

    'Class
    Private clsVariable As ClassGlobalVariable

    'Tab
    Private editTimeTableIndex As Integer

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        InitializeComponent()

        ' This must be assigned before Load runs, because the load, save and delete calls to
        ' ReserveTableModule all receive it.
        clsVariable = clsGlobalVariable

        'Set Property Value in all Front Screen (Control Standard Font, Size)
        SetControlPropertyInForm()

        'Set new resolution window
        Dim eachFormBaseSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        ' The 624 by 464 base size is scaled here, and the adjustment calls below then resize the
        ' controls to match.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(eachFormBaseSize)

        'Adjust form in each resolution
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(grbDisplayReserveTimeTable)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(grbAddEditReserveTimeTable)

        'Adjust column in listview by screen resolution font
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(lvwDisplayTimeTable)
    End Sub

    Private Sub xcmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rejects a blank or whitespace-only name and equal start and end times. Both times are built
    ''' on today's date, so only time of day is compared, and an end earlier than the start, such as
    ''' 22:00 to 02:00, is accepted.
    ''' </summary>
    Private Function CheckValidTimeTable() As Boolean
        Dim GivenStartDateTime, GivenEndDateTime As DateTime
        If Trim(txtTimeTableName.Text) = "" Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่ชื่อรอบเวลาของการจองด้วย", "Invalid Data", MessageBoxIcon.Hand)
            txtTimeTableName.Select()
            Return False
        End If
        ' Hour combo index equals the hour, and minute combo index times 5 is the minute; for
        ' example, hour index 9 with minute index 6 gives 09:30.
        GivenStartDateTime = New DateTime(Now.Year, Now.Month, Now.Day, cboStartHour.SelectedIndex, cboStartMinute.SelectedIndex * 5, 0)
        GivenEndDateTime = New DateTime(Now.Year, Now.Month, Now.Day, cboEndHour.SelectedIndex, cboEndMinute.SelectedIndex * 5, 0)
        If GivenStartDateTime = GivenEndDateTime Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog("ไม่อนุญาตให้เวลาเริ่มต้นและเวลาสิ้นสุดเป็นเวลาเดียวกับ กรุณาใส่ค่าใหม่ด้วย", "Invalid Data", MessageBoxIcon.Hand)
            cboStartHour.Select()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' With selIndex -1 it appends a new row; otherwise it overwrites every column of the existing
    ''' row at selIndex in place.
    ''' </summary>
    Private Sub InsertUpdatePointSettingIntoListview(ByVal selIndex As Integer, ByVal timeTableName As String, ByVal startTime As String, ByVal endTime As String, _
                                                     ByVal startHour As Integer, ByVal startMinute As Integer, ByVal endHour As Integer, ByVal endMinute As Integer, _
                                                     ByVal timeTableID As Integer)
        If selIndex = -1 Then
            With lvwDisplayTimeTable
                ' The new item has no text, so the first added sub-item becomes index 1, matching
                ' POSITION_TIMETABLENAME.
                Dim newItem As New ListViewItem
                newItem.SubItems.Add(timeTableName)

                newItem.SubItems.Add(startTime)
                newItem.SubItems.Add(endTime)

                newItem.SubItems.Add(CStr(startHour))      '4
                newItem.SubItems.Add(CStr(startMinute))    '5
                newItem.SubItems.Add(CStr(endHour))        '6
                newItem.SubItems.Add(CStr(endMinute))       '7

                newItem.SubItems.Add(CStr(timeTableID))    '8

                .Items.Add(newItem)
            End With
        Else
            With lvwDisplayTimeTable
                .Items(selIndex).SubItems(POSITION_TIMETABLENAME).Text = timeTableName
                .Items(selIndex).SubItems(POSITION_STARTTIME).Text = startTime
                .Items(selIndex).SubItems(POSITION_ENDTIME).Text = endTime

                .Items(selIndex).SubItems(POSITION_STARTHOUR).Text = CStr(startHour)
                .Items(selIndex).SubItems(POSITION_STARTMINUTE).Text = CStr(startMinute)
                .Items(selIndex).SubItems(POSITION_ENDHOUR).Text = CStr(endHour)
                .Items(selIndex).SubItems(POSITION_ENDMINUTE).Text = CStr(endMinute)

                .Items(selIndex).SubItems(POSITION_TIMETABLEID).Text = CStr(timeTableID)
            End With
        End If
    End Sub

    Private Sub LoadCurrentReserveRoundTimeTable()
        Dim ReserveTimeTable As List(Of Data_ReserveTimeTableDetail) = ReserveTableModule.GetCurrentReserveRoundTimeTableList(clsVariable)
        Dim reserveRoundTimeTableDetail As Data_ReserveTimeTableDetail
        Dim i As Integer
        Dim startTimeString, endTimeString As String
        Dim startHour, startMinute, endHour, endMinute As Integer
        With lvwDisplayTimeTable
            .Items.Clear()

            For i = 0 To ReserveTimeTable.Count - 1
                reserveRoundTimeTableDetail = ReserveTimeTable.Item(i)
                ' A DateTime compared with Nothing is compared with its default value. An unset
                ' time therefore shows as empty text and stores -1 for the hour and minute, which
                ' Edit later replaces with the current time.
                If reserveRoundTimeTableDetail.StartTime <> Nothing Then
                    startTimeString = Format(reserveRoundTimeTableDetail.StartTime, StringFormat_Time)
                    startHour = reserveRoundTimeTableDetail.StartTime.Hour
                    ' Minutes are stored as read, not rounded. Edit divides by 5, so a stored
                    ' minute of 7 selects index 1, which is 05.
                    startMinute = reserveRoundTimeTableDetail.StartTime.Minute
                Else
                    startTimeString = ""
                    startHour = -1
                    startMinute = -1
                End If
                If reserveRoundTimeTableDetail.EndTime <> Nothing Then
                    endTimeString = Format(reserveRoundTimeTableDetail.EndTime, StringFormat_Time)
                    endHour = reserveRoundTimeTableDetail.EndTime.Hour
                    endMinute = reserveRoundTimeTableDetail.EndTime.Minute
                Else
                    endTimeString = ""
                    endHour = -1
                    endMinute = -1
                End If
                InsertUpdatePointSettingIntoListview(-1, reserveRoundTimeTableDetail.TimeTableName, startTimeString, endTimeString, _
                                                     startHour, startMinute, endHour, endMinute, _
                                                     reserveRoundTimeTableDetail.TimeTableID)
            Next
        End With
    End Sub

    Private Sub ClearTimeTableControl()
        txtTimeTableName.Text = ""
        ' Defaults to the current time rounded down to 5 minutes; at 14:37 the hour index is 14
        ' and the minute index is 7, which is 35. The combos must already be filled, or setting
        ' SelectedIndex throws ArgumentOutOfRangeException.
        cboStartHour.SelectedIndex = Now.Hour
        cboEndHour.SelectedIndex = Now.Hour
        cboStartMinute.SelectedIndex = Now.Minute \ 5
        cboEndMinute.SelectedIndex = Now.Minute \ 5
    End Sub

    ''' <summary>
    ''' Only the entry fields are locked; the buttons stay enabled. A save while locked meets the
    ''' blank name left by ClearTimeTableControl and fails validation.
    ''' </summary>
    Private Sub SetEnableTimeTableControl(ByVal enable As Boolean)
        txtTimeTableName.Enabled = enable
        cboStartHour.Enabled = enable
        cboEndHour.Enabled = enable
        cboStartMinute.Enabled = enable
        cboEndMinute.Enabled = enable
    End Sub

    Private Sub InitTimeTableControl()
        Dim i As Integer
        Dim text As String
        cboStartHour.Items.Clear()
        cboEndHour.Items.Clear()
        ' The list has 24 entries padded to two digits, so each entry's index equals its hour.
        For i = 0 To 23
            If i < 10 Then
                text = "0" & CStr(i)
            Else
                text = CStr(i)
            End If
            cboStartHour.Items.Add(text)
            cboEndHour.Items.Add(text)
        Next

        cboStartMinute.Items.Clear()
        cboEndMinute.Items.Clear()
        ' The list has 12 entries at 5-minute steps from 0 to 55. Only the first two are
        ' zero-padded strings, and the rest are added as integers displayed as 10 to 55.
        For i = 0 To 11
            If i <= 1 Then
                cboStartMinute.Items.Add("0" & CStr(i * 5))
                cboEndMinute.Items.Add("0" & CStr(i * 5))
            Else
                cboStartMinute.Items.Add(i * 5)
                cboEndMinute.Items.Add(i * 5)
            End If
        Next

        ' This must come after the combos are filled, because it selects indexes in them.
        ClearTimeTableControl()
    End Sub

    Private Sub frmSetReserveRoundTimeTable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combos are filled before the list is loaded, and the form starts out of edit mode
        ' with the fields locked until Add or Edit is clicked.
        InitTimeTableControl()

        'Load Current Table
        LoadCurrentReserveRoundTimeTable()

        editTimeTableIndex = -1
        SetEnableTimeTableControl(False)
    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub
    ''' <summary>
    ''' Captions and column headers are set here in code rather than in the designer.
    ''' </summary>
    Private Sub SetTextInControl()
        lblHeader.Text = "กำหนดเวลารอบการจอง"

        chdTimeTableName.Text = "ชื่อรอบ"
        chdStartTime.Text = "เวลาเริ่มต้น"
        chdEndTime.Text = "เวลาสิ้นสุด"

        lblTimeTableEndTime.Text = "ถึง"
        lblStartTime.Text = ":"
        lblEndTime.Text = ":"
        lblTimeTableTime.Text = "เวลารอบการจอง"
        lblTimeTableName.Text = "ชื่อรอบ"

        xcmdUpdateTimeTable.Text = "บันทึก"
        xcmdAddTimeTable.Text = "เพิ่ม"
        xcmdEditTimeTable.Text = "แก้ไข"
        xcmdDeleteTimeTable.Text = "ลบ"
        xcmdClose.Text = "ปิด"
        Me.Text = "กำหนดเวลารอบของการจอง"
    End Sub

    Private Sub xcmdUpdateTimeTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdUpdateTimeTable.Click
        Dim startHour, startMinute, endHour, endMinute As Integer
        Dim GivenStartDateTime, GivenEndDateTime As DateTime
        ' On a failed check, the dialog has already been shown and focus moved, so nothing else
        ' happens.
        If CheckValidTimeTable() = False Then Exit Sub
        startHour = cboStartHour.SelectedIndex
        startMinute = cboStartMinute.SelectedIndex * 5
        endHour = cboEndHour.SelectedIndex
        endMinute = cboEndMinute.SelectedIndex * 5

        GivenStartDateTime = New DateTime(Now.Year, Now.Month, Now.Day, startHour, startMinute, 0)
        GivenEndDateTime = New DateTime(Now.Year, Now.Month, Now.Day, endHour, endMinute, 0)

        Dim reserveRoundTimeTable As New Data_ReserveTimeTableDetail
        Dim ErrorMessage As String = ""
        Dim timeTableID As Integer

        ' An id of -1 asks the module to add a round; otherwise the id comes from the hidden
        ' column of the row being edited.
        If editTimeTableIndex = -1 Then
            timeTableID = -1
        Else
            timeTableID = CInt(lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_TIMETABLEID).Text)
        End If
        ' After this call the row is given reserveRoundTimeTable.TimeTableID rather than the id
        ' sent, so a new round gets whatever id the module reports. On failure the list and the
        ' edit state are left unchanged.
        If ReserveTableModule.AddOrUpdateReserveRoundTimeTable(clsVariable, timeTableID, txtTimeTableName.Text, GivenStartDateTime, GivenEndDateTime, reserveRoundTimeTable, ErrorMessage) Then
        Else
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrorMessage, "Error", MessageBoxIcon.Hand)
            Exit Sub
        End If

        Dim startTimeString As String
        ' Builds "HH:mm" by hand with zero padding; 9 and 5 give "09:05", and 14 and 30 give
        ' "14:30".
        If startHour < 10 Then
            startTimeString = "0"
        Else
            startTimeString = ""
        End If

        startTimeString = startTimeString & startHour & ":"
        If startMinute < 10 Then startTimeString = startTimeString & "0"
        startTimeString = startTimeString & startMinute

        Dim endTimeString As String
        If endHour < 10 Then
            endTimeString = "0"
        Else
            endTimeString = ""
        End If
        endTimeString = endTimeString & endHour & ":"
        If endMinute < 10 Then endTimeString = endTimeString & "0"
        endTimeString = endTimeString & endMinute

        InsertUpdatePointSettingIntoListview(editTimeTableIndex, txtTimeTableName.Text, startTimeString, endTimeString, _
                                             startHour, startMinute, endHour, endMinute, reserveRoundTimeTable.TimeTableID)
        ' After a successful edit, the red highlight is removed and the form leaves edit mode, so
        ' the next save adds a round.
        If editTimeTableIndex <> -1 Then
            lvwDisplayTimeTable.Items(editTimeTableIndex).ForeColor = Black
            editTimeTableIndex = -1
        End If

        ClearTimeTableControl()
        SetEnableTimeTableControl(False)
    End Sub

    ''' <summary>
    ''' Switches to add mode. Any row that was being edited loses its highlight, and its unsaved
    ''' changes in the fields are discarded.
    ''' </summary>
    Private Sub xcmdAddTimeTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdAddTimeTable.Click
        'Clear Textbox and prepare for add new point range
        ClearTimeTableControl()
        If editTimeTableIndex <> -1 Then
            lvwDisplayTimeTable.Items(editTimeTableIndex).ForeColor = Black
        End If
        editTimeTableIndex = -1
        SetEnableTimeTableControl(True)
        txtTimeTableName.Select()
    End Sub

    ''' <summary>
    ''' Also runs on a double-click in the list. Only the first selected row is edited, and any
    ''' earlier edit row is un-highlighted first so at most one row stays red.
    ''' </summary>
    Private Sub xcmdEditTimeTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdEditTimeTable.Click, lvwDisplayTimeTable.DoubleClick
        If lvwDisplayTimeTable.SelectedItems.Count = 0 Then Exit Sub
        If editTimeTableIndex <> -1 Then
            lvwDisplayTimeTable.Items(editTimeTableIndex).ForeColor = Black
        End If
        editTimeTableIndex = lvwDisplayTimeTable.SelectedItems(0).Index
        lvwDisplayTimeTable.Items(editTimeTableIndex).ForeColor = Red
        SetEnableTimeTableControl(True)
        txtTimeTableName.Text = lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_TIMETABLENAME).Text

        ' The -1 stored at load for an unset time falls back to the current hour.
        If lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_STARTHOUR).Text <> -1 Then
            cboStartHour.SelectedIndex = CInt(lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_STARTHOUR).Text)
        Else
            cboStartHour.SelectedIndex = Now.Hour
        End If
        If lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_STARTMINUTE).Text <> -1 Then
            ' Turns a stored minute back into a combo index; 35 divided by 5 gives index 7.
            cboStartMinute.SelectedIndex = CLng(lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_STARTMINUTE).Text) \ 5
        Else
            cboStartMinute.SelectedIndex = Now.Minute \ 5
        End If

        If lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_ENDHOUR).Text <> -1 Then
            cboEndHour.SelectedIndex = CInt(lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_ENDHOUR).Text)
        Else
            cboEndHour.SelectedIndex = Now.Hour
        End If
        If lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_ENDMINUTE).Text <> -1 Then
            cboEndMinute.SelectedIndex = CLng(lvwDisplayTimeTable.Items(editTimeTableIndex).SubItems(POSITION_ENDMINUTE).Text) \ 5
        Else
            cboEndMinute.SelectedIndex = Now.Minute \ 5
        End If
    End Sub

    ''' <summary>
    ''' Deletes every selected row after confirmation. The ids are joined with ", " so that, for
    ''' example, "3, 7, " becomes "3, 7" once the last two characters are cut.
    ''' </summary>
    Private Sub xcmdDeleteTimeTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdDeleteTimeTable.Click
        Dim index, ListviewIndex As Integer
        Dim TimeTableIDString, ErrorMessage As String

        If lvwDisplayTimeTable.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        If POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.ConfirmDialog("คุณต้องการลบรอบเวลาที่เลือกใช่หรือไม่", "ยืนยันการลบรอบเวลาการจอง") = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        TimeTableIDString = ""
        For index = 0 To lvwDisplayTimeTable.SelectedItems.Count - 1
            TimeTableIDString = TimeTableIDString & lvwDisplayTimeTable.SelectedItems(index).SubItems(POSITION_TIMETABLEID).Text & ", "
        Next
        TimeTableIDString = Mid(TimeTableIDString, 1, Len(TimeTableIDString) - 2)       ' Remove the trailing ", "

        ErrorMessage = ""
        ' The module delete runs before any row is removed, so a failure leaves the list as it
        ' was.
        If ReserveTableModule.DeleteReserveRoundTimeTable(clsVariable, TimeTableIDString, ErrorMessage) = False Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ErrorMessage, "Error", MessageBoxIcon.Hand)
            Exit Sub
        End If
        Dim editItem As ListViewItem = Nothing
        ' The edit row is held as an object rather than an index, because removals shift the
        ' indexes of the rows after it.
        If editTimeTableIndex <> -1 Then editItem = lvwDisplayTimeTable.Items(editTimeTableIndex)
        For ListviewIndex = 0 To lvwDisplayTimeTable.SelectedItems.Count - 1
            lvwDisplayTimeTable.SelectedItems(ListviewIndex).Remove()
        Next
        ' The row being edited may have moved or been removed.
        If editItem IsNot Nothing Then
            editTimeTableIndex = editItem.Index
            ' A ListViewItem no longer in a list reports index -1. This means the edit row itself
            ' was deleted, so the fields are cleared and locked.
            If editTimeTableIndex = -1 Then
                ClearTimeTableControl()
                SetEnableTimeTableControl(False)
            End If
        End If
    End Sub
End Class
