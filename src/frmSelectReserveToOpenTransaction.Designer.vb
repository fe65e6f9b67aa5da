<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectReserveToOpenTransaction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xcmdOpenReserveTransaction = New MyXPButton.MyXPButton
        Me.xcmdOpenNormalTransaction = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.lvwDisplayReserveList = New System.Windows.Forms.ListView
        Me.chdReserveNo = New System.Windows.Forms.ColumnHeader
        Me.chdReserveTime = New System.Windows.Forms.ColumnHeader
        Me.chdReserveName = New System.Windows.Forms.ColumnHeader
        Me.chdReserveTelephone = New System.Windows.Forms.ColumnHeader
        Me.chdNoCustomer = New System.Windows.Forms.ColumnHeader
        Me.chdReserveNote = New System.Windows.Forms.ColumnHeader
        Me.grbOpenReserveTransaction = New System.Windows.Forms.GroupBox
        Me.grbOpenNormalTransaction = New System.Windows.Forms.GroupBox
        Me.grbOpenReserveTransaction.SuspendLayout()
        Me.grbOpenNormalTransaction.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(24, 8)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(312, 24)
        Me.lblHeader.TabIndex = 59
        Me.lblHeader.Text = "กรุณาเลือกวิธีการเปิดโต๊ะสำหรับโต๊ะจอง"
        '
        'xcmdOpenReserveTransaction
        '
        Me.xcmdOpenReserveTransaction.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOpenReserveTransaction.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOpenReserveTransaction.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdOpenReserveTransaction.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdOpenReserveTransaction.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdOpenReserveTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOpenReserveTransaction.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOpenReserveTransaction.Location = New System.Drawing.Point(40, 264)
        Me.xcmdOpenReserveTransaction.Name = "xcmdOpenReserveTransaction"
        Me.xcmdOpenReserveTransaction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xcmdOpenReserveTransaction.Size = New System.Drawing.Size(240, 41)
        Me.xcmdOpenReserveTransaction.TabIndex = 1
        Me.xcmdOpenReserveTransaction.Text = "เปิดโต๊ะจากการจอง"
        '
        'xcmdOpenNormalTransaction
        '
        Me.xcmdOpenNormalTransaction.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOpenNormalTransaction.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOpenNormalTransaction.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdOpenNormalTransaction.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdOpenNormalTransaction.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdOpenNormalTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOpenNormalTransaction.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOpenNormalTransaction.Location = New System.Drawing.Point(40, 32)
        Me.xcmdOpenNormalTransaction.Name = "xcmdOpenNormalTransaction"
        Me.xcmdOpenNormalTransaction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xcmdOpenNormalTransaction.Size = New System.Drawing.Size(240, 41)
        Me.xcmdOpenNormalTransaction.TabIndex = 0
        Me.xcmdOpenNormalTransaction.Text = "เปิดโต๊ะแบบลูกค้าปกติ"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(512, 400)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xcmdCancel.Size = New System.Drawing.Size(240, 41)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'lvwDisplayReserveList
        '
        Me.lvwDisplayReserveList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdReserveNo, Me.chdReserveTime, Me.chdReserveName, Me.chdReserveTelephone, Me.chdNoCustomer, Me.chdReserveNote})
        Me.lvwDisplayReserveList.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwDisplayReserveList.FullRowSelect = True
        Me.lvwDisplayReserveList.GridLines = True
        Me.lvwDisplayReserveList.Location = New System.Drawing.Point(16, 24)
        Me.lvwDisplayReserveList.MultiSelect = False
        Me.lvwDisplayReserveList.Name = "lvwDisplayReserveList"
        Me.lvwDisplayReserveList.Size = New System.Drawing.Size(712, 232)
        Me.lvwDisplayReserveList.TabIndex = 0
        Me.lvwDisplayReserveList.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayReserveList.View = System.Windows.Forms.View.Details
        '
        'chdReserveNo
        '
        Me.chdReserveNo.Text = ""
        Me.chdReserveNo.Width = 30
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
        'grbOpenReserveTransaction
        '
        Me.grbOpenReserveTransaction.Controls.Add(Me.lvwDisplayReserveList)
        Me.grbOpenReserveTransaction.Controls.Add(Me.xcmdOpenReserveTransaction)
        Me.grbOpenReserveTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbOpenReserveTransaction.Location = New System.Drawing.Point(9, 40)
        Me.grbOpenReserveTransaction.Name = "grbOpenReserveTransaction"
        Me.grbOpenReserveTransaction.Size = New System.Drawing.Size(744, 320)
        Me.grbOpenReserveTransaction.TabIndex = 0
        Me.grbOpenReserveTransaction.TabStop = False
        Me.grbOpenReserveTransaction.Text = "เปิดโต๊ะจากรายชื่อคนจอง"
        '
        'grbOpenNormalTransaction
        '
        Me.grbOpenNormalTransaction.Controls.Add(Me.xcmdOpenNormalTransaction)
        Me.grbOpenNormalTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.grbOpenNormalTransaction.Location = New System.Drawing.Point(8, 360)
        Me.grbOpenNormalTransaction.Name = "grbOpenNormalTransaction"
        Me.grbOpenNormalTransaction.Size = New System.Drawing.Size(320, 88)
        Me.grbOpenNormalTransaction.TabIndex = 1
        Me.grbOpenNormalTransaction.TabStop = False
        Me.grbOpenNormalTransaction.Text = "เปิดโต๊ะแบบลูกค้าปกติ"
        '
        'frmSelectReserveToOpenTransaction
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 17)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(762, 464)
        Me.Controls.Add(Me.grbOpenReserveTransaction)
        Me.Controls.Add(Me.grbOpenNormalTransaction)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectReserveToOpenTransaction"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "รายละเอียดลูกค้า"
        Me.grbOpenReserveTransaction.ResumeLayout(False)
        Me.grbOpenNormalTransaction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton

    Friend WithEvents lvwDisplayReserveList As System.Windows.Forms.ListView
    Friend WithEvents chdReserveNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveTelephone As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdNoCustomer As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveNote As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdOpenReserveTransaction As MyXPButton.MyXPButton
    Friend WithEvents xcmdOpenNormalTransaction As MyXPButton.MyXPButton
    Friend WithEvents grbOpenReserveTransaction As System.Windows.Forms.GroupBox
    Friend WithEvents grbOpenNormalTransaction As System.Windows.Forms.GroupBox
End Class
