<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayReserveList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayReserveList))
        Me.dtpReserveDateTo = New System.Windows.Forms.DateTimePicker
        Me.lblReserveDateTo = New System.Windows.Forms.Label
        Me.grbSearchReserve = New System.Windows.Forms.GroupBox
        Me.lblReserveOrderBy = New System.Windows.Forms.Label
        Me.cboReserveTimeTable = New System.Windows.Forms.ComboBox
        Me.lblReserveTimeTable = New System.Windows.Forms.Label
        Me.cboReserveOrderBy = New System.Windows.Forms.ComboBox
        Me.xcmdViewReserve = New MyXPButton.MyXPButton
        Me.lblReserveStatus = New System.Windows.Forms.Label
        Me.cboTableZone = New System.Windows.Forms.ComboBox
        Me.lblTableZone = New System.Windows.Forms.Label
        Me.lblReserveDate = New System.Windows.Forms.Label
        Me.cboReserveStatus = New System.Windows.Forms.ComboBox
        Me.dtpReserveDate = New System.Windows.Forms.DateTimePicker
        Me.lblTableName = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.lblReservestatusByTableName = New System.Windows.Forms.Label
        Me.cboReserveStatusByTableName = New System.Windows.Forms.ComboBox
        Me.lvwDisplayReserveList = New System.Windows.Forms.ListView
        Me.chdReserveNo = New System.Windows.Forms.ColumnHeader
        Me.chdReserveDate = New System.Windows.Forms.ColumnHeader
        Me.chdReserveTime = New System.Windows.Forms.ColumnHeader
        Me.chdReserveName = New System.Windows.Forms.ColumnHeader
        Me.chdReserveTable = New System.Windows.Forms.ColumnHeader
        Me.chdReserveTelephone = New System.Windows.Forms.ColumnHeader
        Me.chdNoCustomer = New System.Windows.Forms.ColumnHeader
        Me.chdReserveNote = New System.Windows.Forms.ColumnHeader
        Me.imglstReserveStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.xcmdAddNewReserve = New MyXPButton.MyXPButton
        Me.xcmdCancelReserve = New MyXPButton.MyXPButton
        Me.xcmdConfirmReserve = New MyXPButton.MyXPButton
        Me.xcmdEditReserve = New MyXPButton.MyXPButton
        Me.xcmdClose = New MyXPButton.MyXPButton
        Me.xcmdCheckInReserve = New MyXPButton.MyXPButton
        Me.xcmdDisplayReserveRoundTimeTable = New MyXPButton.MyXPButton
        Me.xcmdReserveLegend = New MyXPButton.MyXPButton
        Me.lvwDisplayReserveListByTable = New System.Windows.Forms.ListView
        Me.chdReserveByTableNo = New System.Windows.Forms.ColumnHeader
        Me.chdReserveByTableTime = New System.Windows.Forms.ColumnHeader
        Me.chdReserveByTableName = New System.Windows.Forms.ColumnHeader
        Me.chdReserveByTableTelephone = New System.Windows.Forms.ColumnHeader
        Me.chdReserveByTableNoCustomer = New System.Windows.Forms.ColumnHeader
        Me.chdReserveByTableNote = New System.Windows.Forms.ColumnHeader
        Me.lblHeaderByTable = New System.Windows.Forms.Label
        Me.grbSearchReserveByTable = New System.Windows.Forms.GroupBox
        Me.lblReserveOrderByByTableName = New System.Windows.Forms.Label
        Me.cboReserveOrderByByTableName = New System.Windows.Forms.ComboBox
        Me.xcmdViewReserveByTable = New MyXPButton.MyXPButton
        Me.grbSearchReserve.SuspendLayout()
        Me.grbSearchReserveByTable.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpReserveDateTo
        '
        Me.dtpReserveDateTo.Location = New System.Drawing.Point(384, 24)
        Me.dtpReserveDateTo.Name = "dtpReserveDateTo"
        Me.dtpReserveDateTo.Size = New System.Drawing.Size(184, 23)
        Me.dtpReserveDateTo.TabIndex = 1
        '
        'lblReserveDateTo
        '
        Me.lblReserveDateTo.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveDateTo.Location = New System.Drawing.Point(312, 24)
        Me.lblReserveDateTo.Name = "lblReserveDateTo"
        Me.lblReserveDateTo.Size = New System.Drawing.Size(72, 24)
        Me.lblReserveDateTo.TabIndex = 7
        Me.lblReserveDateTo.Text = "ถึงวันที่"
        '
        'grbSearchReserve
        '
        Me.grbSearchReserve.Controls.Add(Me.lblReserveOrderBy)
        Me.grbSearchReserve.Controls.Add(Me.cboReserveTimeTable)
        Me.grbSearchReserve.Controls.Add(Me.lblReserveTimeTable)
        Me.grbSearchReserve.Controls.Add(Me.cboReserveOrderBy)
        Me.grbSearchReserve.Controls.Add(Me.xcmdViewReserve)
        Me.grbSearchReserve.Controls.Add(Me.lblReserveStatus)
        Me.grbSearchReserve.Controls.Add(Me.cboTableZone)
        Me.grbSearchReserve.Controls.Add(Me.lblTableZone)
        Me.grbSearchReserve.Controls.Add(Me.dtpReserveDateTo)
        Me.grbSearchReserve.Controls.Add(Me.lblReserveDate)
        Me.grbSearchReserve.Controls.Add(Me.cboReserveStatus)
        Me.grbSearchReserve.Controls.Add(Me.lblReserveDateTo)
        Me.grbSearchReserve.Controls.Add(Me.dtpReserveDate)
        Me.grbSearchReserve.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grbSearchReserve.Location = New System.Drawing.Point(16, 8)
        Me.grbSearchReserve.Name = "grbSearchReserve"
        Me.grbSearchReserve.Size = New System.Drawing.Size(720, 121)
        Me.grbSearchReserve.TabIndex = 1
        Me.grbSearchReserve.TabStop = False
        '
        'lblReserveOrderBy
        '
        Me.lblReserveOrderBy.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveOrderBy.Location = New System.Drawing.Point(352, 88)
        Me.lblReserveOrderBy.Name = "lblReserveOrderBy"
        Me.lblReserveOrderBy.Size = New System.Drawing.Size(72, 24)
        Me.lblReserveOrderBy.TabIndex = 14
        Me.lblReserveOrderBy.Text = "เรียงลำดับ"
        '
        'cboReserveTimeTable
        '
        Me.cboReserveTimeTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveTimeTable.Location = New System.Drawing.Point(96, 88)
        Me.cboReserveTimeTable.Name = "cboReserveTimeTable"
        Me.cboReserveTimeTable.Size = New System.Drawing.Size(248, 24)
        Me.cboReserveTimeTable.TabIndex = 4
        '
        'lblReserveTimeTable
        '
        Me.lblReserveTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveTimeTable.Location = New System.Drawing.Point(16, 88)
        Me.lblReserveTimeTable.Name = "lblReserveTimeTable"
        Me.lblReserveTimeTable.Size = New System.Drawing.Size(80, 24)
        Me.lblReserveTimeTable.TabIndex = 13
        Me.lblReserveTimeTable.Text = "รอบเวลา"
        '
        'cboReserveOrderBy
        '
        Me.cboReserveOrderBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveOrderBy.Location = New System.Drawing.Point(424, 88)
        Me.cboReserveOrderBy.Name = "cboReserveOrderBy"
        Me.cboReserveOrderBy.Size = New System.Drawing.Size(144, 24)
        Me.cboReserveOrderBy.TabIndex = 5
        '
        'xcmdViewReserve
        '
        Me.xcmdViewReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdViewReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdViewReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdViewReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdViewReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdViewReserve.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdViewReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdViewReserve.Location = New System.Drawing.Point(584, 48)
        Me.xcmdViewReserve.Name = "xcmdViewReserve"
        Me.xcmdViewReserve.Size = New System.Drawing.Size(112, 40)
        Me.xcmdViewReserve.TabIndex = 6
        Me.xcmdViewReserve.Text = "ค้นหา"
        '
        'lblReserveStatus
        '
        Me.lblReserveStatus.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveStatus.Location = New System.Drawing.Point(352, 56)
        Me.lblReserveStatus.Name = "lblReserveStatus"
        Me.lblReserveStatus.Size = New System.Drawing.Size(72, 24)
        Me.lblReserveStatus.TabIndex = 10
        Me.lblReserveStatus.Text = "สถานะ"
        '
        'cboTableZone
        '
        Me.cboTableZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableZone.Location = New System.Drawing.Point(96, 56)
        Me.cboTableZone.Name = "cboTableZone"
        Me.cboTableZone.Size = New System.Drawing.Size(248, 24)
        Me.cboTableZone.TabIndex = 2
        '
        'lblTableZone
        '
        Me.lblTableZone.ForeColor = System.Drawing.Color.Navy
        Me.lblTableZone.Location = New System.Drawing.Point(16, 56)
        Me.lblTableZone.Name = "lblTableZone"
        Me.lblTableZone.Size = New System.Drawing.Size(80, 24)
        Me.lblTableZone.TabIndex = 7
        Me.lblTableZone.Text = "โชน"
        '
        'lblReserveDate
        '
        Me.lblReserveDate.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveDate.Location = New System.Drawing.Point(16, 24)
        Me.lblReserveDate.Name = "lblReserveDate"
        Me.lblReserveDate.Size = New System.Drawing.Size(80, 24)
        Me.lblReserveDate.TabIndex = 8
        Me.lblReserveDate.Text = "วันที่"
        '
        'cboReserveStatus
        '
        Me.cboReserveStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveStatus.Location = New System.Drawing.Point(424, 56)
        Me.cboReserveStatus.Name = "cboReserveStatus"
        Me.cboReserveStatus.Size = New System.Drawing.Size(144, 24)
        Me.cboReserveStatus.TabIndex = 3
        '
        'dtpReserveDate
        '
        Me.dtpReserveDate.Location = New System.Drawing.Point(96, 24)
        Me.dtpReserveDate.Name = "dtpReserveDate"
        Me.dtpReserveDate.Size = New System.Drawing.Size(184, 23)
        Me.dtpReserveDate.TabIndex = 0
        '
        'lblTableName
        '
        Me.lblTableName.ForeColor = System.Drawing.Color.Navy
        Me.lblTableName.Location = New System.Drawing.Point(32, 19)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(64, 24)
        Me.lblTableName.TabIndex = 13
        Me.lblTableName.Text = "โต๊ะ"
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(96, 19)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(152, 23)
        Me.txtTableName.TabIndex = 0
        '
        'lblReservestatusByTableName
        '
        Me.lblReservestatusByTableName.ForeColor = System.Drawing.Color.Navy
        Me.lblReservestatusByTableName.Location = New System.Drawing.Point(285, 19)
        Me.lblReservestatusByTableName.Name = "lblReservestatusByTableName"
        Me.lblReservestatusByTableName.Size = New System.Drawing.Size(72, 24)
        Me.lblReservestatusByTableName.TabIndex = 12
        Me.lblReservestatusByTableName.Text = "สถานะ"
        '
        'cboReserveStatusByTableName
        '
        Me.cboReserveStatusByTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveStatusByTableName.Location = New System.Drawing.Point(384, 19)
        Me.cboReserveStatusByTableName.Name = "cboReserveStatusByTableName"
        Me.cboReserveStatusByTableName.Size = New System.Drawing.Size(144, 24)
        Me.cboReserveStatusByTableName.TabIndex = 1
        '
        'lvwDisplayReserveList
        '
        Me.lvwDisplayReserveList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdReserveNo, Me.chdReserveDate, Me.chdReserveTime, Me.chdReserveName, Me.chdReserveTable, Me.chdReserveTelephone, Me.chdNoCustomer, Me.chdReserveNote})
        Me.lvwDisplayReserveList.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwDisplayReserveList.FullRowSelect = True
        Me.lvwDisplayReserveList.GridLines = True
        Me.lvwDisplayReserveList.Location = New System.Drawing.Point(16, 184)
        Me.lvwDisplayReserveList.MultiSelect = False
        Me.lvwDisplayReserveList.Name = "lvwDisplayReserveList"
        Me.lvwDisplayReserveList.Size = New System.Drawing.Size(952, 488)
        Me.lvwDisplayReserveList.SmallImageList = Me.imglstReserveStatus
        Me.lvwDisplayReserveList.TabIndex = 6
        Me.lvwDisplayReserveList.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayReserveList.View = System.Windows.Forms.View.Details
        '
        'chdReserveNo
        '
        Me.chdReserveNo.Text = ""
        Me.chdReserveNo.Width = 30
        '
        'chdReserveDate
        '
        Me.chdReserveDate.Text = "วันที่จอง"
        Me.chdReserveDate.Width = 146
        '
        'chdReserveTime
        '
        Me.chdReserveTime.Text = "เวลา"
        Me.chdReserveTime.Width = 75
        '
        'chdReserveName
        '
        Me.chdReserveName.Text = "ชื่อ-สกุล"
        Me.chdReserveName.Width = 201
        '
        'chdReserveTable
        '
        Me.chdReserveTable.Text = "โต๊ะที่จอง"
        Me.chdReserveTable.Width = 104
        '
        'chdReserveTelephone
        '
        Me.chdReserveTelephone.Text = "เบอร์ติดต่อ"
        Me.chdReserveTelephone.Width = 114
        '
        'chdNoCustomer
        '
        Me.chdNoCustomer.Text = "# ลูกค้า"
        Me.chdNoCustomer.Width = 76
        '
        'chdReserveNote
        '
        Me.chdReserveNote.Text = "หมายเหตุ"
        Me.chdReserveNote.Width = 175
        '
        'imglstReserveStatus
        '
        Me.imglstReserveStatus.ImageStream = CType(resources.GetObject("imglstReserveStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstReserveStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstReserveStatus.Images.SetKeyName(0, "")
        Me.imglstReserveStatus.Images.SetKeyName(1, "")
        Me.imglstReserveStatus.Images.SetKeyName(2, "")
        Me.imglstReserveStatus.Images.SetKeyName(3, "")
        Me.imglstReserveStatus.Images.SetKeyName(4, "")
        '
        'xcmdAddNewReserve
        '
        Me.xcmdAddNewReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdAddNewReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdAddNewReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdAddNewReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdAddNewReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdAddNewReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdAddNewReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdAddNewReserve.Location = New System.Drawing.Point(24, 137)
        Me.xcmdAddNewReserve.Name = "xcmdAddNewReserve"
        Me.xcmdAddNewReserve.Size = New System.Drawing.Size(120, 41)
        Me.xcmdAddNewReserve.TabIndex = 2
        Me.xcmdAddNewReserve.Text = "เพิ่มการจอง"
        '
        'xcmdCancelReserve
        '
        Me.xcmdCancelReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancelReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancelReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdCancelReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancelReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancelReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancelReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancelReserve.Location = New System.Drawing.Point(600, 137)
        Me.xcmdCancelReserve.Name = "xcmdCancelReserve"
        Me.xcmdCancelReserve.Size = New System.Drawing.Size(120, 41)
        Me.xcmdCancelReserve.TabIndex = 6
        Me.xcmdCancelReserve.Text = "ยกเลิกการจอง"
        '
        'xcmdConfirmReserve
        '
        Me.xcmdConfirmReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdConfirmReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdConfirmReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdConfirmReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdConfirmReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdConfirmReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdConfirmReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdConfirmReserve.Location = New System.Drawing.Point(456, 137)
        Me.xcmdConfirmReserve.Name = "xcmdConfirmReserve"
        Me.xcmdConfirmReserve.Size = New System.Drawing.Size(120, 41)
        Me.xcmdConfirmReserve.TabIndex = 5
        Me.xcmdConfirmReserve.Text = "ยืนยันการจอง"
        '
        'xcmdEditReserve
        '
        Me.xcmdEditReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEditReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdEditReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEditReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdEditReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditReserve.Location = New System.Drawing.Point(168, 137)
        Me.xcmdEditReserve.Name = "xcmdEditReserve"
        Me.xcmdEditReserve.Size = New System.Drawing.Size(120, 41)
        Me.xcmdEditReserve.TabIndex = 3
        Me.xcmdEditReserve.Text = "แก้ไขการจอง"
        '
        'xcmdClose
        '
        Me.xcmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdClose.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdClose.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdClose.ForeColor = System.Drawing.Color.Navy
        Me.xcmdClose.Location = New System.Drawing.Point(805, 16)
        Me.xcmdClose.Name = "xcmdClose"
        Me.xcmdClose.Size = New System.Drawing.Size(155, 41)
        Me.xcmdClose.TabIndex = 9
        Me.xcmdClose.Text = "ปิด"
        '
        'xcmdCheckInReserve
        '
        Me.xcmdCheckInReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCheckInReserve.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCheckInReserve.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdCheckInReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCheckInReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCheckInReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCheckInReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCheckInReserve.Location = New System.Drawing.Point(312, 137)
        Me.xcmdCheckInReserve.Name = "xcmdCheckInReserve"
        Me.xcmdCheckInReserve.Size = New System.Drawing.Size(120, 41)
        Me.xcmdCheckInReserve.TabIndex = 4
        Me.xcmdCheckInReserve.Text = "Check In"
        '
        'xcmdDisplayReserveRoundTimeTable
        '
        Me.xcmdDisplayReserveRoundTimeTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdDisplayReserveRoundTimeTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdDisplayReserveRoundTimeTable.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdDisplayReserveRoundTimeTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdDisplayReserveRoundTimeTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdDisplayReserveRoundTimeTable.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdDisplayReserveRoundTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdDisplayReserveRoundTimeTable.Location = New System.Drawing.Point(805, 88)
        Me.xcmdDisplayReserveRoundTimeTable.Name = "xcmdDisplayReserveRoundTimeTable"
        Me.xcmdDisplayReserveRoundTimeTable.Size = New System.Drawing.Size(155, 41)
        Me.xcmdDisplayReserveRoundTimeTable.TabIndex = 7
        Me.xcmdDisplayReserveRoundTimeTable.Text = "แสดงรอบการจอง"
        '
        'xcmdReserveLegend
        '
        Me.xcmdReserveLegend.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdReserveLegend.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdReserveLegend.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdReserveLegend.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdReserveLegend.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdReserveLegend.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdReserveLegend.ForeColor = System.Drawing.Color.Navy
        Me.xcmdReserveLegend.Location = New System.Drawing.Point(805, 136)
        Me.xcmdReserveLegend.Name = "xcmdReserveLegend"
        Me.xcmdReserveLegend.Size = New System.Drawing.Size(155, 41)
        Me.xcmdReserveLegend.TabIndex = 8
        Me.xcmdReserveLegend.Text = "สัญลักษณ์การจอง"
        '
        'lvwDisplayReserveListByTable
        '
        Me.lvwDisplayReserveListByTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdReserveByTableNo, Me.chdReserveByTableTime, Me.chdReserveByTableName, Me.chdReserveByTableTelephone, Me.chdReserveByTableNoCustomer, Me.chdReserveByTableNote})
        Me.lvwDisplayReserveListByTable.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwDisplayReserveListByTable.FullRowSelect = True
        Me.lvwDisplayReserveListByTable.GridLines = True
        Me.lvwDisplayReserveListByTable.Location = New System.Drawing.Point(16, 184)
        Me.lvwDisplayReserveListByTable.MultiSelect = False
        Me.lvwDisplayReserveListByTable.Name = "lvwDisplayReserveListByTable"
        Me.lvwDisplayReserveListByTable.Size = New System.Drawing.Size(952, 488)
        Me.lvwDisplayReserveListByTable.SmallImageList = Me.imglstReserveStatus
        Me.lvwDisplayReserveListByTable.TabIndex = 10
        Me.lvwDisplayReserveListByTable.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayReserveListByTable.View = System.Windows.Forms.View.Details
        '
        'chdReserveByTableNo
        '
        Me.chdReserveByTableNo.Text = ""
        Me.chdReserveByTableNo.Width = 30
        '
        'chdReserveByTableTime
        '
        Me.chdReserveByTableTime.Text = "เวลา"
        Me.chdReserveByTableTime.Width = 91
        '
        'chdReserveByTableName
        '
        Me.chdReserveByTableName.Text = "ชื่อ-สกุล"
        Me.chdReserveByTableName.Width = 241
        '
        'chdReserveByTableTelephone
        '
        Me.chdReserveByTableTelephone.Text = "เบอร์ติดต่อ"
        Me.chdReserveByTableTelephone.Width = 114
        '
        'chdReserveByTableNoCustomer
        '
        Me.chdReserveByTableNoCustomer.Text = "# ลูกค้า"
        Me.chdReserveByTableNoCustomer.Width = 76
        '
        'chdReserveByTableNote
        '
        Me.chdReserveByTableNote.Text = "หมายเหตุ"
        Me.chdReserveByTableNote.Width = 369
        '
        'lblHeaderByTable
        '
        Me.lblHeaderByTable.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderByTable.ForeColor = System.Drawing.Color.Navy
        Me.lblHeaderByTable.Location = New System.Drawing.Point(23, 92)
        Me.lblHeaderByTable.Name = "lblHeaderByTable"
        Me.lblHeaderByTable.Size = New System.Drawing.Size(707, 32)
        Me.lblHeaderByTable.TabIndex = 11
        Me.lblHeaderByTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grbSearchReserveByTable
        '
        Me.grbSearchReserveByTable.Controls.Add(Me.lblReserveOrderByByTableName)
        Me.grbSearchReserveByTable.Controls.Add(Me.cboReserveOrderByByTableName)
        Me.grbSearchReserveByTable.Controls.Add(Me.xcmdViewReserveByTable)
        Me.grbSearchReserveByTable.Controls.Add(Me.lblTableName)
        Me.grbSearchReserveByTable.Controls.Add(Me.txtTableName)
        Me.grbSearchReserveByTable.Controls.Add(Me.lblReservestatusByTableName)
        Me.grbSearchReserveByTable.Controls.Add(Me.cboReserveStatusByTableName)
        Me.grbSearchReserveByTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grbSearchReserveByTable.Location = New System.Drawing.Point(24, 8)
        Me.grbSearchReserveByTable.Name = "grbSearchReserveByTable"
        Me.grbSearchReserveByTable.Size = New System.Drawing.Size(712, 82)
        Me.grbSearchReserveByTable.TabIndex = 0
        Me.grbSearchReserveByTable.TabStop = False
        '
        'lblReserveOrderByByTableName
        '
        Me.lblReserveOrderByByTableName.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveOrderByByTableName.Location = New System.Drawing.Point(285, 51)
        Me.lblReserveOrderByByTableName.Name = "lblReserveOrderByByTableName"
        Me.lblReserveOrderByByTableName.Size = New System.Drawing.Size(72, 24)
        Me.lblReserveOrderByByTableName.TabIndex = 16
        Me.lblReserveOrderByByTableName.Text = "เรียงลำดับ"
        '
        'cboReserveOrderByByTableName
        '
        Me.cboReserveOrderByByTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveOrderByByTableName.Location = New System.Drawing.Point(384, 51)
        Me.cboReserveOrderByByTableName.Name = "cboReserveOrderByByTableName"
        Me.cboReserveOrderByByTableName.Size = New System.Drawing.Size(144, 24)
        Me.cboReserveOrderByByTableName.TabIndex = 2
        '
        'xcmdViewReserveByTable
        '
        Me.xcmdViewReserveByTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdViewReserveByTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdViewReserveByTable.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdViewReserveByTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdViewReserveByTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdViewReserveByTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdViewReserveByTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdViewReserveByTable.Location = New System.Drawing.Point(543, 35)
        Me.xcmdViewReserveByTable.Name = "xcmdViewReserveByTable"
        Me.xcmdViewReserveByTable.Size = New System.Drawing.Size(112, 40)
        Me.xcmdViewReserveByTable.TabIndex = 3
        Me.xcmdViewReserveByTable.Text = "ค้นหา"
        '
        'frmDisplayReserveList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(976, 688)
        Me.Controls.Add(Me.xcmdReserveLegend)
        Me.Controls.Add(Me.xcmdDisplayReserveRoundTimeTable)
        Me.Controls.Add(Me.xcmdCheckInReserve)
        Me.Controls.Add(Me.xcmdClose)
        Me.Controls.Add(Me.xcmdEditReserve)
        Me.Controls.Add(Me.xcmdConfirmReserve)
        Me.Controls.Add(Me.xcmdCancelReserve)
        Me.Controls.Add(Me.xcmdAddNewReserve)
        Me.Controls.Add(Me.lvwDisplayReserveListByTable)
        Me.Controls.Add(Me.lvwDisplayReserveList)
        Me.Controls.Add(Me.lblHeaderByTable)
        Me.Controls.Add(Me.grbSearchReserveByTable)
        Me.Controls.Add(Me.grbSearchReserve)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayReserveList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "รายละเอียดการจอง"
        Me.grbSearchReserve.ResumeLayout(False)
        Me.grbSearchReserveByTable.ResumeLayout(False)
        Me.grbSearchReserveByTable.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dtpReserveDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblReserveDateTo As System.Windows.Forms.Label
    Friend WithEvents lblReserveDate As System.Windows.Forms.Label
    Friend WithEvents dtpReserveDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lvwDisplayReserveList As System.Windows.Forms.ListView
    Friend WithEvents xcmdViewReserve As MyXPButton.MyXPButton
    Friend WithEvents xcmdAddNewReserve As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancelReserve As MyXPButton.MyXPButton
    Friend WithEvents xcmdConfirmReserve As MyXPButton.MyXPButton
    Friend WithEvents cboTableZone As System.Windows.Forms.ComboBox
    Friend WithEvents grbSearchReserve As System.Windows.Forms.GroupBox
    Friend WithEvents lblTableZone As System.Windows.Forms.Label
    Friend WithEvents chdReserveNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveTable As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveTelephone As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveNote As System.Windows.Forms.ColumnHeader
    Friend WithEvents xcmdEditReserve As MyXPButton.MyXPButton
    Friend WithEvents xcmdClose As MyXPButton.MyXPButton
    Friend WithEvents lblReserveStatus As System.Windows.Forms.Label
    Friend WithEvents cboReserveStatus As System.Windows.Forms.ComboBox
    Friend WithEvents chdNoCustomer As System.Windows.Forms.ColumnHeader
    Friend WithEvents xcmdDisplayReserveRoundTimeTable As MyXPButton.MyXPButton
    Friend WithEvents xcmdCheckInReserve As MyXPButton.MyXPButton
    Friend WithEvents imglstReserveStatus As System.Windows.Forms.ImageList
    Friend WithEvents xcmdReserveLegend As MyXPButton.MyXPButton
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents cboReserveStatusByTableName As System.Windows.Forms.ComboBox
    Friend WithEvents lblReservestatusByTableName As System.Windows.Forms.Label
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents lvwDisplayReserveListByTable As System.Windows.Forms.ListView
    Friend WithEvents chdReserveByTableNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveByTableTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveByTableName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveByTableTelephone As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveByTableNoCustomer As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveByTableNote As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHeaderByTable As System.Windows.Forms.Label
    Friend WithEvents grbSearchReserveByTable As System.Windows.Forms.GroupBox
    Friend WithEvents xcmdViewReserveByTable As MyXPButton.MyXPButton
    Friend WithEvents lblReserveOrderBy As System.Windows.Forms.Label
    Friend WithEvents cboReserveTimeTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblReserveTimeTable As System.Windows.Forms.Label
    Friend WithEvents cboReserveOrderBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblReserveOrderByByTableName As System.Windows.Forms.Label
    Friend WithEvents cboReserveOrderByByTableName As System.Windows.Forms.ComboBox
End Class
