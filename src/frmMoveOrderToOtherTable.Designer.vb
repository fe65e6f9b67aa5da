<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveOrderToOtherTable
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoveOrderToOtherTable))
        Me.lblReturnOrderNote = New System.Windows.Forms.Label()
        Me.lblForReturnOrder = New System.Windows.Forms.Label()
        Me.chkPrintChangeOrder = New System.Windows.Forms.CheckBox()
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.picHeader = New System.Windows.Forms.PictureBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.xcmdSubmitMoveOrder = New MyXPButton.MyXPButton()
        Me.xcmdCancel = New MyXPButton.MyXPButton()
        Me.xcmdMoveOrderAllBack = New MyXPButton.MyXPButton()
        Me.xcmdMoveAllOrderTo = New MyXPButton.MyXPButton()
        Me.txtMoveOrderToTable = New System.Windows.Forms.Label()
        Me.lblMoveOrderTo = New System.Windows.Forms.Label()
        Me.txtMoveOrderFromTable = New System.Windows.Forms.Label()
        Me.lblMoveOrderFrom = New System.Windows.Forms.Label()
        Me.xptMoveOrderFrom = New XPTable.Models.Table()
        Me.cmlMoveFromTable = New XPTable.Models.ColumnModel()
        Me.txtColFromNo = New XPTable.Models.TextColumn()
        Me.txtColMoveFromOrderName = New XPTable.Models.TextColumn()
        Me.txtColMoveFromOrderAmount = New XPTable.Models.TextColumn()
        Me.cmdColMoveOrderFrom = New XPTable.Models.ButtonColumn()
        Me.tmlMoveFromTable = New XPTable.Models.TableModel()
        Me.cmlMoveToTable = New XPTable.Models.ColumnModel()
        Me.cmdColMoveOrderTo = New XPTable.Models.ButtonColumn()
        Me.txtColTo = New XPTable.Models.TextColumn()
        Me.txtColMoveToOrderName = New XPTable.Models.TextColumn()
        Me.txtColMoveToOrderAmount = New XPTable.Models.TextColumn()
        Me.tmlMoveToTable = New XPTable.Models.TableModel()
        Me.xptMoveOrderTo = New XPTable.Models.Table()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptMoveOrderFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptMoveOrderTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblReturnOrderNote
        '
        Me.lblReturnOrderNote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReturnOrderNote.ForeColor = System.Drawing.Color.Navy
        Me.lblReturnOrderNote.Location = New System.Drawing.Point(66, 574)
        Me.lblReturnOrderNote.Name = "lblReturnOrderNote"
        Me.lblReturnOrderNote.Size = New System.Drawing.Size(264, 24)
        Me.lblReturnOrderNote.TabIndex = 13
        Me.lblReturnOrderNote.Text = "สินค้าที่มีการคืนสินค้า ไม่สามารถให้ย้ายรายการได้"
        '
        'lblForReturnOrder
        '
        Me.lblForReturnOrder.BackColor = System.Drawing.Color.Red
        Me.lblForReturnOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblForReturnOrder.Location = New System.Drawing.Point(23, 574)
        Me.lblForReturnOrder.Name = "lblForReturnOrder"
        Me.lblForReturnOrder.Size = New System.Drawing.Size(32, 16)
        Me.lblForReturnOrder.TabIndex = 14
        '
        'chkPrintChangeOrder
        '
        Me.chkPrintChangeOrder.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintChangeOrder.ForeColor = System.Drawing.Color.Navy
        Me.chkPrintChangeOrder.Location = New System.Drawing.Point(26, 601)
        Me.chkPrintChangeOrder.Name = "chkPrintChangeOrder"
        Me.chkPrintChangeOrder.Size = New System.Drawing.Size(197, 24)
        Me.chkPrintChangeOrder.TabIndex = 43
        Me.chkPrintChangeOrder.Text = "พิมพ์รายการที่ย้าย"
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(255, 225, 155)
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(255, 165, 78)
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(0, 0, 0)
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(175, 210, 255)
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(227, 239, 255)
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(955, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Rounded
        Me.pnlHeader.TabIndex = 44
        Me.pnlHeader.TextAntialias = True
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(24, 8)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 47
        Me.picHeader.TabStop = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(100, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(192, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ย้ายรายการของโต๊ะ"
        '
        'xcmdSubmitMoveOrder
        '
        Me.xcmdSubmitMoveOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitMoveOrder.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSubmitMoveOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmitMoveOrder.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdSubmitMoveOrder.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdSubmitMoveOrder.ButtonColorB = System.Drawing.Color.FromArgb(192, 192, 255)
        Me.xcmdSubmitMoveOrder.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSubmitMoveOrder.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitMoveOrder.Image = CType(resources.GetObject("xcmdSubmitMoveOrder.Image"), System.Drawing.Image)
        Me.xcmdSubmitMoveOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSubmitMoveOrder.Location = New System.Drawing.Point(319, 574)
        Me.xcmdSubmitMoveOrder.Name = "xcmdSubmitMoveOrder"
        Me.xcmdSubmitMoveOrder.Size = New System.Drawing.Size(157, 54)
        Me.xcmdSubmitMoveOrder.TabIndex = 48
        Me.xcmdSubmitMoveOrder.Text = "OK"
        Me.xcmdSubmitMoveOrder.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(526, 574)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 49
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'xcmdMoveOrderAllBack
        '
        Me.xcmdMoveOrderAllBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdMoveOrderAllBack.BackColor = System.Drawing.Color.Transparent
        Me.xcmdMoveOrderAllBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdMoveOrderAllBack.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdMoveOrderAllBack.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdMoveOrderAllBack.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdMoveOrderAllBack.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdMoveOrderAllBack.ForeColor = System.Drawing.Color.Navy
        Me.xcmdMoveOrderAllBack.Image = CType(resources.GetObject("xcmdMoveOrderAllBack.Image"), System.Drawing.Image)
        Me.xcmdMoveOrderAllBack.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.xcmdMoveOrderAllBack.Location = New System.Drawing.Point(434, 366)
        Me.xcmdMoveOrderAllBack.Name = "xcmdMoveOrderAllBack"
        Me.xcmdMoveOrderAllBack.Size = New System.Drawing.Size(84, 76)
        Me.xcmdMoveOrderAllBack.TabIndex = 104
        Me.xcmdMoveOrderAllBack.Text = "Move all"
        Me.xcmdMoveOrderAllBack.UseVisualStyleBackColor = False
        '
        'xcmdMoveAllOrderTo
        '
        Me.xcmdMoveAllOrderTo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdMoveAllOrderTo.BackColor = System.Drawing.Color.Transparent
        Me.xcmdMoveAllOrderTo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdMoveAllOrderTo.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdMoveAllOrderTo.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdMoveAllOrderTo.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdMoveAllOrderTo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdMoveAllOrderTo.ForeColor = System.Drawing.Color.Navy
        Me.xcmdMoveAllOrderTo.Image = CType(resources.GetObject("xcmdMoveAllOrderTo.Image"), System.Drawing.Image)
        Me.xcmdMoveAllOrderTo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.xcmdMoveAllOrderTo.Location = New System.Drawing.Point(434, 199)
        Me.xcmdMoveAllOrderTo.Name = "xcmdMoveAllOrderTo"
        Me.xcmdMoveAllOrderTo.Size = New System.Drawing.Size(84, 76)
        Me.xcmdMoveAllOrderTo.TabIndex = 103
        Me.xcmdMoveAllOrderTo.Text = "Move all"
        Me.xcmdMoveAllOrderTo.UseVisualStyleBackColor = False
        '
        'txtMoveOrderToTable
        '
        Me.txtMoveOrderToTable.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.txtMoveOrderToTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMoveOrderToTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMoveOrderToTable.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.txtMoveOrderToTable.Location = New System.Drawing.Point(662, 83)
        Me.txtMoveOrderToTable.Name = "txtMoveOrderToTable"
        Me.txtMoveOrderToTable.Size = New System.Drawing.Size(257, 31)
        Me.txtMoveOrderToTable.TabIndex = 106
        Me.txtMoveOrderToTable.Text = "---"
        Me.txtMoveOrderToTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMoveOrderTo
        '
        Me.lblMoveOrderTo.AutoSize = True
        Me.lblMoveOrderTo.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMoveOrderTo.ForeColor = System.Drawing.Color.Navy
        Me.lblMoveOrderTo.Location = New System.Drawing.Point(520, 87)
        Me.lblMoveOrderTo.Name = "lblMoveOrderTo"
        Me.lblMoveOrderTo.Size = New System.Drawing.Size(136, 23)
        Me.lblMoveOrderTo.TabIndex = 105
        Me.lblMoveOrderTo.Text = "โต๊ะปลายทาง :"
        '
        'txtMoveOrderFromTable
        '
        Me.txtMoveOrderFromTable.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.txtMoveOrderFromTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMoveOrderFromTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMoveOrderFromTable.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.txtMoveOrderFromTable.Location = New System.Drawing.Point(134, 83)
        Me.txtMoveOrderFromTable.Name = "txtMoveOrderFromTable"
        Me.txtMoveOrderFromTable.Size = New System.Drawing.Size(271, 31)
        Me.txtMoveOrderFromTable.TabIndex = 108
        Me.txtMoveOrderFromTable.Text = "---"
        Me.txtMoveOrderFromTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMoveOrderFrom
        '
        Me.lblMoveOrderFrom.AutoSize = True
        Me.lblMoveOrderFrom.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMoveOrderFrom.ForeColor = System.Drawing.Color.Navy
        Me.lblMoveOrderFrom.Location = New System.Drawing.Point(14, 87)
        Me.lblMoveOrderFrom.Name = "lblMoveOrderFrom"
        Me.lblMoveOrderFrom.Size = New System.Drawing.Size(114, 23)
        Me.lblMoveOrderFrom.TabIndex = 107
        Me.lblMoveOrderFrom.Text = "โต๊ะต้นทาง :"
        '
        'xptMoveOrderFrom
        '
        Me.xptMoveOrderFrom.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptMoveOrderFrom.ColumnModel = Me.cmlMoveFromTable
        Me.xptMoveOrderFrom.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMoveOrderFrom.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.xptMoveOrderFrom.FullRowSelect = True
        Me.xptMoveOrderFrom.GridColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.xptMoveOrderFrom.GridLines = XPTable.Models.GridLines.Both
        Me.xptMoveOrderFrom.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptMoveOrderFrom.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMoveOrderFrom.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptMoveOrderFrom.Location = New System.Drawing.Point(18, 133)
        Me.xptMoveOrderFrom.Name = "xptMoveOrderFrom"
        Me.xptMoveOrderFrom.NoItemsText = ""
        Me.xptMoveOrderFrom.Size = New System.Drawing.Size(410, 427)
        Me.xptMoveOrderFrom.TabIndex = 109
        Me.xptMoveOrderFrom.TableModel = Me.tmlMoveFromTable
        Me.xptMoveOrderFrom.Text = "table1"
        '
        'cmlMoveFromTable
        '
        Me.cmlMoveFromTable.Columns.AddRange(New XPTable.Models.Column() {Me.txtColFromNo, Me.txtColMoveFromOrderName, Me.txtColMoveFromOrderAmount, Me.cmdColMoveOrderFrom})
        Me.cmlMoveFromTable.HeaderHeight = 30
        '
        'txtColFromNo
        '
        Me.txtColFromNo.Editable = False
        Me.txtColFromNo.Text = "#"
        Me.txtColFromNo.Width = 30
        '
        'txtColMoveFromOrderName
        '
        Me.txtColMoveFromOrderName.Editable = False
        Me.txtColMoveFromOrderName.Text = "รายการ"
        Me.txtColMoveFromOrderName.Width = 200
        '
        'txtColMoveFromOrderAmount
        '
        Me.txtColMoveFromOrderAmount.Editable = False
        Me.txtColMoveFromOrderAmount.Text = "จำนวน"
        Me.txtColMoveFromOrderAmount.Width = 80
        '
        'cmdColMoveOrderFrom
        '
        Me.cmdColMoveOrderFrom.Text = "ย้าย"
        Me.cmdColMoveOrderFrom.Width = 60
        '
        'tmlMoveFromTable
        '
        Me.tmlMoveFromTable.RowHeight = 36
        '
        'cmlMoveToTable
        '
        Me.cmlMoveToTable.Columns.AddRange(New XPTable.Models.Column() {Me.cmdColMoveOrderTo, Me.txtColTo, Me.txtColMoveToOrderName, Me.txtColMoveToOrderAmount})
        Me.cmlMoveToTable.HeaderHeight = 30
        '
        'cmdColMoveOrderTo
        '
        Me.cmdColMoveOrderTo.Text = "ย้าย"
        Me.cmdColMoveOrderTo.Width = 60
        '
        'txtColTo
        '
        Me.txtColTo.Editable = False
        Me.txtColTo.Text = "#"
        Me.txtColTo.Width = 30
        '
        'txtColMoveToOrderName
        '
        Me.txtColMoveToOrderName.Editable = False
        Me.txtColMoveToOrderName.Text = "รายการ"
        Me.txtColMoveToOrderName.Width = 200
        '
        'txtColMoveToOrderAmount
        '
        Me.txtColMoveToOrderAmount.Editable = False
        Me.txtColMoveToOrderAmount.Text = "จำนวน"
        Me.txtColMoveToOrderAmount.Width = 80
        '
        'tmlMoveToTable
        '
        Me.tmlMoveToTable.RowHeight = 36
        '
        'xptMoveOrderTo
        '
        Me.xptMoveOrderTo.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptMoveOrderTo.ColumnModel = Me.cmlMoveToTable
        Me.xptMoveOrderTo.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMoveOrderTo.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.xptMoveOrderTo.FullRowSelect = True
        Me.xptMoveOrderTo.GridColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.xptMoveOrderTo.GridLines = XPTable.Models.GridLines.Both
        Me.xptMoveOrderTo.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptMoveOrderTo.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMoveOrderTo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptMoveOrderTo.Location = New System.Drawing.Point(524, 133)
        Me.xptMoveOrderTo.Name = "xptMoveOrderTo"
        Me.xptMoveOrderTo.NoItemsText = ""
        Me.xptMoveOrderTo.Size = New System.Drawing.Size(410, 427)
        Me.xptMoveOrderTo.TabIndex = 110
        Me.xptMoveOrderTo.TableModel = Me.tmlMoveToTable
        Me.xptMoveOrderTo.Text = "table1"
        '
        'frmMoveOrderToOtherTable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(955, 645)
        Me.Controls.Add(Me.xcmdSubmitMoveOrder)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.txtMoveOrderFromTable)
        Me.Controls.Add(Me.lblMoveOrderFrom)
        Me.Controls.Add(Me.txtMoveOrderToTable)
        Me.Controls.Add(Me.lblMoveOrderTo)
        Me.Controls.Add(Me.xcmdMoveOrderAllBack)
        Me.Controls.Add(Me.xcmdMoveAllOrderTo)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.chkPrintChangeOrder)
        Me.Controls.Add(Me.lblForReturnOrder)
        Me.Controls.Add(Me.lblReturnOrderNote)
        Me.Controls.Add(Me.xptMoveOrderTo)
        Me.Controls.Add(Me.xptMoveOrderFrom)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveOrderToOtherTable"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ย้ายรายการระหว่างโต๊ะ"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptMoveOrderFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptMoveOrderTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblForReturnOrder As System.Windows.Forms.Label
    Friend WithEvents lblReturnOrderNote As System.Windows.Forms.Label
    Friend WithEvents chkPrintChangeOrder As System.Windows.Forms.CheckBox
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdMoveOrderAllBack As MyXPButton.MyXPButton
    Friend WithEvents xcmdMoveAllOrderTo As MyXPButton.MyXPButton
    Friend WithEvents txtMoveOrderToTable As System.Windows.Forms.Label
    Friend WithEvents lblMoveOrderTo As System.Windows.Forms.Label
    Friend WithEvents txtMoveOrderFromTable As System.Windows.Forms.Label
    Friend WithEvents lblMoveOrderFrom As System.Windows.Forms.Label
    Friend WithEvents xcmdSubmitMoveOrder As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xptMoveOrderFrom As XPTable.Models.Table
    Friend WithEvents cmlMoveFromTable As XPTable.Models.ColumnModel
    Friend WithEvents tmlMoveFromTable As XPTable.Models.TableModel
    Friend WithEvents cmlMoveToTable As XPTable.Models.ColumnModel
    Friend WithEvents tmlMoveToTable As XPTable.Models.TableModel
    Friend WithEvents xptMoveOrderTo As XPTable.Models.Table
    Friend WithEvents txtColFromNo As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveFromOrderName As XPTable.Models.TextColumn
    Friend WithEvents cmdColMoveOrderFrom As XPTable.Models.ButtonColumn
    Friend WithEvents txtColMoveFromOrderAmount As XPTable.Models.TextColumn
    Friend WithEvents txtColTo As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveToOrderName As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveToOrderAmount As XPTable.Models.TextColumn
    Friend WithEvents cmdColMoveOrderTo As XPTable.Models.ButtonColumn
End Class
