<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchTable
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

    Friend WithEvents chdNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents lvwTableName As System.Windows.Forms.ListView
    Friend WithEvents chdTableZone As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTableName As System.Windows.Forms.ColumnHeader
    Friend WithEvents grbSearchTable As System.Windows.Forms.GroupBox
    Friend WithEvents txtSearchTableName As System.Windows.Forms.TextBox
    Friend WithEvents optSearchTableName As System.Windows.Forms.RadioButton
    Friend WithEvents optBrowseTableZone As System.Windows.Forms.RadioButton
    Friend WithEvents cboTableZone As System.Windows.Forms.ComboBox
    Friend WithEvents chdTableCapacity As System.Windows.Forms.ColumnHeader

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvwTableName = New System.Windows.Forms.ListView
        Me.chdNo = New System.Windows.Forms.ColumnHeader
        Me.chdTableZone = New System.Windows.Forms.ColumnHeader
        Me.chdTableName = New System.Windows.Forms.ColumnHeader
        Me.chdTableCapacity = New System.Windows.Forms.ColumnHeader
        Me.txtSearchTableName = New System.Windows.Forms.TextBox
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.grbSearchTable = New System.Windows.Forms.GroupBox
        Me.cboTableZone = New System.Windows.Forms.ComboBox
        Me.optBrowseTableZone = New System.Windows.Forms.RadioButton
        Me.optSearchTableName = New System.Windows.Forms.RadioButton
        Me.grbSearchTable.SuspendLayout()
        Me.SuspendLayout()
        'lvwTableName
        Me.lvwTableName.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdTableZone, Me.chdTableName, Me.chdTableCapacity})
        Me.lvwTableName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwTableName.FullRowSelect = True
        Me.lvwTableName.GridLines = True
        Me.lvwTableName.Location = New System.Drawing.Point(16, 112)
        Me.lvwTableName.MultiSelect = False
        Me.lvwTableName.Name = "lvwTableName"
        Me.lvwTableName.Size = New System.Drawing.Size(488, 376)
        Me.lvwTableName.TabIndex = 1
        Me.lvwTableName.UseCompatibleStateImageBehavior = False
        Me.lvwTableName.View = System.Windows.Forms.View.Details
        'chdNo
        Me.chdNo.Text = ""
        Me.chdNo.Width = 25
        'chdTableZone
        Me.chdTableZone.Text = "โซน"
        Me.chdTableZone.Width = 159
        'chdTableName
        Me.chdTableName.Text = "โต๊ะ"
        Me.chdTableName.Width = 218
        'chdTableCapacity
        Me.chdTableCapacity.Text = "# ที่นั่ง"
        Me.chdTableCapacity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'txtSearchTableName
        Me.txtSearchTableName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtSearchTableName.Location = New System.Drawing.Point(136, 24)
        Me.txtSearchTableName.Name = "txtSearchTableName"
        Me.txtSearchTableName.Size = New System.Drawing.Size(280, 23)
        Me.txtSearchTableName.TabIndex = 0
        'xcmdCancel
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(321, 496)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(112, 41)
        Me.xcmdCancel.TabIndex = 3
        Me.xcmdCancel.Text = "ยกเลิก"
        'xcmdOk
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdOk.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Location = New System.Drawing.Point(89, 496)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(112, 41)
        Me.xcmdOk.TabIndex = 2
        Me.xcmdOk.Text = "ตกลง"
        'grbSearchTable
        Me.grbSearchTable.Controls.Add(Me.cboTableZone)
        Me.grbSearchTable.Controls.Add(Me.optBrowseTableZone)
        Me.grbSearchTable.Controls.Add(Me.optSearchTableName)
        Me.grbSearchTable.Controls.Add(Me.txtSearchTableName)
        Me.grbSearchTable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbSearchTable.Location = New System.Drawing.Point(16, 8)
        Me.grbSearchTable.Name = "grbSearchTable"
        Me.grbSearchTable.Size = New System.Drawing.Size(488, 96)
        Me.grbSearchTable.TabIndex = 0
        Me.grbSearchTable.TabStop = False
        Me.grbSearchTable.Text = "ค้นหาโต๊ะ"
        'cboTableZone
        Me.cboTableZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableZone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cboTableZone.Location = New System.Drawing.Point(136, 56)
        Me.cboTableZone.Name = "cboTableZone"
        Me.cboTableZone.Size = New System.Drawing.Size(280, 24)
        Me.cboTableZone.TabIndex = 1
        'optBrowseTableZone
        Me.optBrowseTableZone.ForeColor = System.Drawing.Color.Navy
        Me.optBrowseTableZone.Location = New System.Drawing.Point(16, 56)
        Me.optBrowseTableZone.Name = "optBrowseTableZone"
        Me.optBrowseTableZone.Size = New System.Drawing.Size(120, 24)
        Me.optBrowseTableZone.TabIndex = 30
        Me.optBrowseTableZone.Text = "เลือกจากโซน"
        'optSearchTableName
        Me.optSearchTableName.ForeColor = System.Drawing.Color.Navy
        Me.optSearchTableName.Location = New System.Drawing.Point(16, 24)
        Me.optSearchTableName.Name = "optSearchTableName"
        Me.optSearchTableName.Size = New System.Drawing.Size(120, 24)
        Me.optSearchTableName.TabIndex = 29
        Me.optSearchTableName.Text = "ชื่อโต๊ะ"
        'frmSearchTable
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(522, 552)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.lvwTableName)
        Me.Controls.Add(Me.grbSearchTable)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchTable"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ค้นหาโต๊ะ"
        Me.grbSearchTable.ResumeLayout(False)
        Me.grbSearchTable.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
End Class
