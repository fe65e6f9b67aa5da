' Lets the user pick a restaurant table either by typing part of its name or by choosing a zone,
' and lists the matching tables. Both paths fetch a DataTable through POSRestaurantReserveSQL and
' pass it to InsertTableNameIntoListview, which rebuilds the list. Confirming a row with OK, a
' double-click or Enter stores that row's table ID and name and then closes the form. The caller
' reads SelectTableID and SelectTableName afterwards, where an ID of -1 means no table was
' confirmed. The two option buttons decide which input is enabled, and the zone combo handler does
' nothing while the combo is disabled.
Imports FrontCenterObjectLib
Imports POSTypeClass
Imports FrontUtil
Imports clsAdjustFormAndControl

Friend Class frmSearchTable

    Private Const FORM_WIDTH As Integer = 528
    Private Const FORM_HEIGHT As Integer = 584

    ''' <summary>
    ''' Sub-item indexes within each list row start at 1 because sub-item 0 is the item's own text,
    ''' which InsertTableNameIntoListview leaves empty.
    ''' </summary>
    Private Const POSITION_ZONENAME As Integer = 1
    Private Const POSITION_TABLENAME As Integer = 2
    Private Const POSITION_TABLECAPACITY As Integer = 3
    Private Const POSITION_ZONEID As Integer = 4
    Private Const POSITION_TABLEID As Integer = 5

    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Runs parallel to the cboTableZone items, so entry i holds the zone ID for combo index i.
    ''' Index 0 is the prompt entry, index 1 is the all-zones entry (-1), and loaded zones begin at
    ''' index 2.
    ''' </summary>
    Private zoneID() As Integer

    ''' <summary>
    ''' Holds -1 until a row is confirmed, and is reset to -1 on Load and on Cancel.
    ''' </summary>
    Private _selTableID As Integer
    Public ReadOnly Property SelectTableName() As String
        Get
            Return _selTableName
        End Get
    End Property
    Private _selTableName As String
    Public ReadOnly Property SelectTableID() As Integer
        Get
            Return _selTableID
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable

        SetControlPropertyInForm()
        ' Scales the base size for the screen resolution, then adjusts the controls on the form,
        ' in the group box and the list view's columns.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(Me)
        AdjustForm.AdjustControlByScreenResolution(Me.grbSearchTable)
        AdjustForm.AdjustColumnInListviewByScreenResolution(Me.lvwTableName)
    End Sub

    Private Sub frmSearchTable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTableZoneIntoCombo()

        ' Checking this option raises the shared option handler, which enables the zone combo and
        ' disables the name box.
        optBrowseTableZone.Checked = True

        _selTableID = -1
    End Sub

    Private Sub InsertTableNameIntoListview(ByVal dtTable As DataTable)
        Dim lvwItem As ListViewItem

        lvwTableName.Items.Clear()
        For alCounter As Integer = 0 To dtTable.Rows.Count - 1
            lvwItem = New ListViewItem
            lvwItem.SubItems.Add(dtTable.Rows(alCounter)("ZoneName"))
            lvwItem.SubItems.Add(dtTable.Rows(alCounter)("TableName"))
            ' ZoneID and TableID are stored as text so that SelectTableIDFromList can read the
            ' chosen row back.
            lvwItem.SubItems.Add(Format(dtTable.Rows(alCounter)("Capacity"), clsUtilData.StringFormat_Amount))
            lvwItem.SubItems.Add(dtTable.Rows(alCounter)("ZoneID"))
            lvwItem.SubItems.Add(dtTable.Rows(alCounter)("TableID"))

            lvwTableName.Items.Add(lvwItem)
        Next
    End Sub

    ''' <summary>
    ''' Each keystroke reruns the query, so the list always matches the current text.
    ''' </summary>
    Private Sub txtSearchProduct_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchTableName.TextChanged
        SearchTableNameByKeyword()
    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub

    Private Sub SetTextInControl()
        grbSearchTable.Text = "ค้นหาโต๊ะ"
        optSearchTableName.Text = "ชื่อโต๊ะ"
        optBrowseTableZone.Text = "เลือกจากโซน"

        chdTableZone.Text = "โซน"
        chdTableName.Text = "โต๊ะ"
        chdTableCapacity.Text = "# ที่นั่ง"

        xcmdOk.Text = "ตกลง"
        xcmdCancel.Text = "ยกเลิก"
        Me.Text = "ค้นหาโต๊ะ"
    End Sub

    Private Sub SearchTableNameByKeyword()
        Dim dtTable As DataTable

        dtTable = POSRestaurantReserveSQL.SearchTableByName(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, Trim(txtSearchTableName.Text))

        InsertTableNameIntoListview(dtTable)
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        SelectTableIDFromList()
    End Sub

    Private Sub lvwTableName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTableName.DoubleClick
        SelectTableIDFromList()
    End Sub

    Private Sub lvwTableName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvwTableName.KeyPress
        Select Case e.KeyChar
            ' Enter arrives as the carriage-return character (13).
            Case Chr(Keys.Enter)
                SelectTableIDFromList()
        End Select
    End Sub

    Private Sub SelectTableIDFromList()
        ' With no row selected, the form stays open and the stored selection is left unchanged.
        If lvwTableName.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' The sub-item text is converted implicitly to Integer.
        _selTableID = lvwTableName.SelectedItems.Item(0).SubItems(POSITION_TABLEID).Text
        _selTableName = lvwTableName.SelectedItems.Item(0).SubItems(POSITION_TABLENAME).Text

        Me.Close()
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _selTableID = -1
        Me.Close()
    End Sub

    Private Sub LoadTableZoneIntoCombo()
        Dim dtTable As DataTable

        cboTableZone.Items.Clear()
        cboTableZone.Items.Add("---เลือกโซน---")
        cboTableZone.Items.Add("ทุกโซน")

        ' Example: if the query returns three zones, the array grows to indices 0 to 4. Choosing
        ' combo index 3 then passes zoneID(3), which is the second loaded zone's ID.
        ReDim zoneID(1)

        zoneID(0) = -99
        zoneID(1) = -1

        dtTable = POSRestaurantReserveSQL.ListTableZone(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)

        For alCounter As Integer = 0 To dtTable.Rows.Count - 1
            cboTableZone.Items.Add(dtTable.Rows(alCounter)("ZoneName"))
            ReDim Preserve zoneID(alCounter + 2)
            zoneID(alCounter + 2) = dtTable.Rows(alCounter)("ZoneID")
        Next

        ' Setting index 0 raises SelectedIndexChanged, which clears the list if the combo is
        ' enabled.
        cboTableZone.SelectedIndex = 0
    End Sub

    Private Sub cboTableZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTableZone.SelectedIndexChanged
        Dim dtTable As DataTable

        ' Ignores changes while name-search mode has the combo disabled.
        If cboTableZone.Enabled = False Then
            Exit Sub
        End If

        If cboTableZone.SelectedIndex = 0 Then
            lvwTableName.Items.Clear()
            Exit Sub
        End If

        dtTable = POSRestaurantReserveSQL.ListTableNo(clsVariable.POSDBUtil, clsVariable.POSConn, zoneID(cboTableZone.SelectedIndex), clsUtilData.POSShopID)

        InsertTableNameIntoListview(dtTable)
    End Sub

    Private Sub optSearchBrowseTable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSearchTableName.CheckedChanged, optBrowseTableZone.CheckedChanged
        ' Both buttons share this handler, so it runs once for each button whose checked state
        ' changes.
        txtSearchTableName.Enabled = optSearchTableName.Checked
        cboTableZone.Enabled = optBrowseTableZone.Checked

        If optBrowseTableZone.Checked = True Then
            cboTableZone.Select()
        ElseIf optSearchTableName.Checked = True Then
            txtSearchTableName.Select()
        End If
    End Sub

End Class
