<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetReserveRoundTimeTable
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cboStartHour As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents cboStartMinute As System.Windows.Forms.ComboBox
    Friend WithEvents cboEndMinute As System.Windows.Forms.ComboBox
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents cboEndHour As System.Windows.Forms.ComboBox
    Friend WithEvents txtTimeTableName As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeTableEndTime As System.Windows.Forms.Label
    Friend WithEvents xcmdUpdateTimeTable As MyXPButton.MyXPButton
    Friend WithEvents lblTimeTableTime As System.Windows.Forms.Label
    Friend WithEvents lblTimeTableName As System.Windows.Forms.Label
    Friend WithEvents xcmdClose As MyXPButton.MyXPButton
    Friend WithEvents lvwDisplayTimeTable As System.Windows.Forms.ListView
    Friend WithEvents xcmdEditTimeTable As MyXPButton.MyXPButton
    Friend WithEvents xcmdDeleteTimeTable As MyXPButton.MyXPButton
    Friend WithEvents xcmdAddTimeTable As MyXPButton.MyXPButton
    Friend WithEvents chdNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTimeTableName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStartTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdEndTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents grbAddEditReserveTimeTable As System.Windows.Forms.GroupBox
    Friend WithEvents grbDisplayReserveTimeTable As System.Windows.Forms.GroupBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTimeTableName = New System.Windows.Forms.TextBox
        Me.xcmdClose = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lvwDisplayTimeTable = New System.Windows.Forms.ListView
        Me.chdNo = New System.Windows.Forms.ColumnHeader
        Me.chdTimeTableName = New System.Windows.Forms.ColumnHeader
        Me.chdStartTime = New System.Windows.Forms.ColumnHeader
        Me.chdEndTime = New System.Windows.Forms.ColumnHeader
        Me.grbAddEditReserveTimeTable = New System.Windows.Forms.GroupBox
        Me.lblTimeTableEndTime = New System.Windows.Forms.Label
        Me.xcmdUpdateTimeTable = New MyXPButton.MyXPButton
        Me.cboEndMinute = New System.Windows.Forms.ComboBox
        Me.lblEndTime = New System.Windows.Forms.Label
        Me.cboEndHour = New System.Windows.Forms.ComboBox
        Me.cboStartMinute = New System.Windows.Forms.ComboBox
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.cboStartHour = New System.Windows.Forms.ComboBox
        Me.lblTimeTableTime = New System.Windows.Forms.Label
        Me.lblTimeTableName = New System.Windows.Forms.Label
        Me.xcmdEditTimeTable = New MyXPButton.MyXPButton
        Me.xcmdDeleteTimeTable = New MyXPButton.MyXPButton
        Me.grbDisplayReserveTimeTable = New System.Windows.Forms.GroupBox
        Me.xcmdAddTimeTable = New MyXPButton.MyXPButton
        Me.grbAddEditReserveTimeTable.SuspendLayout()
        Me.grbDisplayReserveTimeTable.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTimeTableName
        '
        Me.txtTimeTableName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtTimeTableName.Location = New System.Drawing.Point(136, 24)
        Me.txtTimeTableName.Name = "txtTimeTableName"
        Me.txtTimeTableName.Size = New System.Drawing.Size(328, 23)
        Me.txtTimeTableName.TabIndex = 0
        '
        'xcmdClose
        '
        Me.xcmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdClose.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdClose.ForeColor = System.Drawing.Color.Navy
        Me.xcmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdClose.Location = New System.Drawing.Point(488, 328)
        Me.xcmdClose.Name = "xcmdClose"
        Me.xcmdClose.Size = New System.Drawing.Size(96, 40)
        Me.xcmdClose.TabIndex = 5
        Me.xcmdClose.Text = "Cancel"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(16, 8)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(320, 40)
        Me.lblHeader.TabIndex = 87
        Me.lblHeader.Text = "กำหนดเวลารอบการจอง"
        '
        'lvwDisplayTimeTable
        '
        Me.lvwDisplayTimeTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdTimeTableName, Me.chdStartTime, Me.chdEndTime})
        Me.lvwDisplayTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.lvwDisplayTimeTable.FullRowSelect = True
        Me.lvwDisplayTimeTable.GridLines = True
        Me.lvwDisplayTimeTable.Location = New System.Drawing.Point(8, 128)
        Me.lvwDisplayTimeTable.MultiSelect = False
        Me.lvwDisplayTimeTable.Name = "lvwDisplayTimeTable"
        Me.lvwDisplayTimeTable.Size = New System.Drawing.Size(576, 184)
        Me.lvwDisplayTimeTable.TabIndex = 1
        Me.lvwDisplayTimeTable.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayTimeTable.View = System.Windows.Forms.View.Details
        '
        'chdNo
        '
        Me.chdNo.Text = ""
        Me.chdNo.Width = 25
        '
        'chdTimeTableName
        '
        Me.chdTimeTableName.Text = "Time Table Name"
        Me.chdTimeTableName.Width = 299
        '
        'chdStartTime
        '
        Me.chdStartTime.Text = "StartTime"
        Me.chdStartTime.Width = 100
        '
        'chdEndTime
        '
        Me.chdEndTime.Text = "EndTime"
        Me.chdEndTime.Width = 100
        '
        'grbAddEditReserveTimeTable
        '
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.lblTimeTableEndTime)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.xcmdUpdateTimeTable)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.cboEndMinute)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.lblEndTime)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.cboEndHour)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.cboStartMinute)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.lblStartTime)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.cboStartHour)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.lblTimeTableTime)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.lblTimeTableName)
        Me.grbAddEditReserveTimeTable.Controls.Add(Me.txtTimeTableName)
        Me.grbAddEditReserveTimeTable.Location = New System.Drawing.Point(8, 16)
        Me.grbAddEditReserveTimeTable.Name = "grbAddEditReserveTimeTable"
        Me.grbAddEditReserveTimeTable.Size = New System.Drawing.Size(584, 104)
        Me.grbAddEditReserveTimeTable.TabIndex = 0
        Me.grbAddEditReserveTimeTable.TabStop = False
        '
        'lblTimeTableEndTime
        '
        Me.lblTimeTableEndTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTimeTableEndTime.ForeColor = System.Drawing.Color.Navy
        Me.lblTimeTableEndTime.Location = New System.Drawing.Point(288, 64)
        Me.lblTimeTableEndTime.Name = "lblTimeTableEndTime"
        Me.lblTimeTableEndTime.Size = New System.Drawing.Size(32, 24)
        Me.lblTimeTableEndTime.TabIndex = 95
        Me.lblTimeTableEndTime.Text = "ถึง"
        '
        'xcmdUpdateTimeTable
        '
        Me.xcmdUpdateTimeTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdUpdateTimeTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdUpdateTimeTable.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdUpdateTimeTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdUpdateTimeTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdUpdateTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdUpdateTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdUpdateTimeTable.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdUpdateTimeTable.Location = New System.Drawing.Point(472, 48)
        Me.xcmdUpdateTimeTable.Name = "xcmdUpdateTimeTable"
        Me.xcmdUpdateTimeTable.Size = New System.Drawing.Size(96, 40)
        Me.xcmdUpdateTimeTable.TabIndex = 5
        Me.xcmdUpdateTimeTable.Text = "Update"
        '
        'cboEndMinute
        '
        Me.cboEndMinute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndMinute.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cboEndMinute.Location = New System.Drawing.Point(400, 64)
        Me.cboEndMinute.Name = "cboEndMinute"
        Me.cboEndMinute.Size = New System.Drawing.Size(64, 24)
        Me.cboEndMinute.TabIndex = 4
        '
        'lblEndTime
        '
        Me.lblEndTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblEndTime.Location = New System.Drawing.Point(384, 64)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(16, 24)
        Me.lblEndTime.TabIndex = 92
        Me.lblEndTime.Text = ":"
        '
        'cboEndHour
        '
        Me.cboEndHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cboEndHour.Location = New System.Drawing.Point(320, 64)
        Me.cboEndHour.Name = "cboEndHour"
        Me.cboEndHour.Size = New System.Drawing.Size(64, 24)
        Me.cboEndHour.TabIndex = 3
        '
        'cboStartMinute
        '
        Me.cboStartMinute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartMinute.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cboStartMinute.Location = New System.Drawing.Point(216, 64)
        Me.cboStartMinute.Name = "cboStartMinute"
        Me.cboStartMinute.Size = New System.Drawing.Size(64, 24)
        Me.cboStartMinute.TabIndex = 2
        '
        'lblStartTime
        '
        Me.lblStartTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblStartTime.Location = New System.Drawing.Point(200, 64)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(16, 24)
        Me.lblStartTime.TabIndex = 89
        Me.lblStartTime.Text = ":"
        '
        'cboStartHour
        '
        Me.cboStartHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cboStartHour.Location = New System.Drawing.Point(136, 64)
        Me.cboStartHour.Name = "cboStartHour"
        Me.cboStartHour.Size = New System.Drawing.Size(64, 24)
        Me.cboStartHour.TabIndex = 1
        '
        'lblTimeTableTime
        '
        Me.lblTimeTableTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTimeTableTime.ForeColor = System.Drawing.Color.Navy
        Me.lblTimeTableTime.Location = New System.Drawing.Point(8, 64)
        Me.lblTimeTableTime.Name = "lblTimeTableTime"
        Me.lblTimeTableTime.Size = New System.Drawing.Size(128, 24)
        Me.lblTimeTableTime.TabIndex = 87
        Me.lblTimeTableTime.Text = "เวลารอบการจอง"
        '
        'lblTimeTableName
        '
        Me.lblTimeTableName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTimeTableName.ForeColor = System.Drawing.Color.Navy
        Me.lblTimeTableName.Location = New System.Drawing.Point(8, 24)
        Me.lblTimeTableName.Name = "lblTimeTableName"
        Me.lblTimeTableName.Size = New System.Drawing.Size(128, 24)
        Me.lblTimeTableName.TabIndex = 85
        Me.lblTimeTableName.Text = "ชื่อรอบ"
        '
        'xcmdEditTimeTable
        '
        Me.xcmdEditTimeTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditTimeTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEditTimeTable.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdEditTimeTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditTimeTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEditTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdEditTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditTimeTable.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdEditTimeTable.Location = New System.Drawing.Point(144, 328)
        Me.xcmdEditTimeTable.Name = "xcmdEditTimeTable"
        Me.xcmdEditTimeTable.Size = New System.Drawing.Size(96, 40)
        Me.xcmdEditTimeTable.TabIndex = 3
        Me.xcmdEditTimeTable.Text = "Edit"
        '
        'xcmdDeleteTimeTable
        '
        Me.xcmdDeleteTimeTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdDeleteTimeTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdDeleteTimeTable.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdDeleteTimeTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdDeleteTimeTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdDeleteTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdDeleteTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdDeleteTimeTable.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdDeleteTimeTable.Location = New System.Drawing.Point(272, 328)
        Me.xcmdDeleteTimeTable.Name = "xcmdDeleteTimeTable"
        Me.xcmdDeleteTimeTable.Size = New System.Drawing.Size(96, 40)
        Me.xcmdDeleteTimeTable.TabIndex = 4
        Me.xcmdDeleteTimeTable.Text = "Delete"
        '
        'grbDisplayReserveTimeTable
        '
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.grbAddEditReserveTimeTable)
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.xcmdAddTimeTable)
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.lvwDisplayTimeTable)
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.xcmdDeleteTimeTable)
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.xcmdEditTimeTable)
        Me.grbDisplayReserveTimeTable.Controls.Add(Me.xcmdClose)
        Me.grbDisplayReserveTimeTable.Location = New System.Drawing.Point(8, 40)
        Me.grbDisplayReserveTimeTable.Name = "grbDisplayReserveTimeTable"
        Me.grbDisplayReserveTimeTable.Size = New System.Drawing.Size(600, 384)
        Me.grbDisplayReserveTimeTable.TabIndex = 0
        Me.grbDisplayReserveTimeTable.TabStop = False
        '
        'xcmdAddTimeTable
        '
        Me.xcmdAddTimeTable.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdAddTimeTable.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdAddTimeTable.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdAddTimeTable.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdAddTimeTable.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdAddTimeTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdAddTimeTable.ForeColor = System.Drawing.Color.Navy
        Me.xcmdAddTimeTable.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdAddTimeTable.Location = New System.Drawing.Point(16, 328)
        Me.xcmdAddTimeTable.Name = "xcmdAddTimeTable"
        Me.xcmdAddTimeTable.Size = New System.Drawing.Size(96, 40)
        Me.xcmdAddTimeTable.TabIndex = 2
        Me.xcmdAddTimeTable.Text = "Add New"
        '
        'frmSetReserveRoundTimeTable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(618, 432)
        Me.Controls.Add(Me.grbDisplayReserveTimeTable)
        Me.Controls.Add(Me.lblHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetReserveRoundTimeTable"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "กำหนดเวลารอบของการจอง"
        Me.grbAddEditReserveTimeTable.ResumeLayout(False)
        Me.grbAddEditReserveTimeTable.PerformLayout()
        Me.grbDisplayReserveTimeTable.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
