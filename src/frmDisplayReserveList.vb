' Shows restaurant table reservations in one of two modes: a date-range search with zone, round,
' status and sort filters, or the reservations of a single table on one sale date. The constructor
' picks the mode, and Load builds the filter comboboxes together with arrays that map each
' combobox index to the value sent to the search. Each search replaces reserveDetailList and
' rebuilds the visible list in the same order, so list index and row index always match. The
' action buttons rely on that match: they open dialogs or call ReserveTableModule and
' ManageTableModule, update the selected row in place, and set flags the caller reads through the
' read-only properties after the form closes.
Imports POSTypeClass
Imports POSAuthorizeAndMessageModule
Imports FrontUtil
Imports pRoMiSeUtil
Imports clsAdjustFormAndControl.AdjustForm
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSTransactionSQL
Imports POSDBSQLFront.POSRestaurantReserveSQL

Friend Class frmDisplayReserveList
    Inherits System.Windows.Forms.Form

#Region "Member Variable"
    ''' <summary>
    ''' Passed to OpenNewTransactionFromReserveTable during check-in and read back by the caller
    ''' through TransactionID and ComputerID.
    ''' </summary>
    Private _transactionID As Integer
    Private _computerID As Integer
    ''' <summary>
    ''' Load sets both flags to False. _bolOpenTransaction becomes True only after a successful
    ''' check-in. _bolUpdateReserveDetail is set by the add and edit handlers and by successful
    ''' confirm, cancel and check-in.
    ''' </summary>
    Private _bolOpenTransaction, _bolUpdateReserveDetail As Boolean
    ''' <summary>
    ''' Set to -1 when the table constructor cannot find the table, which stops Load from running
    ''' the automatic table search; otherwise it holds the TableID of the last table found by name.
    ''' </summary>
    Private _tableID As Integer
    ''' <summary>
    ''' Used only in table mode, as the day whose reservations are listed; the date pickers are not
    ''' used in that mode.
    ''' </summary>
    Private _saleDate As Date
    ''' <summary>
    ''' Chosen by the constructor. It decides which group box and list are visible, and which list
    ''' every action handler reads its selection from.
    ''' </summary>
    Private _searchType As SearchReserveType
    ''' <summary>
    ''' Design-time size; AdjustSizeByScreenResolution scales it in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 982
    Private Const FORM_HEIGHT As Integer = 720

    ''' <summary>
    ''' Subitem indexes for the by-date list. Subitem 0 is the item's own empty text, so the first
    ''' added subitem (date) lands at index 1 and the note at 7.
    ''' </summary>
    Private Const POSITION_RESERVEDATE As Integer = 1
    Private Const POSITION_RESERVETIME As Integer = 2
    Private Const POSITION_RESERVENAME As Integer = 3
    Private Const POSITION_RESERVETABLE As Integer = 4
    Private Const POSITION_RESERVETELEPHONE As Integer = 5
    Private Const POSITION_NOCUSTOMER As Integer = 6
    Private Const POSITION_RESERVENOTE As Integer = 7
    ''' <summary>
    ''' The by-table list drops the date and table columns, so time moves to index 1 and note to
    ''' index 5.
    ''' </summary>
    Private Const POSITION_BYTABLE_RESERVETIME As Integer = 1
    Private Const POSITION_BYTABLE_RESERVENAME As Integer = 2
    Private Const POSITION_BYTABLE_RESERVETELEPHONE As Integer = 3
    Private Const POSITION_BYTABLE_NOCUSTOMER As Integer = 4
    Private Const POSITION_BYTABLE_RESERVENOTE As Integer = 5
    ''' <summary>
    ''' Indexes into the list views' image list, picked from a reservation's status code when a row
    ''' is written.
    ''' </summary>
    Private Const IMAGEINDEX_RESERVE As Integer = 0
    Private Const IMAGEINDEX_CONFIRMRESERVE As Integer = 1
    Private Const IMAGEINDEX_CANCELRESERVE As Integer = 2
    Private Const IMAGEINDEX_OPENBILL As Integer = 3
    Private Const IMAGEINDEX_AUTOCANCELRESERVE As Integer = 4

    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Holds the reservations in the same order as the rows of the visible list view. Handlers use
    ''' a selected row's Index to fetch its entry, so rows must only be appended or updated in
    ''' place.
    ''' </summary>
    Private reserveDetailList As List(Of Data_ReserveDetail)
    ''' <summary>
    ''' Each array runs parallel to a combobox's items. For zone and round, index 0 holds -1 for the
    ''' leading "all" entry.
    ''' </summary>
    Private rZoneID() As Integer
    Private rTimeTableID() As Integer
    ''' <summary>
    ''' Filled in a fixed order that must match the captions added to the status and sort
    ''' comboboxes.
    ''' </summary>
    Private rStatusType() As Data_ReserveDetail.ReserveViewStatus
    Private rOrderByType() As Data_ReserveDetail.ReserveViewOrderBy

#End Region

