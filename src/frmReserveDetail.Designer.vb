<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReserveDetail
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
    Friend WithEvents lblReserveTelephone As System.Windows.Forms.Label
    Friend WithEvents txtReserveTelephone As System.Windows.Forms.TextBox
    Friend WithEvents dtpReserveDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtReserveNote As System.Windows.Forms.TextBox
    Friend WithEvents lblReserveNote As System.Windows.Forms.Label
    Friend WithEvents lblCustomerLastName As System.Windows.Forms.Label
    Friend WithEvents txtCustomerLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomerFirstName As System.Windows.Forms.Label
    Friend WithEvents txtCustomerFirstName As System.Windows.Forms.TextBox
    Friend WithEvents pnlCustomerType As System.Windows.Forms.Panel
    Friend WithEvents txtMemberCode As System.Windows.Forms.TextBox
    Friend WithEvents optMember As System.Windows.Forms.RadioButton
    Friend WithEvents optNonMember As System.Windows.Forms.RadioButton
    Friend WithEvents grbReserveDetail As System.Windows.Forms.GroupBox
    Friend WithEvents lblReserveDate As System.Windows.Forms.Label
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents cboReserveTimeTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblReserveTimeTable As System.Windows.Forms.Label
    Friend WithEvents cboReserveHour As System.Windows.Forms.ComboBox
    Friend WithEvents lblReserveTime As System.Windows.Forms.Label
    Friend WithEvents cboReserveMinute As System.Windows.Forms.ComboBox
    Friend WithEvents lblNothing1 As System.Windows.Forms.Label
    Friend WithEvents lblNoCustomer As System.Windows.Forms.Label
    Friend WithEvents txtNoCustomer As System.Windows.Forms.TextBox
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents xcmdSearchTableName As MyXPButton.MyXPButton
    Friend WithEvents xcmdSearchMember As MyXPButton.MyXPButton
    Friend WithEvents xcmdNewMember As MyXPButton.MyXPButton
    Friend WithEvents xcmdSubmitReserve As MyXPButton.MyXPButton
    Friend WithEvents lblInsertDate As System.Windows.Forms.Label
    Friend WithEvents txtInsertDate As System.Windows.Forms.TextBox
    Friend WithEvents lblInsertStaff As System.Windows.Forms.Label
    Friend WithEvents txtInsertStaff As System.Windows.Forms.TextBox
    Friend WithEvents xcmdDecreaseNoOfCustomer As MyXPButton.MyXPButton
    Friend WithEvents xcmdIncreaseNoOfCustomer As MyXPButton.MyXPButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReserveDetail))
        Me.lblReserveTelephone = New System.Windows.Forms.Label
        Me.txtReserveTelephone = New System.Windows.Forms.TextBox
        Me.dtpReserveDate = New System.Windows.Forms.DateTimePicker
        Me.lblReserveDate = New System.Windows.Forms.Label
        Me.txtReserveNote = New System.Windows.Forms.TextBox
        Me.lblReserveNote = New System.Windows.Forms.Label
        Me.lblCustomerLastName = New System.Windows.Forms.Label
        Me.txtCustomerLastName = New System.Windows.Forms.TextBox
        Me.lblCustomerFirstName = New System.Windows.Forms.Label
        Me.txtCustomerFirstName = New System.Windows.Forms.TextBox
        Me.pnlCustomerType = New System.Windows.Forms.Panel
        Me.xcmdNewMember = New MyXPButton.MyXPButton
        Me.xcmdSearchMember = New MyXPButton.MyXPButton
        Me.txtMemberCode = New System.Windows.Forms.TextBox
        Me.optMember = New System.Windows.Forms.RadioButton
        Me.optNonMember = New System.Windows.Forms.RadioButton
        Me.grbReserveDetail = New System.Windows.Forms.GroupBox
        Me.lblInsertStaff = New System.Windows.Forms.Label
        Me.txtInsertStaff = New System.Windows.Forms.TextBox
        Me.lblInsertDate = New System.Windows.Forms.Label
        Me.txtInsertDate = New System.Windows.Forms.TextBox
        Me.lblTableName = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.lblNoCustomer = New System.Windows.Forms.Label
        Me.txtNoCustomer = New System.Windows.Forms.TextBox
        Me.cboReserveMinute = New System.Windows.Forms.ComboBox
        Me.lblNothing1 = New System.Windows.Forms.Label
        Me.cboReserveHour = New System.Windows.Forms.ComboBox
        Me.lblReserveTime = New System.Windows.Forms.Label
        Me.cboReserveTimeTable = New System.Windows.Forms.ComboBox
        Me.lblReserveTimeTable = New System.Windows.Forms.Label
        Me.xcmdSearchTableName = New MyXPButton.MyXPButton
        Me.xcmdDecreaseNoOfCustomer = New MyXPButton.MyXPButton
        Me.xcmdIncreaseNoOfCustomer = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdSubmitReserve = New MyXPButton.MyXPButton
        Me.pnlCustomerType.SuspendLayout()
        Me.grbReserveDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblReserveTelephone
        '
        Me.lblReserveTelephone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblReserveTelephone.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveTelephone.Location = New System.Drawing.Point(367, 91)
        Me.lblReserveTelephone.Name = "lblReserveTelephone"
        Me.lblReserveTelephone.Size = New System.Drawing.Size(120, 24)
        Me.lblReserveTelephone.TabIndex = 56
        Me.lblReserveTelephone.Text = "เบอร์ติดต่อ"
        Me.lblReserveTelephone.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtReserveTelephone
        '
        Me.txtReserveTelephone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReserveTelephone.Location = New System.Drawing.Point(495, 91)
        Me.txtReserveTelephone.Name = "txtReserveTelephone"
        Me.txtReserveTelephone.Size = New System.Drawing.Size(264, 23)
        Me.txtReserveTelephone.TabIndex = 10
        '
        'dtpReserveDate
        '
        Me.dtpReserveDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpReserveDate.Location = New System.Drawing.Point(127, 91)
        Me.dtpReserveDate.Name = "dtpReserveDate"
        Me.dtpReserveDate.Size = New System.Drawing.Size(168, 23)
        Me.dtpReserveDate.TabIndex = 3
        '
        'lblReserveDate
        '
        Me.lblReserveDate.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveDate.Location = New System.Drawing.Point(15, 91)
        Me.lblReserveDate.Name = "lblReserveDate"
        Me.lblReserveDate.Size = New System.Drawing.Size(112, 24)
        Me.lblReserveDate.TabIndex = 53
        Me.lblReserveDate.Text = "วันที่จอง"
        '
        'txtReserveNote
        '
        Me.txtReserveNote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReserveNote.Location = New System.Drawing.Point(495, 123)
        Me.txtReserveNote.Multiline = True
        Me.txtReserveNote.Name = "txtReserveNote"
        Me.txtReserveNote.Size = New System.Drawing.Size(264, 120)
        Me.txtReserveNote.TabIndex = 11
        '
        'lblReserveNote
        '
        Me.lblReserveNote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblReserveNote.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveNote.Location = New System.Drawing.Point(415, 123)
        Me.lblReserveNote.Name = "lblReserveNote"
        Me.lblReserveNote.Size = New System.Drawing.Size(72, 24)
        Me.lblReserveNote.TabIndex = 50
        Me.lblReserveNote.Text = "หมายเหตุ"
        Me.lblReserveNote.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustomerLastName
        '
        Me.lblCustomerLastName.ForeColor = System.Drawing.Color.Navy
        Me.lblCustomerLastName.Location = New System.Drawing.Point(15, 59)
        Me.lblCustomerLastName.Name = "lblCustomerLastName"
        Me.lblCustomerLastName.Size = New System.Drawing.Size(112, 24)
        Me.lblCustomerLastName.TabIndex = 48
        Me.lblCustomerLastName.Text = "นามสกุล"
        '
        'txtCustomerLastName
        '
        Me.txtCustomerLastName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomerLastName.Location = New System.Drawing.Point(127, 59)
        Me.txtCustomerLastName.Name = "txtCustomerLastName"
        Me.txtCustomerLastName.Size = New System.Drawing.Size(272, 23)
        Me.txtCustomerLastName.TabIndex = 2
        '
        'lblCustomerFirstName
        '
        Me.lblCustomerFirstName.ForeColor = System.Drawing.Color.Navy
        Me.lblCustomerFirstName.Location = New System.Drawing.Point(15, 27)
        Me.lblCustomerFirstName.Name = "lblCustomerFirstName"
        Me.lblCustomerFirstName.Size = New System.Drawing.Size(112, 24)
        Me.lblCustomerFirstName.TabIndex = 33
        Me.lblCustomerFirstName.Text = "ชื่อ"
        '
        'txtCustomerFirstName
        '
        Me.txtCustomerFirstName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomerFirstName.Location = New System.Drawing.Point(127, 27)
        Me.txtCustomerFirstName.Name = "txtCustomerFirstName"
        Me.txtCustomerFirstName.Size = New System.Drawing.Size(272, 23)
        Me.txtCustomerFirstName.TabIndex = 1
        '
        'pnlCustomerType
        '
        Me.pnlCustomerType.Controls.Add(Me.xcmdNewMember)
        Me.pnlCustomerType.Controls.Add(Me.xcmdSearchMember)
        Me.pnlCustomerType.Controls.Add(Me.txtMemberCode)
        Me.pnlCustomerType.Controls.Add(Me.optMember)
        Me.pnlCustomerType.Controls.Add(Me.optNonMember)
        Me.pnlCustomerType.Location = New System.Drawing.Point(745, 22)
        Me.pnlCustomerType.Name = "pnlCustomerType"
        Me.pnlCustomerType.Size = New System.Drawing.Size(416, 80)
        Me.pnlCustomerType.TabIndex = 0
        Me.pnlCustomerType.Visible = False
        '
        'xcmdNewMember
        '
        Me.xcmdNewMember.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdNewMember.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdNewMember.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdNewMember.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdNewMember.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdNewMember.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdNewMember.ForeColor = System.Drawing.Color.Navy
        Me.xcmdNewMember.Location = New System.Drawing.Point(296, 40)
        Me.xcmdNewMember.Name = "xcmdNewMember"
        Me.xcmdNewMember.Size = New System.Drawing.Size(112, 32)
        Me.xcmdNewMember.TabIndex = 30
        Me.xcmdNewMember.Text = "สมาชิกใหม่"
        '
        'xcmdSearchMember
        '
        Me.xcmdSearchMember.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearchMember.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdSearchMember.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdSearchMember.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSearchMember.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSearchMember.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSearchMember.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSearchMember.Location = New System.Drawing.Point(296, 0)
        Me.xcmdSearchMember.Name = "xcmdSearchMember"
        Me.xcmdSearchMember.Size = New System.Drawing.Size(112, 32)
        Me.xcmdSearchMember.TabIndex = 29
        Me.xcmdSearchMember.Text = "สมาชิกเก่า"
        '
        'txtMemberCode
        '
        Me.txtMemberCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMemberCode.Location = New System.Drawing.Point(144, 40)
        Me.txtMemberCode.Name = "txtMemberCode"
        Me.txtMemberCode.Size = New System.Drawing.Size(144, 23)
        Me.txtMemberCode.TabIndex = 0
        '
        'optMember
        '
        Me.optMember.ForeColor = System.Drawing.Color.Navy
        Me.optMember.Location = New System.Drawing.Point(144, 16)
        Me.optMember.Name = "optMember"
        Me.optMember.Size = New System.Drawing.Size(144, 24)
        Me.optMember.TabIndex = 1
        Me.optMember.Text = "สมาชิก รหัสสมาชิก"
        '
        'optNonMember
        '
        Me.optNonMember.ForeColor = System.Drawing.Color.Navy
        Me.optNonMember.Location = New System.Drawing.Point(8, 16)
        Me.optNonMember.Name = "optNonMember"
        Me.optNonMember.Size = New System.Drawing.Size(136, 24)
        Me.optNonMember.TabIndex = 0
        Me.optNonMember.Text = "ลูกค้าทั่วไป"
        '
        'grbReserveDetail
        '
        Me.grbReserveDetail.Controls.Add(Me.lblInsertStaff)
        Me.grbReserveDetail.Controls.Add(Me.txtInsertStaff)
        Me.grbReserveDetail.Controls.Add(Me.lblInsertDate)
        Me.grbReserveDetail.Controls.Add(Me.txtInsertDate)
        Me.grbReserveDetail.Controls.Add(Me.lblTableName)
        Me.grbReserveDetail.Controls.Add(Me.txtTableName)
        Me.grbReserveDetail.Controls.Add(Me.lblNoCustomer)
        Me.grbReserveDetail.Controls.Add(Me.txtNoCustomer)
        Me.grbReserveDetail.Controls.Add(Me.cboReserveMinute)
        Me.grbReserveDetail.Controls.Add(Me.lblNothing1)
        Me.grbReserveDetail.Controls.Add(Me.cboReserveHour)
        Me.grbReserveDetail.Controls.Add(Me.lblReserveTime)
        Me.grbReserveDetail.Controls.Add(Me.cboReserveTimeTable)
        Me.grbReserveDetail.Controls.Add(Me.lblReserveTimeTable)
        Me.grbReserveDetail.Controls.Add(Me.pnlCustomerType)
        Me.grbReserveDetail.Controls.Add(Me.lblReserveTelephone)
        Me.grbReserveDetail.Controls.Add(Me.txtReserveTelephone)
        Me.grbReserveDetail.Controls.Add(Me.lblCustomerLastName)
        Me.grbReserveDetail.Controls.Add(Me.txtCustomerLastName)
        Me.grbReserveDetail.Controls.Add(Me.lblCustomerFirstName)
        Me.grbReserveDetail.Controls.Add(Me.txtCustomerFirstName)
        Me.grbReserveDetail.Controls.Add(Me.lblReserveDate)
        Me.grbReserveDetail.Controls.Add(Me.dtpReserveDate)
        Me.grbReserveDetail.Controls.Add(Me.txtReserveNote)
        Me.grbReserveDetail.Controls.Add(Me.lblReserveNote)
        Me.grbReserveDetail.Controls.Add(Me.xcmdSearchTableName)
        Me.grbReserveDetail.Controls.Add(Me.xcmdDecreaseNoOfCustomer)
        Me.grbReserveDetail.Controls.Add(Me.xcmdIncreaseNoOfCustomer)
        Me.grbReserveDetail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grbReserveDetail.Location = New System.Drawing.Point(8, 8)
        Me.grbReserveDetail.Name = "grbReserveDetail"
        Me.grbReserveDetail.Size = New System.Drawing.Size(784, 304)
        Me.grbReserveDetail.TabIndex = 0
        Me.grbReserveDetail.TabStop = False
        Me.grbReserveDetail.Text = "รายละเอียดการจอง"
        '
        'lblInsertStaff
        '
        Me.lblInsertStaff.ForeColor = System.Drawing.Color.Navy
        Me.lblInsertStaff.Location = New System.Drawing.Point(391, 259)
        Me.lblInsertStaff.Name = "lblInsertStaff"
        Me.lblInsertStaff.Size = New System.Drawing.Size(96, 24)
        Me.lblInsertStaff.TabIndex = 74
        Me.lblInsertStaff.Text = "ผู้ทำการจอง"
        Me.lblInsertStaff.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtInsertStaff
        '
        Me.txtInsertStaff.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInsertStaff.Location = New System.Drawing.Point(495, 259)
        Me.txtInsertStaff.Name = "txtInsertStaff"
        Me.txtInsertStaff.ReadOnly = True
        Me.txtInsertStaff.Size = New System.Drawing.Size(264, 23)
        Me.txtInsertStaff.TabIndex = 13
        '
        'lblInsertDate
        '
        Me.lblInsertDate.ForeColor = System.Drawing.Color.Navy
        Me.lblInsertDate.Location = New System.Drawing.Point(15, 259)
        Me.lblInsertDate.Name = "lblInsertDate"
        Me.lblInsertDate.Size = New System.Drawing.Size(112, 24)
        Me.lblInsertDate.TabIndex = 72
        Me.lblInsertDate.Text = "วันที่ทำการจอง"
        '
        'txtInsertDate
        '
        Me.txtInsertDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInsertDate.Location = New System.Drawing.Point(127, 259)
        Me.txtInsertDate.Name = "txtInsertDate"
        Me.txtInsertDate.ReadOnly = True
        Me.txtInsertDate.Size = New System.Drawing.Size(168, 23)
        Me.txtInsertDate.TabIndex = 12
        '
        'lblTableName
        '
        Me.lblTableName.ForeColor = System.Drawing.Color.Navy
        Me.lblTableName.Location = New System.Drawing.Point(15, 227)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(112, 24)
        Me.lblTableName.TabIndex = 70
        Me.lblTableName.Text = "โต๊ะที่จอง"
        '
        'txtTableName
        '
        Me.txtTableName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableName.Location = New System.Drawing.Point(127, 227)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(168, 23)
        Me.txtTableName.TabIndex = 8
        '
        'lblNoCustomer
        '
        Me.lblNoCustomer.ForeColor = System.Drawing.Color.Navy
        Me.lblNoCustomer.Location = New System.Drawing.Point(15, 195)
        Me.lblNoCustomer.Name = "lblNoCustomer"
        Me.lblNoCustomer.Size = New System.Drawing.Size(112, 24)
        Me.lblNoCustomer.TabIndex = 68
        Me.lblNoCustomer.Text = "จำนวนลูกค้า"
        '
        'txtNoCustomer
        '
        Me.txtNoCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoCustomer.Location = New System.Drawing.Point(127, 195)
        Me.txtNoCustomer.Name = "txtNoCustomer"
        Me.txtNoCustomer.Size = New System.Drawing.Size(104, 23)
        Me.txtNoCustomer.TabIndex = 7
        '
        'cboReserveMinute
        '
        Me.cboReserveMinute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveMinute.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboReserveMinute.Location = New System.Drawing.Point(223, 155)
        Me.cboReserveMinute.Name = "cboReserveMinute"
        Me.cboReserveMinute.Size = New System.Drawing.Size(72, 24)
        Me.cboReserveMinute.TabIndex = 6
        '
        'lblNothing1
        '
        Me.lblNothing1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNothing1.Location = New System.Drawing.Point(207, 155)
        Me.lblNothing1.Name = "lblNothing1"
        Me.lblNothing1.Size = New System.Drawing.Size(16, 24)
        Me.lblNothing1.TabIndex = 66
        Me.lblNothing1.Text = ":"
        '
        'cboReserveHour
        '
        Me.cboReserveHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboReserveHour.Location = New System.Drawing.Point(127, 155)
        Me.cboReserveHour.Name = "cboReserveHour"
        Me.cboReserveHour.Size = New System.Drawing.Size(72, 24)
        Me.cboReserveHour.TabIndex = 5
        '
        'lblReserveTime
        '
        Me.lblReserveTime.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveTime.Location = New System.Drawing.Point(15, 155)
        Me.lblReserveTime.Name = "lblReserveTime"
        Me.lblReserveTime.Size = New System.Drawing.Size(112, 24)
        Me.lblReserveTime.TabIndex = 64
        Me.lblReserveTime.Text = "เวลาที่จอง"
        '
        'cboReserveTimeTable
        '
        Me.cboReserveTimeTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReserveTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboReserveTimeTable.Location = New System.Drawing.Point(127, 123)
        Me.cboReserveTimeTable.Name = "cboReserveTimeTable"
        Me.cboReserveTimeTable.Size = New System.Drawing.Size(272, 24)
        Me.cboReserveTimeTable.TabIndex = 4
        '
        'lblReserveTimeTable
        '
        Me.lblReserveTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.lblReserveTimeTable.Location = New System.Drawing.Point(15, 123)
        Me.lblReserveTimeTable.Name = "lblReserveTimeTable"
        Me.lblReserveTimeTable.Size = New System.Drawing.Size(112, 24)
        Me.lblReserveTimeTable.TabIndex = 62
        Me.lblReserveTimeTable.Text = "รอบเวลาที่จอง"
        '
        'xcmdSearchTableName
        '
        Me.xcmdSearchTableName.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearchTableName.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdSearchTableName.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdSearchTableName.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSearchTableName.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSearchTableName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSearchTableName.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSearchTableName.Location = New System.Drawing.Point(303, 219)
        Me.xcmdSearchTableName.Name = "xcmdSearchTableName"
        Me.xcmdSearchTableName.Size = New System.Drawing.Size(48, 32)
        Me.xcmdSearchTableName.TabIndex = 9
        Me.xcmdSearchTableName.Text = "..."
        '
        'xcmdDecreaseNoOfCustomer
        '
        Me.xcmdDecreaseNoOfCustomer.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdDecreaseNoOfCustomer.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdDecreaseNoOfCustomer.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdDecreaseNoOfCustomer.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdDecreaseNoOfCustomer.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdDecreaseNoOfCustomer.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdDecreaseNoOfCustomer.ForeColor = System.Drawing.Color.Navy
        Me.xcmdDecreaseNoOfCustomer.Location = New System.Drawing.Point(303, 187)
        Me.xcmdDecreaseNoOfCustomer.Name = "xcmdDecreaseNoOfCustomer"
        Me.xcmdDecreaseNoOfCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xcmdDecreaseNoOfCustomer.Size = New System.Drawing.Size(48, 32)
        Me.xcmdDecreaseNoOfCustomer.TabIndex = 7
        Me.xcmdDecreaseNoOfCustomer.Text = "-"
        '
        'xcmdIncreaseNoOfCustomer
        '
        Me.xcmdIncreaseNoOfCustomer.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdIncreaseNoOfCustomer.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdIncreaseNoOfCustomer.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdIncreaseNoOfCustomer.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdIncreaseNoOfCustomer.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdIncreaseNoOfCustomer.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdIncreaseNoOfCustomer.ForeColor = System.Drawing.Color.Navy
        Me.xcmdIncreaseNoOfCustomer.Location = New System.Drawing.Point(247, 187)
        Me.xcmdIncreaseNoOfCustomer.Name = "xcmdIncreaseNoOfCustomer"
        Me.xcmdIncreaseNoOfCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xcmdIncreaseNoOfCustomer.Size = New System.Drawing.Size(48, 32)
        Me.xcmdIncreaseNoOfCustomer.TabIndex = 6
        Me.xcmdIncreaseNoOfCustomer.Text = "+"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(457, 332)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(128, 41)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'xcmdSubmitReserve
        '
        Me.xcmdSubmitReserve.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitReserve.BtnShape = MyXPButton.emunType.BtnShape.Style_XP
        Me.xcmdSubmitReserve.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdSubmitReserve.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSubmitReserve.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSubmitReserve.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSubmitReserve.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitReserve.Location = New System.Drawing.Point(217, 332)
        Me.xcmdSubmitReserve.Name = "xcmdSubmitReserve"
        Me.xcmdSubmitReserve.Size = New System.Drawing.Size(128, 41)
        Me.xcmdSubmitReserve.TabIndex = 1
        Me.xcmdSubmitReserve.Text = "ตกลง"
        '
        'frmReserveDetail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 17)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(802, 389)
        Me.Controls.Add(Me.xcmdSubmitReserve)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.grbReserveDetail)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReserveDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "รายละเอียดของการจอง"
        Me.pnlCustomerType.ResumeLayout(False)
        Me.pnlCustomerType.PerformLayout()
        Me.grbReserveDetail.ResumeLayout(False)
        Me.grbReserveDetail.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
