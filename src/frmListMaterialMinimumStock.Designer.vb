<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListMaterialMinimumStock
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
    Friend WithEvents chdStockNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMaterialName As System.Windows.Forms.ColumnHeader
    Friend WithEvents xcmdRefreshData As MyXPButton.MyXPButton
    Friend WithEvents lvwDisplayMaterialAmount As System.Windows.Forms.ListView
    Friend WithEvents chdMinimumAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCurrentAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMaterialCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdClose As MyXPButton.MyXPButton
    Friend WithEvents chdUnitName As System.Windows.Forms.ColumnHeader
    Private WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Private WithEvents lblHeader As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListMaterialMinimumStock))
        Me.lvwDisplayMaterialAmount = New System.Windows.Forms.ListView()
        Me.chdStockNo = New System.Windows.Forms.ColumnHeader()
        Me.chdMaterialCode = New System.Windows.Forms.ColumnHeader()
        Me.chdMaterialName = New System.Windows.Forms.ColumnHeader()
        Me.chdMinimumAmount = New System.Windows.Forms.ColumnHeader()
        Me.chdCurrentAmount = New System.Windows.Forms.ColumnHeader()
        Me.chdUnitName = New System.Windows.Forms.ColumnHeader()
        Me.cmdClose = New MyXPButton.MyXPButton()
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.xcmdExitProgram = New MyXPButton.MyXPButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.xcmdRefreshData = New MyXPButton.MyXPButton()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwDisplayMaterialAmount
        '
        Me.lvwDisplayMaterialAmount.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdStockNo, Me.chdMaterialCode, Me.chdMaterialName, Me.chdMinimumAmount, Me.chdCurrentAmount, Me.chdUnitName})
        Me.lvwDisplayMaterialAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwDisplayMaterialAmount.ForeColor = System.Drawing.Color.Navy
        Me.lvwDisplayMaterialAmount.FullRowSelect = True
        Me.lvwDisplayMaterialAmount.GridLines = True
        Me.lvwDisplayMaterialAmount.Location = New System.Drawing.Point(9, 76)
        Me.lvwDisplayMaterialAmount.MultiSelect = False
        Me.lvwDisplayMaterialAmount.Name = "lvwDisplayMaterialAmount"
        Me.lvwDisplayMaterialAmount.Size = New System.Drawing.Size(816, 509)
        Me.lvwDisplayMaterialAmount.TabIndex = 0
        Me.lvwDisplayMaterialAmount.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayMaterialAmount.View = System.Windows.Forms.View.Details
        '
        'chdStockNo
        '
        Me.chdStockNo.Text = ""
        Me.chdStockNo.Width = 25
        '
        'chdMaterialCode
        '
        Me.chdMaterialCode.Text = "รหัสวัตถุดิบ"
        Me.chdMaterialCode.Width = 100
        '
        'chdMaterialName
        '
        Me.chdMaterialName.Text = "รายการวัตถุดิบ"
        Me.chdMaterialName.Width = 220
        '
        'chdMinimumAmount
        '
        Me.chdMinimumAmount.Text = "จำนวนที่ต่ำสุด"
        Me.chdMinimumAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdMinimumAmount.Width = 165
        '
        'chdCurrentAmount
        '
        Me.chdCurrentAmount.Text = "จำนวน ณ ปัจจุบัน"
        Me.chdCurrentAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdCurrentAmount.Width = 165
        '
        'chdUnitName
        '
        Me.chdUnitName.Text = "หน่วย"
        Me.chdUnitName.Width = 100
        '
        'cmdClose
        '
        Me.cmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.BtnShape = MyXPButton.emunType.BtnShape.Standard
        Me.cmdClose.BtnStyle = MyXPButton.emunType.XPStyle.RoundOrange
        Me.cmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.Maroon
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClose.Location = New System.Drawing.Point(332, 591)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(170, 54)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.xcmdExitProgram)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(835, 70)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Office2007
        Me.pnlHeader.TabIndex = 1
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdExitProgram
        '
        Me.xcmdExitProgram.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdExitProgram.BackColor = System.Drawing.Color.Transparent
        Me.xcmdExitProgram.BtnShape = MyXPButton.emunType.BtnShape.Standard
        Me.xcmdExitProgram.BtnStyle = MyXPButton.emunType.XPStyle.RoundOrange
        Me.xcmdExitProgram.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdExitProgram.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdExitProgram.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdExitProgram.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdExitProgram.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdExitProgram.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdExitProgram.Location = New System.Drawing.Point(646, 5)
        Me.xcmdExitProgram.Name = "xcmdExitProgram"
        Me.xcmdExitProgram.Size = New System.Drawing.Size(175, 54)
        Me.xcmdExitProgram.TabIndex = 2
        Me.xcmdExitProgram.Text = "Exit Program"
        Me.xcmdExitProgram.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(30, 13)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(368, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "วัตถุดิบที่มีค่าติดลบหรือต่ำกว่าค่าต่ำสุด"
        '
        'xcmdRefreshData
        '
        Me.xcmdRefreshData.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdRefreshData.BackColor = System.Drawing.Color.Transparent
        Me.xcmdRefreshData.BtnShape = MyXPButton.emunType.BtnShape.Standard
        Me.xcmdRefreshData.BtnStyle = MyXPButton.emunType.XPStyle.RoundBlue
        Me.xcmdRefreshData.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdRefreshData.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdRefreshData.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdRefreshData.ForeColor = System.Drawing.Color.Navy
        Me.xcmdRefreshData.Image = CType(resources.GetObject("xcmdRefreshData.Image"), System.Drawing.Image)
        Me.xcmdRefreshData.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdRefreshData.Location = New System.Drawing.Point(12, 591)
        Me.xcmdRefreshData.Name = "xcmdRefreshData"
        Me.xcmdRefreshData.Size = New System.Drawing.Size(131, 54)
        Me.xcmdRefreshData.TabIndex = 0
        Me.xcmdRefreshData.Text = "Refresh"
        Me.xcmdRefreshData.UseVisualStyleBackColor = False
        '
        'frmListMaterialMinimumStock
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(835, 645)
        Me.Controls.Add(Me.xcmdRefreshData)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.lvwDisplayMaterialAmount)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmListMaterialMinimumStock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "วัตถุดิบที่มีค่าติดลบหรือต่ำกว่าค่าต่ำสุด"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents xcmdExitProgram As MyXPButton.MyXPButton
End Class