#Region "Property"

    ''' <summary>
    ''' Only meaningful after OpenTransactionWhenViewByTableID is True.
    ''' </summary>
    Public ReadOnly Property TransactionID() As Integer
        Get
            Return (_transactionID)
        End Get
    End Property
    Public ReadOnly Property ComputerID() As Integer
        Get
            ComputerID = _computerID
        End Get
    End Property
    Public ReadOnly Property TableID() As Integer
        Get
            TableID = _tableID
        End Get
    End Property
    ''' <summary>
    ''' True only after a successful check-in. In table mode the form closes right after, so the
    ''' caller can open the new transaction.
    ''' </summary>
    Public ReadOnly Property OpenTransactionWhenViewByTableID() As Boolean
        Get
            OpenTransactionWhenViewByTableID = _bolOpenTransaction
        End Get
    End Property
    ''' <summary>
    ''' Lets the caller know whether it should refresh its own reservation display after this form
    ''' closes.
    ''' </summary>
    Public ReadOnly Property UpdateReserveDetail() As Boolean
        Get
            UpdateReserveDetail = _bolUpdateReserveDetail
        End Get
    End Property

#End Region

#Region "New & Load Form"

    ''' <summary>
    ''' Chains to the base constructor so controls, scaling and default mode are set up first, then
    ''' switches to table mode. The table is looked up by ID. If it is not found, _tableID becomes
    ''' -1 and Load skips the automatic search. Otherwise its name goes into txtTableName, which the
    ''' table search button resolves back to an ID by name.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal selTableID As Integer, ByVal saleDate As Date)

        Me.New(clsGlobalVariable)
        _tableID = selTableID
        _saleDate = saleDate
        _searchType = SearchReserveType.ByTableName

        Dim tbl As DataTable = SearchTableByTableID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, _tableID)
        If (tbl.Rows.Count = 0) Then
            _tableID = -1
        Else
            ' The name in this box, not _tableID, is what xcmdViewReserveByTable_Click searches
            ' with.
            txtTableName.Text = tbl.Rows(0)("TableName")
        End If

    End Sub

    ''' <summary>
    ''' Base constructor used directly for date mode. The table constructor also runs it before
    ''' overriding the mode.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobalVariable

        ' Captions are set before resizing so the adjusted controls already carry their final
        ' text.
        SetControlPropertyInForm()

        Dim sz As Size
        sz = New Size(FORM_WIDTH, FORM_HEIGHT)
        ' The form and both group boxes are scaled separately because the group boxes' child
        ' controls are adjusted per container. List columns are scaled for both lists regardless
        ' of mode.
        Me.Size = AdjustSizeByScreenResolution(sz)
        AdjustControlByScreenResolution(Me)
        AdjustControlByScreenResolution(grbSearchReserve)
        AdjustControlByScreenResolution(grbSearchReserveByTable)
        AdjustColumnInListviewByScreenResolution(lvwDisplayReserveList)
        AdjustColumnInListviewByScreenResolution(lvwDisplayReserveListByTable)

        ' The table constructor overwrites this after the chained call returns.
        _searchType = SearchReserveType.ByDate

    End Sub

#End Region

#Region "Function & Sub Control Form"

    Private Sub SetControlPropertyInForm()

        SetTextInControl()

    End Sub

    ''' <summary>
    ''' Assigns fixed captions to labels, column headers, buttons and the title; nothing is read
    ''' from resources or settings.
    ''' </summary>
    Private Sub SetTextInControl()

        lblReserveDate.Text = "วันที่"
        lblReserveDateTo.Text = "ถึงวันที่"
        lblTableZone.Text = "โชน"
        lblReserveStatus.Text = "สถานะ"
        lblReservestatusByTableName.Text = "สถานะ"
        lblTableName.Text = "โต๊ะ"
        lblReserveTimeTable.Text = "รอบการขาย"
        lblReserveOrderBy.Text = "เรียงลำดับ"
        lblReserveOrderByByTableName.Text = "เรียงลำดับ"
        chdReserveDate.Text = "วันที่จอง"
        chdReserveTime.Text = "เวลา"
        chdReserveName.Text = "ชื่อ-สกุล"
        chdReserveTable.Text = "โต๊ะที่จอง"
        chdReserveTelephone.Text = "เบอร์ติดต่อ"
        chdNoCustomer.Text = "# ลูกค้า"
        chdReserveNote.Text = "หมายเหตุ"
        chdReserveByTableTime.Text = "เวลา"
        chdReserveByTableName.Text = "ชื่อ-สกุล"
        chdReserveByTableTelephone.Text = "เบอร์ติดต่อ"
        chdReserveByTableNoCustomer.Text = "# ลูกค้า"
        chdReserveByTableNote.Text = "หมายเหตุ"
        xcmdViewReserve.Text = "ค้นหา"
        xcmdViewReserveByTable.Text = "ค้นหา"
        xcmdAddNewReserve.Text = "เพิ่มการจอง"
        xcmdEditReserve.Text = "ดูรายละเอียด"
        xcmdConfirmReserve.Text = "ยืนยันการจอง"
        xcmdCheckInReserve.Text = "เปิดโต๊ะ"
        xcmdDisplayReserveRoundTimeTable.Text = "แสดงรอบการจอง"
        xcmdReserveLegend.Text = "สัญลักษณ์การจอง"
        xcmdCancelReserve.Text = "ยกเลิกการจอง"
        xcmdClose.Text = "ปิด"
        Me.Text = "แสดงรายละเอียดการจอง"

    End Sub

    ''' <summary>
    ''' Rebuilds the by-date list from reserveDetailList in list order, passing -1 so every row is
    ''' appended. Row i therefore matches entry i. First and last names are joined with a single
    ''' space.
    ''' </summary>
    Private Sub InsertReserveArrayListIntoListviewByDate()
        lvwDisplayReserveList.Items.Clear()

        For i As Integer = 0 To reserveDetailList.Count - 1
            Dim d As Data_ReserveDetail = reserveDetailList(i)

            Call InsertOrUpdateReserveDataIntoListviewByDate(-1, _
                                                  FormatDateTimeForDisplay(d.ReserveDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString), _
                                                  Format(d.ReserveTime, clsUtilData.StringFormat_Time), _
                                                  d.ReserveFirstName & " " & d.ReserveLastName, _
                                                  d.TableName, _
                                                  d.ReserveTelephone, _
                                                  d.NoOfCustomer, _
                                                  d.ReserveNote, _
                                                  d.ReserveStatus)
        Next
    End Sub

    ''' <summary>
    ''' Same rebuild for the table list, which has no date or table columns.
    ''' </summary>
    Private Sub InsertReserveArrayListIntoListviewByTableName()
        lvwDisplayReserveListByTable.Items.Clear()

        For i As Integer = 0 To reserveDetailList.Count - 1
            Dim d As Data_ReserveDetail = reserveDetailList(i)

            Call InsertOrUpdateReserveDataIntoListviewByTableName(-1, _
                                                  Format(d.ReserveTime, clsUtilData.StringFormat_Time), _
                                                  d.ReserveFirstName & " " & d.ReserveLastName, _
                                                  d.ReserveTelephone, _
                                                  d.NoOfCustomer, _
                                                  d.ReserveNote, _
                                                  d.ReserveStatus)
        Next
    End Sub

#End Region

#Region "Button Click"

    ''' <summary>
    ''' If the start date is after the end date, the two pickers are swapped, so picking the 10th to
    ''' the 5th searches the 5th to the 10th and the pickers show the corrected range.
    ''' </summary>
    Private Sub xcmdViewReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdViewReserve.Click

        If (dtpReserveDate.Value > dtpReserveDateTo.Value) Then
            Dim d As Date = dtpReserveDateTo.Value
            dtpReserveDateTo.Value = dtpReserveDate.Value
            dtpReserveDate.Value = d
        End If

        ' Each combobox SelectedIndex is turned into a value through its parallel array, for
        ' example zone index 0 gives -1 for all zones. The result replaces the whole list, so rows
        ' added earlier through the Add button disappear unless the search returns them.
        reserveDetailList = ReserveTableModule.SearchReserveListByDate(clsVariable, rStatusType(cboReserveStatus.SelectedIndex), dtpReserveDate.Value, dtpReserveDateTo.Value, rZoneID(cboTableZone.SelectedIndex), rTimeTableID(cboReserveTimeTable.SelectedIndex), rOrderByType(cboReserveOrderBy.SelectedIndex))
        Call InsertReserveArrayListIntoListviewByDate()
    End Sub

    ''' <summary>
    ''' Resolves the typed table name (trimmed) with SearchTableByName and uses the first row found.
    ''' If no table matches, it shows an error, puts focus back in the name box and leaves the
    ''' current list and _tableID unchanged.
    ''' </summary>
    Private Sub xcmdViewReserveByTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdViewReserveByTable.Click

        Dim tbl As DataTable = SearchTableByName(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, Trim(txtTableName.Text))
        If (tbl.Rows.Count = 0) Then
            POSFrontAuthorizeAndMessage.MessageDialog("ไม่พบโต๊ะที่ต้องการค้นหา กรุณาใส่หมายเลขโต๊ะอีกครั้ง", "Invalid Data", MessageBoxIcon.Error)
            txtTableName.Select()
            Exit Sub
        End If
        _tableID = tbl.Rows(0)("TableID")

        ' The search uses _saleDate from the constructor and the by-table status and sort combos,
        ' not the date-mode filters.
        reserveDetailList = ReserveTableModule.SearchReserveListByTableID(clsVariable, rStatusType(cboReserveStatusByTableName.SelectedIndex), _saleDate, _tableID, rOrderByType(cboReserveOrderByByTableName.SelectedIndex))
        Call InsertReserveArrayListIntoListviewByTableName()
        ' The header uses the name as typed, untrimmed, followed by the sale date in display
        ' format.
        lblHeaderByTable.Text = "การจองของโต๊ะ " & txtTableName.Text & " ประจำวันที่ " & FormatDateTimeForDisplay(_saleDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
    End Sub

    ''' <summary>
    ''' Opens the detail dialog with ID -1 for a new reservation and the shop ID as the third
    ''' argument. On acceptance the returned data is appended both to reserveDetailList and to the
    ''' end of the visible list, keeping the two aligned. The row is added even if it would not
    ''' match the current filters.
    ''' </summary>
    Private Sub xcmdAddNewReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdAddNewReserve.Click

        Dim frmReserve As New frmReserveDetail(clsVariable, -1, clsUtilData.POSShopID)
        frmReserve.ShowDialog()

        If Not frmReserve.ClickCancel Then
            reserveDetailList.Add(frmReserve.ReserveData)

            Select Case _searchType
                Case SearchReserveType.ByDate
                    Call InsertOrUpdateReserveDataIntoListviewByDate(-1, _
                                                FormatDateTimeForDisplay(frmReserve.ReserveData.ReserveDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString), _
                                                Format(frmReserve.ReserveData.ReserveTime, clsUtilData.StringFormat_Time), _
                                                frmReserve.ReserveData.ReserveFirstName & " " & frmReserve.ReserveData.ReserveLastName, _
                                                frmReserve.ReserveData.TableName, _
                                                frmReserve.ReserveData.ReserveTelephone, _
                                                frmReserve.ReserveData.NoOfCustomer, _
                                                frmReserve.ReserveData.ReserveNote, _
                                                frmReserve.ReserveData.ReserveStatus)
                Case SearchReserveType.ByTableName
                    Call InsertOrUpdateReserveDataIntoListviewByTableName(-1, _
                                                Format(frmReserve.ReserveData.ReserveTime, clsUtilData.StringFormat_Time), _
                                                frmReserve.ReserveData.ReserveFirstName & " " & frmReserve.ReserveData.ReserveLastName, _
                                                frmReserve.ReserveData.ReserveTelephone, _
                                                frmReserve.ReserveData.NoOfCustomer, _
                                                frmReserve.ReserveData.ReserveNote, _
                                                frmReserve.ReserveData.ReserveStatus)
            End Select
        End If

        ' Set once the dialog closes, whether or not it was cancelled.
        _bolUpdateReserveDetail = True
    End Sub

    ''' <summary>
    ''' Handles the Edit button and double-clicks on either list. The mode decides which list's
    ''' first selected row is used, and nothing happens without a selection. The dialog gets the
    ''' reservation's ID and product level. On acceptance the entry is replaced and the same row is
    ''' rewritten in place by passing selIndex instead of -1.
    ''' </summary>
    Private Sub xcmdEditReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEditReserve.Click, lvwDisplayReserveList.DoubleClick, lvwDisplayReserveListByTable.DoubleClick
        Dim selIndex As Integer

        Select Case _searchType
            Case SearchReserveType.ByDate
                If (lvwDisplayReserveList.SelectedItems.Count = 0) Then Exit Sub
                selIndex = lvwDisplayReserveList.SelectedItems(0).Index
            Case SearchReserveType.ByTableName
                If (lvwDisplayReserveListByTable.SelectedItems.Count = 0) Then Exit Sub
                selIndex = lvwDisplayReserveListByTable.SelectedItems(0).Index
        End Select

        Dim d As Data_ReserveDetail = reserveDetailList(selIndex)

        Dim frmReserve As New frmReserveDetail(clsVariable, d.ReserveID, d.ReserveProductLevelID)
        frmReserve.ShowDialog()

        If Not frmReserve.ClickCancel Then
            ' The list entry is replaced before d is read back, so the row shows the dialog's
            ' returned data rather than the old object.
            reserveDetailList(selIndex) = frmReserve.ReserveData
            d = reserveDetailList(selIndex)

            Select Case _searchType
                Case SearchReserveType.ByDate
                    Call InsertOrUpdateReserveDataIntoListviewByDate(selIndex, _
                                                FormatDateTimeForDisplay(d.ReserveDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString), _
                                                Format(d.ReserveTime, clsUtilData.StringFormat_Time), _
                                                d.ReserveFirstName & " " & d.ReserveLastName, _
                                                d.TableName, _
                                                d.ReserveTelephone, _
                                                d.NoOfCustomer, _
                                                d.ReserveNote, _
                                                d.ReserveStatus)
                Case SearchReserveType.ByTableName
                    Call InsertOrUpdateReserveDataIntoListviewByTableName(selIndex, _
                                                Format(d.ReserveTime, clsUtilData.StringFormat_Time), _
                                                d.ReserveFirstName & " " & d.ReserveLastName, _
                                                d.ReserveTelephone, _
                                                d.NoOfCustomer, _
                                                d.ReserveNote, _
                                                d.ReserveStatus)
            End Select
        End If

        _bolUpdateReserveDetail = True
    End Sub

    ''' <summary>
    ''' Confirms the selected reservation through ReserveTableModule.ConfirmReserve. When it returns
    ''' False, an error is shown only if it supplied a non-empty message, and the handler returns
    ''' without touching the row or the update flag.
    ''' </summary>
    Private Sub xcmdConfirmReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdConfirmReserve.Click
        Dim detail As Data_ReserveDetail
        Dim errMsg As String

        Select Case _searchType
            Case SearchReserveType.ByDate
                If (lvwDisplayReserveList.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveList.SelectedItems(0).Index)
            Case SearchReserveType.ByTableName
                If (lvwDisplayReserveListByTable.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveListByTable.SelectedItems(0).Index)
            Case Else
                detail = New Data_ReserveDetail
        End Select

        errMsg = ""
        If Not ReserveTableModule.ConfirmReserve(clsVariable, detail, errMsg) Then
            If (errMsg <> "") Then POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Error", MessageBoxIcon.Error)
            Exit Sub
        End If

        Select Case _searchType
            Case SearchReserveType.ByDate
                ' Only the row icon changes here. Button states are recomputed from the entry's
                ' ReserveStatus, so they reflect whatever status that object holds after
                ' ConfirmReserve.
                lvwDisplayReserveList.SelectedItems(0).ImageIndex = IMAGEINDEX_CONFIRMRESERVE
                Call SetButtonByReserveStatus(lvwDisplayReserveList.SelectedItems(0).Index)
            Case SearchReserveType.ByTableName
                lvwDisplayReserveListByTable.SelectedItems(0).ImageIndex = IMAGEINDEX_CONFIRMRESERVE
                Call SetButtonByReserveStatus(lvwDisplayReserveListByTable.SelectedItems(0).Index)
        End Select

        _bolUpdateReserveDetail = True
    End Sub

    ''' <summary>
    ''' Same flow as confirm, using CancelReserve. On success the row gets the cancel icon and the
    ''' buttons are recomputed from the entry's status.
    ''' </summary>
    Private Sub xcmdCancelReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancelReserve.Click
        Dim detail As Data_ReserveDetail
        Dim errMsg As String

        Select Case _searchType
            Case SearchReserveType.ByDate
                If (lvwDisplayReserveList.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveList.SelectedItems(0).Index)
            Case SearchReserveType.ByTableName
                If (lvwDisplayReserveListByTable.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveListByTable.SelectedItems(0).Index)
            Case Else
                detail = New Data_ReserveDetail
        End Select

        errMsg = ""
        If Not ReserveTableModule.CancelReserve(clsVariable, detail, errMsg) Then
            If (errMsg <> "") Then POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Error", MessageBoxIcon.Error)
            Exit Sub
        End If

        Select Case _searchType
            Case SearchReserveType.ByDate
                lvwDisplayReserveList.SelectedItems(0).ImageIndex = IMAGEINDEX_CANCELRESERVE
                Call SetButtonByReserveStatus(lvwDisplayReserveList.SelectedItems(0).Index)
            Case SearchReserveType.ByTableName
                lvwDisplayReserveListByTable.SelectedItems(0).ImageIndex = IMAGEINDEX_CANCELRESERVE
                Call SetButtonByReserveStatus(lvwDisplayReserveListByTable.SelectedItems(0).Index)
        End Select

        _bolUpdateReserveDetail = True
    End Sub

    ''' <summary>
    ''' Opens a bill for the selected reservation's table. The table's live status is read from the
    ''' database, and only Available or Reserve allow it.
    ''' </summary>
    Private Sub xcmdCheckInReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCheckInReserve.Click
        Dim detail As Data_ReserveDetail
        Dim tblStatus As TableStatus
        Dim errMsg As String

        Select Case _searchType
            Case SearchReserveType.ByDate
                If (lvwDisplayReserveList.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveList.SelectedItems(0).Index)
            Case SearchReserveType.ByTableName
                If (lvwDisplayReserveListByTable.SelectedItems.Count = 0) Then Exit Sub
                detail = reserveDetailList(lvwDisplayReserveListByTable.SelectedItems(0).Index)
            Case Else
                detail = New Data_ReserveDetail
        End Select

        tblStatus = GetTableStatus(clsVariable.POSDBUtil, clsVariable.POSConn, detail.TableID, clsUtilData.POSShopID)
        Select Case tblStatus
            Case TableStatus.Available, TableStatus.Reserve
                errMsg = ""
                ' On failure the error dialog is shown even if errMsg is empty, and nothing else
                ' changes. On success _transactionID and _computerID are the values the caller
                ' later reads.
                If Not ManageTableModule.OpenNewTransactionFromReserveTable(clsVariable, detail.ReserveID, detail.ReserveProductLevelID, detail.TableID, detail.NoOfCustomer, 1, _transactionID, _computerID, errMsg) Then
                    POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Error", MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Run only after the transaction opened successfully, for the reservation's table.
                UpdateCurrentAccessComputer(clsVariable.POSDBUtil, clsVariable.POSConn, detail.TableID, 0, False)

                Select Case _searchType
                    Case SearchReserveType.ByDate
                        lvwDisplayReserveList.SelectedItems(0).ImageIndex = IMAGEINDEX_OPENBILL
                        Call SetButtonByReserveStatus(lvwDisplayReserveList.SelectedItems(0).Index)
                    Case SearchReserveType.ByTableName
                        lvwDisplayReserveListByTable.SelectedItems(0).ImageIndex = IMAGEINDEX_OPENBILL
                        Call SetButtonByReserveStatus(lvwDisplayReserveListByTable.SelectedItems(0).Index)
                End Select

                _bolOpenTransaction = True
                _bolUpdateReserveDetail = True
                ' In table mode the form closes at once so the caller can act on the new
                ' transaction. In date mode it stays open and the row just shows the open-bill
                ' icon.
                If (_searchType = SearchReserveType.ByTableName) Then Me.Close()

            ' Any other table status leaves the reservation and flags untouched and explains that
            ' the table must be closed first.
            Case Else
                POSFrontAuthorizeAndMessage.MessageDialog("ไม่สามารถเปิดโต๊ะตัวนี้จากการจองได้ เนื่องจากโต๊ะตัวนี้ไม่ว่าง กรุณาปิดโต๊ะตัวดังกล่าวก่อนทำการเปิดจากการจองใหม่", "เปิดโต๊ะจากการจองไม่ได้", MessageBoxIcon.Error)
        End Select
    End Sub

    ''' <summary>
    ''' The round combobox is not reloaded after this dialog, so rounds changed there only appear
    ''' the next time the form loads.
    ''' </summary>
    Private Sub xcmdDisplayReserveRoundTimeTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdDisplayReserveRoundTimeTable.Click
        Dim frmSetTime As New frmSetReserveRoundTimeTable(clsVariable)
        frmSetTime.ShowDialog()
    End Sub

    Private Sub xcmdReserveLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdReserveLegend.Click
        Dim frmLegend As New frmReserveLegend(clsVariable)
        frmLegend.ShowDialog()
    End Sub

    Private Sub xcmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Function"

    ''' <summary>
    ''' Only the by-date list has this handler. In table mode the buttons are updated only after
    ''' confirm, cancel or check-in succeed.
    ''' </summary>
    Private Sub lvwDisplayReserveList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDisplayReserveList.SelectedIndexChanged
        If (lvwDisplayReserveList.SelectedItems.Count > 0) Then
            SetButtonByReserveStatus(lvwDisplayReserveList.SelectedItems.Item(0).Index)
        End If
    End Sub

    ''' <summary>
    ''' Enables buttons from the entry's status code. Status 3 enables all five buttons, status 10
    ''' all except Confirm, and statuses 4, 14 and 1 only Add and Edit. Any other code leaves the
    ''' buttons as they were. For example, after confirming an entry whose status becomes 10,
    ''' Confirm turns off while Cancel and Check-in stay on.
    ''' </summary>
    Private Sub SetButtonByReserveStatus(ByVal selIndex As Integer)
        Dim detail As Data_ReserveDetail = reserveDetailList(selIndex)

        Select Case detail.ReserveStatus
            Case 3
                xcmdAddNewReserve.Enabled = True
                xcmdEditReserve.Enabled = True
                xcmdCancelReserve.Enabled = True
                xcmdConfirmReserve.Enabled = True
                xcmdCheckInReserve.Enabled = True
            Case 10
                xcmdAddNewReserve.Enabled = True
                xcmdEditReserve.Enabled = True
                xcmdCancelReserve.Enabled = True
                xcmdConfirmReserve.Enabled = False
                xcmdCheckInReserve.Enabled = True
            Case 4, 14
                xcmdAddNewReserve.Enabled = True
                xcmdEditReserve.Enabled = True
                xcmdCancelReserve.Enabled = False
                xcmdConfirmReserve.Enabled = False
                xcmdCheckInReserve.Enabled = False
            Case 1
                xcmdAddNewReserve.Enabled = True
                xcmdEditReserve.Enabled = True
                xcmdCancelReserve.Enabled = False
                xcmdConfirmReserve.Enabled = False
                xcmdCheckInReserve.Enabled = False
        End Select
    End Sub

#End Region

#Region "Load Combobox"

    ''' <summary>
    ''' Starts with an empty list so Add works before any search. It then sets the layout and
    ''' combos, resets both flags, and sets both pickers to the POS current date.
    ''' </summary>
    Private Sub frmDisplayReserveList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        reserveDetailList = New List(Of Data_ReserveDetail)

        Call SetFormAppearanceBySearchType()

        _bolUpdateReserveDetail = False
        _bolOpenTransaction = False

        dtpReserveDate.Value = clsUtilData.POSCurrentDate
        dtpReserveDateTo.Value = clsUtilData.POSCurrentDate

        ' Date mode waits for the user to press search. Table mode searches at once, unless the
        ' constructor could not find the table.
        Select Case _searchType
            Case SearchReserveType.ByDate

            Case SearchReserveType.ByTableName
                If (_tableID <> -1) Then xcmdViewReserveByTable.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Shows the group box and list for the current mode. The round combobox is loaded only in date
    ''' mode, since only the date search uses it.
    ''' </summary>
    Private Sub SetFormAppearanceBySearchType()

        Select Case _searchType
            Case SearchReserveType.ByDate
                grbSearchReserve.Visible = True
                grbSearchReserveByTable.Visible = False
                lvwDisplayReserveList.Visible = True
                lvwDisplayReserveListByTable.Visible = False
                xcmdAddNewReserve.Visible = True
                lblHeaderByTable.Visible = False

                Call LoadReserveTimeTableIntoCombobox()

            Case SearchReserveType.ByTableName
                grbSearchReserve.Visible = False
                grbSearchReserveByTable.Visible = True
                lvwDisplayReserveList.Visible = False
                lvwDisplayReserveListByTable.Visible = True
                lblHeaderByTable.Visible = True
                xcmdAddNewReserve.Visible = False
                ' Table mode hides Add and moves each remaining button one slot left: Cancel to
                ' Confirm's spot, Confirm to Check-in's, Check-in to Edit's, Edit to Add's. Each
                ' Left is read before it is overwritten, so the order of these four lines matters.
                xcmdCancelReserve.Left = xcmdConfirmReserve.Left
                xcmdConfirmReserve.Left = xcmdCheckInReserve.Left
                xcmdCheckInReserve.Left = xcmdEditReserve.Left
                xcmdEditReserve.Left = xcmdAddNewReserve.Left
        End Select

        ' Runs in both modes after the mode-specific layout.
        Call LoadReserveStatusAndOrderByAndTableZoneIntoCombo()
    End Sub

    ''' <summary>
    ''' Builds the zone combo and the zone, status and sort arrays. The zone combo starts with an
    ''' "all" entry mapped to -1, then adds one entry per zone row at index i+1. For example, two
    ''' zones give rZoneID = {-1, first ZoneID, second ZoneID}, so combobox index k maps to
    ''' rZoneID(k).
    ''' </summary>
    Private Sub LoadReserveStatusAndOrderByAndTableZoneIntoCombo()

        Dim tbl As DataTable
        Dim i As Integer

        cboTableZone.Items.Clear()
        cboTableZone.Items.Add("-----ทุกโซน----")
        ReDim rZoneID(0)
        rZoneID(0) = -1

        tbl = ListTableZone(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
        For i = 0 To tbl.Rows.Count - 1
            cboTableZone.Items.Add(tbl.Rows(i).Item("ZoneName"))
            ReDim Preserve rZoneID(i + 1)
            rZoneID(i + 1) = tbl.Rows(i).Item("ZoneID")
        Next i
        cboTableZone.SelectedIndex = 0

        ' Six status values in the same order as the six captions added below. Inserting or
        ' reordering one side without the other makes the search use the wrong filter.
        ReDim rStatusType(5)
        rStatusType(0) = Data_ReserveDetail.ReserveViewStatus.All
        rStatusType(1) = Data_ReserveDetail.ReserveViewStatus.ConfirmAndCheckIn
        rStatusType(2) = Data_ReserveDetail.ReserveViewStatus.ConfirmReserve
        rStatusType(3) = Data_ReserveDetail.ReserveViewStatus.Cancel
        rStatusType(4) = Data_ReserveDetail.ReserveViewStatus.AutoCancelReserve
        rStatusType(5) = Data_ReserveDetail.ReserveViewStatus.CheckIn

        ' Four sort keys matching the four sort captions below.
        ReDim rOrderByType(3)
        rOrderByType(0) = Data_ReserveDetail.ReserveViewOrderBy.ReserveDateTime
        rOrderByType(1) = Data_ReserveDetail.ReserveViewOrderBy.ReserveFirstName
        rOrderByType(2) = Data_ReserveDetail.ReserveViewOrderBy.TableName
        rOrderByType(3) = Data_ReserveDetail.ReserveViewOrderBy.ReserveStatus

        ' Only the combos of the visible group box are filled. Status defaults to index 1
        ' (ConfirmAndCheckIn) and sort to index 0 (ReserveDateTime).
        Select Case _searchType
            Case SearchReserveType.ByDate
                cboReserveStatus.Items.Clear()
                cboReserveStatus.Items.Add("ทั้งหมด")
                cboReserveStatus.Items.Add("จอง/เปิดโต๊ะแล้ว")
                cboReserveStatus.Items.Add("จอง")
                cboReserveStatus.Items.Add("ยกเลิกการจอง")
                cboReserveStatus.Items.Add("จองแต่ลูกค้าไม่มา")
                cboReserveStatus.Items.Add("เปิดโต๊ะไปแล้ว")
                cboReserveStatus.SelectedIndex = 1

                cboReserveOrderBy.Items.Clear()
                cboReserveOrderBy.Items.Add("วัน-เวลา")
                cboReserveOrderBy.Items.Add("ชื่อผู้จอง")
                cboReserveOrderBy.Items.Add("ชื่อโต๊ะ")
                cboReserveOrderBy.Items.Add("สถานะ")
                cboReserveOrderBy.SelectedIndex = 0

            Case SearchReserveType.ByTableName
                cboReserveStatusByTableName.Items.Clear()
                cboReserveStatusByTableName.Items.Add("ทั้งหมด")
                cboReserveStatusByTableName.Items.Add("จอง/เปิดโต๊ะแล้ว")
                cboReserveStatusByTableName.Items.Add("จอง")
                cboReserveStatusByTableName.Items.Add("ยกเลิกการจอง")
                cboReserveStatusByTableName.Items.Add("จองแต่ลูกค้าไม่มา")
                cboReserveStatusByTableName.Items.Add("เปิดโต๊ะไปแล้ว")
                cboReserveStatusByTableName.SelectedIndex = 1

                cboReserveOrderByByTableName.Items.Clear()
                cboReserveOrderByByTableName.Items.Add("วัน-เวลา")
                cboReserveOrderByByTableName.Items.Add("ชื่อผู้จอง")
                cboReserveOrderByByTableName.Items.Add("ชื่อโต๊ะ")
                cboReserveOrderByByTableName.Items.Add("สถานะ")
                cboReserveOrderByByTableName.SelectedIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' Lists the reservation rounds, with "all" at index 0 mapped to -1. If the shop has no rounds,
    ''' it inserts one spanning the shop hours and reads the list again. A null round name is shown
    ''' as an empty entry.
    ''' </summary>
    Private Sub LoadReserveTimeTableIntoCombobox()
        Dim tbl As DataTable
        Dim tmpEndTime, tmpStartTime, tmpCurrentTime As Date
        Dim selCom As Integer
        Dim timeTableName As String

        cboReserveTimeTable.Items.Clear()
        tbl = ListReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
        If (tbl.Rows.Count = 0) Then
            Call InsertDefaultReserveRoundTimeTable()

            tbl = ListReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)
        End If
        ' The preselected round is picked against the database server's clock, not the local
        ' machine's.
        tmpCurrentTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        ReDim rTimeTableID(0)
        rTimeTableID(0) = -1

        cboReserveTimeTable.Items.Add("----ทุกรอบ----")
        For i As Integer = 0 To tbl.Rows.Count - 1
            If Not (IsDBNull(tbl.Rows(i).Item("TimeTableName"))) Then
                timeTableName = tbl.Rows(i).Item("TimeTableName")
            Else
                timeTableName = ""
            End If
            cboReserveTimeTable.Items.Add(timeTableName)

            tmpStartTime = tbl.Rows(i).Item("StartTime")
            tmpEndTime = tbl.Rows(i).Item("EndTime")
            ' If several rounds contain the current time, the last one wins. If none does, selCom
            ' stays 0, so the first round is preselected rather than "all".
            If IsTimeBetween(tmpCurrentTime, tmpStartTime, tmpEndTime) Then
                selCom = i
            End If

            ReDim Preserve rTimeTableID(i + 1)
            rTimeTableID(i + 1) = tbl.Rows(i).Item("TimeTableID")
        Next
        ' +1 skips the "all" entry. With no rounds at all the combo keeps no selection.
        If (cboReserveTimeTable.Items.Count > 1) Then cboReserveTimeTable.SelectedIndex = selCom + 1
    End Sub

    ''' <summary>
    ''' Builds one default round from the shop's opening and closing hour and minute, seconds zero,
    ''' on today's local date, formatted for MySQL.
    ''' </summary>
    Private Sub InsertDefaultReserveRoundTimeTable()
        Dim dtTime As Date
        Dim startTime, endTime, timeTableName As String
        Dim timeTableID As Integer

        dtTime = New Date(Now.Year, Now.Month, Now.Day, clsUtilData.POSShopOpenTime.Hour, clsUtilData.POSShopOpenTime.Minute, 0)
        startTime = FormatDateTimeForMySQL(dtTime)
        dtTime = New Date(Now.Year, Now.Month, Now.Day, clsUtilData.POSShopCloseTime.Hour, clsUtilData.POSShopCloseTime.Minute, 0)
        endTime = FormatDateTimeForMySQL(dtTime)
        ' Only minutes are zero-padded. For example, opening at 9:05 and closing at 22:00 gives a
        ' name ending "9:05 - 22:00", with no padding on the hour 9.
        timeTableName = "เวลาบริการ " & clsUtilData.POSShopOpenTime.Hour & ":"
        If (clsUtilData.POSShopOpenTime.Minute < 10) Then timeTableName &= "0"
        timeTableName &= clsUtilData.POSShopOpenTime.Minute & " - " & clsUtilData.POSShopCloseTime.Hour & ":"
        If (clsUtilData.POSShopCloseTime.Minute < 10) Then timeTableName &= "0"
        timeTableName &= clsUtilData.POSShopCloseTime.Minute

        ' A new ID is requested first and then used for the insert.
        timeTableID = GetNewReserveRoundTimeTableID(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)

        Call InsertNewReserveRoundTimeTable(clsVariable.POSDBUtil, clsVariable.POSConn, timeTableID, clsUtilData.POSShopID, timeTableName, startTime, endTime)
    End Sub

    ''' <summary>
    ''' Picks the row icon from the status code: 3, 4, 10, 1 and 14 each have an image, and any
    ''' other code gets -1, meaning no image. With reserveIndex -1 it appends a row, adding subitems
    ''' in column order so they land on the POSITION_ indexes. Otherwise it overwrites the texts of
    ''' the existing row at that index. Either way, the guest count is formatted with
    ''' StringFormat_Amount.
    ''' </summary>
    Private Sub InsertOrUpdateReserveDataIntoListviewByDate(ByVal reserveIndex As Integer, ByVal reserveDate As String, ByVal reserveTime As String, ByVal reserveName As String, ByVal reserveTable As String, ByVal reserveTelephone As String, ByVal noCustomer As Integer, ByVal reserveNote As String, ByVal reserveStatus As Integer)
        Dim itemInListview As ListViewItem
        Dim indexImage As Integer

        Select Case reserveStatus
            Case 3
                indexImage = IMAGEINDEX_RESERVE
            Case 4
                indexImage = IMAGEINDEX_CANCELRESERVE
            Case 10
                indexImage = IMAGEINDEX_CONFIRMRESERVE
            Case 1
                indexImage = IMAGEINDEX_OPENBILL
            Case 14
                indexImage = IMAGEINDEX_AUTOCANCELRESERVE
            Case Else
                indexImage = -1
        End Select

        ' The append order here must follow POSITION_RESERVEDATE through POSITION_RESERVENOTE,
        ' because the update branch relies on those indexes.
        If (reserveIndex = -1) Then
            itemInListview = New ListViewItem
            itemInListview.ImageIndex = indexImage
            itemInListview.SubItems.Add(reserveDate)
            itemInListview.SubItems.Add(reserveTime)
            itemInListview.SubItems.Add(reserveName)
            itemInListview.SubItems.Add(reserveTable)
            itemInListview.SubItems.Add(reserveTelephone)
            itemInListview.SubItems.Add(Format(noCustomer, clsUtilData.StringFormat_Amount))
            itemInListview.SubItems.Add(reserveNote)
            lvwDisplayReserveList.Items.Add(itemInListview)
        Else
            lvwDisplayReserveList.Items(reserveIndex).ImageIndex = indexImage
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVEDATE).Text = reserveDate
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVETIME).Text = reserveTime
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVENAME).Text = reserveName
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_NOCUSTOMER).Text = Format(noCustomer, clsUtilData.StringFormat_Amount)
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVETABLE).Text = reserveTable
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVETELEPHONE).Text = reserveTelephone
            lvwDisplayReserveList.Items(reserveIndex).SubItems(POSITION_RESERVENOTE).Text = reserveNote
        End If
    End Sub

    ''' <summary>
    ''' Same as the by-date version with the by-table columns: time, name, telephone, guest count
    ''' and note at the POSITION_BYTABLE_ indexes. The status-to-icon mapping is identical.
    ''' </summary>
    Private Sub InsertOrUpdateReserveDataIntoListviewByTableName(ByVal reserveIndex As Integer, ByVal reserveTime As String, ByVal reserveName As String, ByVal reserveTelephone As String, ByVal noCustomer As Integer, ByVal reserveNote As String, ByVal reserveStatus As Integer)
        Dim itemInListview As ListViewItem
        Dim indexImage As Integer

        Select Case reserveStatus
            Case 3
                indexImage = IMAGEINDEX_RESERVE
            Case 4
                indexImage = IMAGEINDEX_CANCELRESERVE
            Case 10
                indexImage = IMAGEINDEX_CONFIRMRESERVE
            Case 1
                indexImage = IMAGEINDEX_OPENBILL
            Case 14
                indexImage = IMAGEINDEX_AUTOCANCELRESERVE
            Case Else
                indexImage = -1
        End Select

        If (reserveIndex = -1) Then
            itemInListview = New ListViewItem
            itemInListview.ImageIndex = indexImage
            itemInListview.SubItems.Add(reserveTime)
            itemInListview.SubItems.Add(reserveName)
            itemInListview.SubItems.Add(reserveTelephone)
            itemInListview.SubItems.Add(Format(noCustomer, clsUtilData.StringFormat_Amount))
            itemInListview.SubItems.Add(reserveNote)
            lvwDisplayReserveListByTable.Items.Add(itemInListview)
        Else
            lvwDisplayReserveListByTable.Items(reserveIndex).ImageIndex = indexImage
            lvwDisplayReserveListByTable.Items(reserveIndex).SubItems(POSITION_BYTABLE_RESERVETIME).Text = reserveTime
            lvwDisplayReserveListByTable.Items(reserveIndex).SubItems(POSITION_BYTABLE_RESERVENAME).Text = reserveName
            lvwDisplayReserveListByTable.Items(reserveIndex).SubItems(POSITION_BYTABLE_NOCUSTOMER).Text = Format(noCustomer, clsUtilData.StringFormat_Amount)
            lvwDisplayReserveListByTable.Items(reserveIndex).SubItems(POSITION_BYTABLE_RESERVETELEPHONE).Text = reserveTelephone
            lvwDisplayReserveListByTable.Items(reserveIndex).SubItems(POSITION_BYTABLE_RESERVENOTE).Text = reserveNote
        End If
    End Sub

#End Region

#Region "Type"

    ''' <summary>
    ''' ByDate is set by the base constructor, and ByTableName by the constructor that takes a table
    ''' ID and sale date.
    ''' </summary>
    Public Enum SearchReserveType
        ByDate
        ByTableName
    End Enum

#End Region

End Class
