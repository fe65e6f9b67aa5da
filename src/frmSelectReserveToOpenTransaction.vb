''' <summary>
''' Lets the user choose how to open a reserved table: from one of its reservations for the current
''' POS date, as a normal transaction, or not at all. On load it asks the database for the table's
''' reservations, skips rows without a time, gives rows past the release cut-off a new status, and
''' lists the rest. Choosing a row reads its IDs from hidden columns, fetches time, staff and member
''' from the database, and stores them in fields exposed by read-only properties. The caller passes
''' a table ID, shows the form, then reads OpenTransactionResult, using the reserve properties only
''' when it is OpenFromReserve.
''' </summary>
Friend Class frmSelectReserveToOpenTransaction

    ''' <summary>
    ''' Base size at design resolution, scaled in the constructor by the screen-resolution helper.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 768
    Private Const FORM_HEIGHT As Integer = 496

    ''' <summary>
    ''' Sub-item indexes into each list row; they must match the order InsertDataIntoReserveListView
    ''' adds sub-items, since index 0 is the item's own empty text.
    ''' </summary>
    Private Const POSITION_RESERVETIME As Integer = 1
    Private Const POSITION_RESERVENAME As Integer = 2
    Private Const POSITION_RESERVETELEPHONE As Integer = 3
    Private Const POSITION_NOCUSTOMER As Integer = 4
    Private Const POSITION_RESERVENOTE As Integer = 5
    Private Const POSITION_RESERVEID As Integer = 6
    Private Const POSITION_RESERVEPRODUCTLEVELID As Integer = 7

    Private clsVariable As ClassGlobalVariable
#Region "Properties"
    ''' <summary>
    ''' If the form is closed without a button, the field keeps its default of 0, which is
    ''' CancelOpen.
    ''' </summary>
    Public ReadOnly Property OpenTransactionResult() As OpenTransactionType
        Get
            Return _openTransType
        End Get
    End Property
    ''' <summary>
    ''' This and the following reserve properties hold meaningful values only after a reservation
    ''' was chosen, that is when OpenTransactionResult is OpenFromReserve.
    ''' </summary>
    ReadOnly Property ReserveID() As Integer
        Get
            Return _reserveID
        End Get
    End Property
    ReadOnly Property ReserveProductLevelID() As Integer
        Get
            Return _reserveProductLevelID
        End Get
    End Property
    ReadOnly Property ReserveName() As String
        Get
            Return _reserveName
        End Get
    End Property
    ReadOnly Property ReserveMemberID() As Integer
        Get
            Return _reserveMemberID
        End Get
    End Property

    ReadOnly Property ReserveNoOfCustomer() As Integer
        Get
            Return _reserveNoOfCustomer
        End Get
    End Property
    ReadOnly Property ReserveStaffID() As Integer
        Get
            Return _reserveStaffID
        End Get
    End Property
    ReadOnly Property ReserveTime() As DateTime
        Get
            Return _reserveTime
        End Get
    End Property
#End Region
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal tableID As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.clsVariable = clsGlobalVariable
        SetControlPropertyInForm()

        ' Scales the form first, then its controls, both group boxes' children and the list view's
        ' column widths.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.grbOpenNormalTransaction)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.grbOpenReserveTransaction)
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(Me.lvwDisplayReserveList)

        ' Stored after layout because it is first read in the Load handler, which runs only when
        ' the form is shown.
        Me._tableID = tableID
    End Sub

#Region "Private enum"
    Enum OpenTransactionType
        CancelOpen = 0
        OpenFromReserve
        OpenNormal
    End Enum

#End Region


#Region "Private variable"
    Private _tableID As Integer
    Private _tableName As String

    Private _reserveID As Integer
    Private _reserveProductLevelID As Integer
    Private _reserveName As String
    Private _reserveMemberID As Integer
    Private _reserveStaffID As Integer
    Private _reserveTime As DateTime
    Private _reserveNoOfCustomer As Integer
    Private _openTransType As frmSelectReserveToOpenTransaction.OpenTransactionType
#End Region




    Private Sub xcmdOpenNormalTransaction_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdOpenNormalTransaction.Click
        _openTransType = frmSelectReserveToOpenTransaction.OpenTransactionType.OpenNormal
        Me.Close()
    End Sub

    Private Sub xcmdCancel_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _openTransType = frmSelectReserveToOpenTransaction.OpenTransactionType.CancelOpen
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list is filled on Load rather than in the constructor, so the query runs only when the
    ''' form is displayed.
    ''' </summary>
    Private Sub frmSelectReserveToOpenTransaction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadCurrentReserveDetailForThisTable()
    End Sub

    ''' <summary>
    ''' Shared by the button and a double-click on a row; with no row selected nothing happens and
    ''' the form stays open.
    ''' </summary>
    Private Sub xcmdOpenReserveTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOpenReserveTransaction.Click, lvwDisplayReserveList.DoubleClick
        If lvwDisplayReserveList.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' IDs come from the hidden columns, parsed back with CInt from the text written by
        ' InsertDataIntoReserveListView.
        _reserveID = CInt(lvwDisplayReserveList.SelectedItems(0).SubItems(POSITION_RESERVEID).Text)
        _reserveProductLevelID = CInt(lvwDisplayReserveList.SelectedItems(0).SubItems(POSITION_RESERVEPRODUCTLEVELID).Text)

        _reserveProductLevelID = CInt(lvwDisplayReserveList.SelectedItems(0).SubItems(POSITION_RESERVEPRODUCTLEVELID).Text)
        _reserveName = lvwDisplayReserveList.SelectedItems(0).SubItems(POSITION_RESERVENAME).Text
        _reserveNoOfCustomer = CInt(lvwDisplayReserveList.SelectedItems(0).SubItems(POSITION_NOCUSTOMER).Text)

        ' The reserve ID plus product level ID identify the booking; time, staff and member are
        ' read fresh from the database instead of from the list.
        Dim dt As DataTable = POSRestaurantReserveSQL.GetReserveTimeStaffMember(clsVariable.POSDBUtil, clsVariable.POSConn, _reserveID, _reserveProductLevelID)

        ' With no matching row the handler returns before setting the result, so the form stays
        ' open and no reserve data is reported.
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If
        If IsDBNull(dt.Rows(0).Item("ReserveTime")) = False Then
            _reserveTime = CDate(dt.Rows(0).Item("ReserveTime"))
        Else
            ' A missing reserve time falls back to the local clock, not the server time used when
            ' building the list.
            _reserveTime = Now
        End If
        _reserveStaffID = CInt(dt.Rows(0).Item("UpdateStaffID"))
        _reserveMemberID = CInt(dt.Rows(0).Item("ReserveMemberID"))
        _openTransType = frmSelectReserveToOpenTransaction.OpenTransactionType.OpenFromReserve
        Me.Close()

    End Sub

    ''' <summary>
    ''' Currently only sets captions; called from the constructor before resizing.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        SetTextInControl()

    End Sub

    Private Sub SetTextInControl()
        Me.lblHeader.Text = "กรุณาเลือกวิธีการเปิดโต๊ะสำหรับโต๊ะจอง"

        Me.grbOpenReserveTransaction.Text = "เปิดโต๊ะจากรายชื่อคนจอง"
        Me.grbOpenNormalTransaction.Text = "เปิดโต๊ะแบบลูกค้าปกติ"

        Me.xcmdOpenReserveTransaction.Text = "เปิดโต๊ะจากการจอง"
        Me.xcmdOpenNormalTransaction.Text = "เปิดโต๊ะแบบลูกค้าปกติ"
        Me.xcmdCancel.Text = "ยกเลิก"

        ' The first column shows each item's own text, which InsertDataIntoReserveListView leaves
        ' empty, so its header is blank too.
        Me.chdReserveNo.Text = ""
        Me.chdReserveTime.Text = "เวลา"
        Me.chdReserveName.Text = "ชื่อ-สกุล"
        Me.chdReserveTelephone.Text = "เบอร์ติดต่อ"
        Me.chdNoCustomer.Text = "# ลูกค้า"
        Me.chdReserveNote.Text = "หมายเหตุ"

        Me.Text = "เลือกวิธีการเปิดโต๊ะที่จอง"

    End Sub

#Region "Load Reserve List"
    Private Sub LoadCurrentReserveDetailForThisTable()

        Dim reserveDateTime As DateTime
        Dim dateTimeString As String
        Dim reserveFullName As String

        ' Server time is used so every terminal judges lateness against the same clock.
        Dim reserveServerCurrentDateTime As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' Bypass  reserve on next day
        ' Modify on 2010-07-05
        If FrontUtil.clsUtilData.POSShopProperty("ReleaseReserveTime") <> 0 Then
            reserveServerCurrentDateTime = reserveServerCurrentDateTime.AddMinutes(CDbl(FrontUtil.clsUtilData.POSShopProperty("ReleaseReserveTime")))
        End If

        ' Reservations are filtered by table, shop and the POS business date, formatted for MySQL.
        Dim dt As DataTable = POSRestaurantReserveSQL.ListAvialableReserveDetailForThisTable(clsVariable.POSDBUtil, clsVariable.POSConn, _tableID, FrontUtil.clsUtilData.POSShopID, pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(FrontUtil.clsUtilData.POSCurrentDate))
        Dim continueInsertAsReserveAvailable As Boolean

        ' Cleared first so reloading never duplicates rows.
        lvwDisplayReserveList.Items.Clear()
        For i As Integer = 0 To dt.Rows.Count - 1
            continueInsertAsReserveAvailable = True
            ' Rows without a reserve time are skipped entirely, with no status change.
            If IsDBNull(dt.Rows(i).Item("ReserveTime")) = False Then
                reserveDateTime = CDate(dt.Rows(i).Item("ReserveTime"))
            Else
                continueInsertAsReserveAvailable = False
            End If
            If continueInsertAsReserveAvailable Then
                '2009-10-14
                Dim reserveStatusID As Object = dt.Rows(i).Item("ReserveStatusID")
                ' Status 10 is listed whatever its time; other statuses go through the time check
                ' below.
                If reserveStatusID = 10 Then
                    continueInsertAsReserveAvailable = True
                Else
                    ' Only the time of day is compared against the shifted reference; when the
                    ' result is negative the booking is written to status 14 in the database and
                    ' left out of the list, so this load has a side effect.
                    If (pRoMiSeUtil.pRoMiSeUtil.CompareOnlyTime(reserveDateTime, reserveServerCurrentDateTime) < 0) Then
                        POSRestaurantReserveSQL.UpdateReserveStatus(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                     CInt(dt.Rows(i).Item("ReserveID")), CInt(dt.Rows(i).Item("ProductLevelID")), _
                                                                     14)
                        continueInsertAsReserveAvailable = False
                    Else
                        continueInsertAsReserveAvailable = True
                    End If
                End If
                ' 2009-12-01

            End If


            If continueInsertAsReserveAvailable Then
                dateTimeString = Format(reserveDateTime, FrontUtil.clsUtilData.StringFormat_Time)
                ' First and last names are joined with two spaces for display.
                reserveFullName = dt.Rows(i).Item("ReserveFirstName") & "  " & dt.Rows(i).Item("ReserveLastName")
                InsertDataIntoReserveListView(dateTimeString, reserveFullName, CStr(dt.Rows(i).Item("ReserveTelephone")), CInt(dt.Rows(i).Item("NoOfCustomer")), _
                                              CStr(dt.Rows(i).Item("ReserveNote")), CInt(dt.Rows(i).Item("ReserveID")), CInt(dt.Rows(i).Item("ProductLevelID")), CInt(dt.Rows(i).Item("ReserveMemberID")))

            End If
        Next i


    End Sub

    ''' <summary>
    ''' Builds one list row; the parameter order here fixes the column positions the POSITION_
    ''' constants rely on, and the member ID lands at index 8, which has no constant.
    ''' </summary>
    Private Sub InsertDataIntoReserveListView(ByVal itemReserveTime As String, ByVal itemReserveName As String, _
                                              ByVal reserveTelephone As String, ByVal noOfCustomer As Integer, _
                                              ByVal reserveNote As String, ByVal itemReserveID As Integer, _
                                              ByVal itemProductLevelID As Integer, ByVal itemMemberID As Integer)
        ' The item is created without text, so index 0 stays empty and the first added sub-item
        ' becomes index 1.
        Dim newListViewItem As ListViewItem
        newListViewItem = New ListViewItem
        newListViewItem.SubItems.Add(itemReserveTime)
        ' 1
        newListViewItem.SubItems.Add(itemReserveName)
        ' 2
        newListViewItem.SubItems.Add(reserveTelephone)
        ' 3
        newListViewItem.SubItems.Add(Format(noOfCustomer, FrontUtil.clsUtilData.StringFormat_Amount))
        ' 4
        newListViewItem.SubItems.Add(reserveNote)
        ' 5
        newListViewItem.SubItems.Add(CStr(itemReserveID))
        ' 6
        newListViewItem.SubItems.Add(CStr(itemProductLevelID))
        ' 7
        newListViewItem.SubItems.Add(CStr(itemMemberID))
        ' 8
        lvwDisplayReserveList.Items.Add(newListViewItem)

    End Sub


#End Region

End Class
