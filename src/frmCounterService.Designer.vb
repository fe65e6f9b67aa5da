<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCounterService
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grbAddOtherIncome = New System.Windows.Forms.GroupBox()
        Me.txtTestJSonInvoice = New System.Windows.Forms.TextBox()
        Me.cmdTestJSon = New MyXPButton.MyXPButton()
        Me.txtTestJsonInvoiceOrder = New System.Windows.Forms.TextBox()
        Me.lblTaxID = New System.Windows.Forms.Label()
        Me.txtTaxID = New System.Windows.Forms.TextBox()
        Me.lblInvoiceDetail = New System.Windows.Forms.Label()
        Me.xcmdSearchInvoice = New MyXPButton.MyXPButton()
        Me.xcmdPayInvoice = New MyXPButton.MyXPButton()
        Me.lblInvoiceDate = New System.Windows.Forms.Label()
        Me.lblCustomerName = New System.Windows.Forms.Label()
        Me.lblBusinessPlace = New System.Windows.Forms.Label()
        Me.lblTelephone = New System.Windows.Forms.Label()
        Me.txtBusinessPlace = New System.Windows.Forms.TextBox()
        Me.txtInvoiceDate = New System.Windows.Forms.TextBox()
        Me.txtTelephone = New System.Windows.Forms.TextBox()
        Me.txtCustomerName = New System.Windows.Forms.TextBox()
        Me.lvwInvoiceOrderDetail = New System.Windows.Forms.ListView()
        Me.chdOrderNo = New System.Windows.Forms.ColumnHeader()
        Me.chdServiceType = New System.Windows.Forms.ColumnHeader()
        Me.chdOrderDetail = New System.Windows.Forms.ColumnHeader()
        Me.chdAmount = New System.Windows.Forms.ColumnHeader()
        Me.chdPricePerUnit = New System.Windows.Forms.ColumnHeader()
        Me.chdDiscount = New System.Windows.Forms.ColumnHeader()
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader()
        Me.txtTotalPrice = New System.Windows.Forms.Label()
        Me.lblTotalPrice = New System.Windows.Forms.Label()
        Me.lblInvoiceNo = New System.Windows.Forms.Label()
        Me.txtInvoiceNo = New System.Windows.Forms.TextBox()
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.cmdClose = New MyXPButton.MyXPButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.grbAddOtherIncome.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbAddOtherIncome
        '
        Me.grbAddOtherIncome.Controls.Add(Me.txtTestJSonInvoice)
        Me.grbAddOtherIncome.Controls.Add(Me.cmdTestJSon)
        Me.grbAddOtherIncome.Controls.Add(Me.txtTestJsonInvoiceOrder)
        Me.grbAddOtherIncome.Controls.Add(Me.lblTaxID)
        Me.grbAddOtherIncome.Controls.Add(Me.txtTaxID)
        Me.grbAddOtherIncome.Controls.Add(Me.lblInvoiceDetail)
        Me.grbAddOtherIncome.Controls.Add(Me.xcmdSearchInvoice)
        Me.grbAddOtherIncome.Controls.Add(Me.xcmdPayInvoice)
        Me.grbAddOtherIncome.Controls.Add(Me.lblInvoiceDate)
        Me.grbAddOtherIncome.Controls.Add(Me.lblCustomerName)
        Me.grbAddOtherIncome.Controls.Add(Me.lblBusinessPlace)
        Me.grbAddOtherIncome.Controls.Add(Me.lblTelephone)
        Me.grbAddOtherIncome.Controls.Add(Me.txtBusinessPlace)
        Me.grbAddOtherIncome.Controls.Add(Me.txtInvoiceDate)
        Me.grbAddOtherIncome.Controls.Add(Me.txtTelephone)
        Me.grbAddOtherIncome.Controls.Add(Me.txtCustomerName)
        Me.grbAddOtherIncome.Controls.Add(Me.lvwInvoiceOrderDetail)
        Me.grbAddOtherIncome.Controls.Add(Me.txtTotalPrice)
        Me.grbAddOtherIncome.Controls.Add(Me.lblTotalPrice)
        Me.grbAddOtherIncome.Controls.Add(Me.lblInvoiceNo)
        Me.grbAddOtherIncome.Controls.Add(Me.txtInvoiceNo)
        Me.grbAddOtherIncome.Location = New System.Drawing.Point(6, 70)
        Me.grbAddOtherIncome.Name = "grbAddOtherIncome"
        Me.grbAddOtherIncome.Size = New System.Drawing.Size(872, 440)
        Me.grbAddOtherIncome.TabIndex = 1
        Me.grbAddOtherIncome.TabStop = False
        '
        'txtTestJSonInvoice
        '
        Me.txtTestJSonInvoice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTestJSonInvoice.Location = New System.Drawing.Point(434, 33)
        Me.txtTestJSonInvoice.Name = "txtTestJSonInvoice"
        Me.txtTestJSonInvoice.Size = New System.Drawing.Size(282, 26)
        Me.txtTestJSonInvoice.TabIndex = 117
        Me.txtTestJSonInvoice.Visible = False
        '
        'cmdTestJSon
        '
        Me.cmdTestJSon.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdTestJSon.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdTestJSon.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdTestJSon.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdTestJSon.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.cmdTestJSon.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdTestJSon.ForeColor = System.Drawing.Color.Navy
        Me.cmdTestJSon.Location = New System.Drawing.Point(722, 3)
        Me.cmdTestJSon.Name = "cmdTestJSon"
        Me.cmdTestJSon.Size = New System.Drawing.Size(98, 41)
        Me.cmdTestJSon.TabIndex = 116
        Me.cmdTestJSon.Text = "Test JSon"
        Me.cmdTestJSon.Visible = False
        '
        'txtTestJsonInvoiceOrder
        '
        Me.txtTestJsonInvoiceOrder.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTestJsonInvoiceOrder.Location = New System.Drawing.Point(434, 5)
        Me.txtTestJsonInvoiceOrder.Name = "txtTestJsonInvoiceOrder"
        Me.txtTestJsonInvoiceOrder.Size = New System.Drawing.Size(282, 26)
        Me.txtTestJsonInvoiceOrder.TabIndex = 115
        Me.txtTestJsonInvoiceOrder.Visible = False
        '
        'lblTaxID
        '
        Me.lblTaxID.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxID.ForeColor = System.Drawing.Color.Navy
        Me.lblTaxID.Location = New System.Drawing.Point(6, 133)
        Me.lblTaxID.Name = "lblTaxID"
        Me.lblTaxID.Size = New System.Drawing.Size(118, 24)
        Me.lblTaxID.TabIndex = 114
        Me.lblTaxID.Text = "TaxID"
        '
        'txtTaxID
        '
        Me.txtTaxID.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTaxID.Location = New System.Drawing.Point(130, 130)
        Me.txtTaxID.Name = "txtTaxID"
        Me.txtTaxID.ReadOnly = True
        Me.txtTaxID.Size = New System.Drawing.Size(295, 26)
        Me.txtTaxID.TabIndex = 5
        '
        'lblInvoiceDetail
        '
        Me.lblInvoiceDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvoiceDetail.ForeColor = System.Drawing.Color.Navy
        Me.lblInvoiceDetail.Location = New System.Drawing.Point(6, 213)
        Me.lblInvoiceDetail.Name = "lblInvoiceDetail"
        Me.lblInvoiceDetail.Size = New System.Drawing.Size(152, 24)
        Me.lblInvoiceDetail.TabIndex = 112
        Me.lblInvoiceDetail.Text = "รายละเอียด"
        '
        'xcmdSearchInvoice
        '
        Me.xcmdSearchInvoice.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearchInvoice.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSearchInvoice.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSearchInvoice.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdSearchInvoice.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdSearchInvoice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSearchInvoice.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSearchInvoice.Location = New System.Drawing.Point(327, 10)
        Me.xcmdSearchInvoice.Name = "xcmdSearchInvoice"
        Me.xcmdSearchInvoice.Size = New System.Drawing.Size(98, 41)
        Me.xcmdSearchInvoice.TabIndex = 1
        Me.xcmdSearchInvoice.Text = "ค้นหา"
        '
        'xcmdPayInvoice
        '
        Me.xcmdPayInvoice.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdPayInvoice.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdPayInvoice.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdPayInvoice.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdPayInvoice.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.xcmdPayInvoice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdPayInvoice.ForeColor = System.Drawing.Color.Navy
        Me.xcmdPayInvoice.Location = New System.Drawing.Point(706, 140)
        Me.xcmdPayInvoice.Name = "xcmdPayInvoice"
        Me.xcmdPayInvoice.Size = New System.Drawing.Size(148, 50)
        Me.xcmdPayInvoice.TabIndex = 7
        Me.xcmdPayInvoice.Text = "จ่ายเงิน"
        '
        'lblInvoiceDate
        '
        Me.lblInvoiceDate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvoiceDate.ForeColor = System.Drawing.Color.Navy
        Me.lblInvoiceDate.Location = New System.Drawing.Point(6, 166)
        Me.lblInvoiceDate.Name = "lblInvoiceDate"
        Me.lblInvoiceDate.Size = New System.Drawing.Size(118, 24)
        Me.lblInvoiceDate.TabIndex = 109
        Me.lblInvoiceDate.Text = "วันที่ Invoice"
        '
        'lblCustomerName
        '
        Me.lblCustomerName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomerName.ForeColor = System.Drawing.Color.Navy
        Me.lblCustomerName.Location = New System.Drawing.Point(6, 60)
        Me.lblCustomerName.Name = "lblCustomerName"
        Me.lblCustomerName.Size = New System.Drawing.Size(118, 24)
        Me.lblCustomerName.TabIndex = 108
        Me.lblCustomerName.Text = "ชื่อ"
        '
        'lblBusinessPlace
        '
        Me.lblBusinessPlace.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBusinessPlace.ForeColor = System.Drawing.Color.Navy
        Me.lblBusinessPlace.Location = New System.Drawing.Point(431, 62)
        Me.lblBusinessPlace.Name = "lblBusinessPlace"
        Me.lblBusinessPlace.Size = New System.Drawing.Size(142, 24)
        Me.lblBusinessPlace.TabIndex = 107
        Me.lblBusinessPlace.Text = "Business Place"
        '
        'lblTelephone
        '
        Me.lblTelephone.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTelephone.ForeColor = System.Drawing.Color.Navy
        Me.lblTelephone.Location = New System.Drawing.Point(6, 99)
        Me.lblTelephone.Name = "lblTelephone"
        Me.lblTelephone.Size = New System.Drawing.Size(118, 24)
        Me.lblTelephone.TabIndex = 106
        Me.lblTelephone.Text = "Telephone"
        '
        'txtBusinessPlace
        '
        Me.txtBusinessPlace.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBusinessPlace.Location = New System.Drawing.Point(579, 62)
        Me.txtBusinessPlace.Name = "txtBusinessPlace"
        Me.txtBusinessPlace.ReadOnly = True
        Me.txtBusinessPlace.Size = New System.Drawing.Size(275, 26)
        Me.txtBusinessPlace.TabIndex = 3
        '
        'txtInvoiceDate
        '
        Me.txtInvoiceDate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtInvoiceDate.Location = New System.Drawing.Point(130, 163)
        Me.txtInvoiceDate.Name = "txtInvoiceDate"
        Me.txtInvoiceDate.ReadOnly = True
        Me.txtInvoiceDate.Size = New System.Drawing.Size(295, 26)
        Me.txtInvoiceDate.TabIndex = 6
        '
        'txtTelephone
        '
        Me.txtTelephone.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTelephone.Location = New System.Drawing.Point(130, 98)
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.ReadOnly = True
        Me.txtTelephone.Size = New System.Drawing.Size(295, 26)
        Me.txtTelephone.TabIndex = 4
        '
        'txtCustomerName
        '
        Me.txtCustomerName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCustomerName.Location = New System.Drawing.Point(130, 62)
        Me.txtCustomerName.Name = "txtCustomerName"
        Me.txtCustomerName.ReadOnly = True
        Me.txtCustomerName.Size = New System.Drawing.Size(295, 26)
        Me.txtCustomerName.TabIndex = 2
        '
        'lvwInvoiceOrderDetail
        '
        Me.lvwInvoiceOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrderNo, Me.chdServiceType, Me.chdOrderDetail, Me.chdAmount, Me.chdPricePerUnit, Me.chdDiscount, Me.chdTotalPrice})
        Me.lvwInvoiceOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwInvoiceOrderDetail.FullRowSelect = True
        Me.lvwInvoiceOrderDetail.GridLines = True
        Me.lvwInvoiceOrderDetail.Location = New System.Drawing.Point(6, 243)
        Me.lvwInvoiceOrderDetail.MultiSelect = False
        Me.lvwInvoiceOrderDetail.Name = "lvwInvoiceOrderDetail"
        Me.lvwInvoiceOrderDetail.Size = New System.Drawing.Size(859, 181)
        Me.lvwInvoiceOrderDetail.TabIndex = 8
        Me.lvwInvoiceOrderDetail.UseCompatibleStateImageBehavior = False
        Me.lvwInvoiceOrderDetail.View = System.Windows.Forms.View.Details
        '
        'chdOrderNo
        '
        Me.chdOrderNo.Text = ""
        Me.chdOrderNo.Width = 25
        '
        'chdServiceType
        '
        Me.chdServiceType.Text = "Service Type"
        Me.chdServiceType.Width = 180
        '
        'chdOrderDetail
        '
        Me.chdOrderDetail.Text = "รายละเอียด"
        Me.chdOrderDetail.Width = 200
        '
        'chdAmount
        '
        Me.chdAmount.Text = "จำนวน"
        Me.chdAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdAmount.Width = 100
        '
        'chdPricePerUnit
        '
        Me.chdPricePerUnit.Text = "ราคาต่อหน่วย"
        Me.chdPricePerUnit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdPricePerUnit.Width = 100
        '
        'chdDiscount
        '
        Me.chdDiscount.Text = "ส่วนลด"
        Me.chdDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdDiscount.Width = 100
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม"
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 100
        '
        'txtTotalPrice
        '
        Me.txtTotalPrice.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtTotalPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTotalPrice.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTotalPrice.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.txtTotalPrice.Location = New System.Drawing.Point(472, 139)
        Me.txtTotalPrice.Name = "txtTotalPrice"
        Me.txtTotalPrice.Size = New System.Drawing.Size(228, 50)
        Me.txtTotalPrice.TabIndex = 99
        Me.txtTotalPrice.Text = "150.00"
        Me.txtTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalPrice
        '
        Me.lblTotalPrice.AutoSize = True
        Me.lblTotalPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblTotalPrice.Location = New System.Drawing.Point(474, 116)
        Me.lblTotalPrice.Name = "lblTotalPrice"
        Me.lblTotalPrice.Size = New System.Drawing.Size(135, 18)
        Me.lblTotalPrice.TabIndex = 96
        Me.lblTotalPrice.Text = "จำนวนเงินทั้งหมด :"
        Me.lblTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInvoiceNo
        '
        Me.lblInvoiceNo.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvoiceNo.ForeColor = System.Drawing.Color.Navy
        Me.lblInvoiceNo.Location = New System.Drawing.Point(6, 27)
        Me.lblInvoiceNo.Name = "lblInvoiceNo"
        Me.lblInvoiceNo.Size = New System.Drawing.Size(118, 24)
        Me.lblInvoiceNo.TabIndex = 3
        Me.lblInvoiceNo.Text = "Invoice No."
        '
        'txtInvoiceNo
        '
        Me.txtInvoiceNo.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtInvoiceNo.Location = New System.Drawing.Point(130, 27)
        Me.txtInvoiceNo.Name = "txtInvoiceNo"
        Me.txtInvoiceNo.Size = New System.Drawing.Size(191, 26)
        Me.txtInvoiceNo.TabIndex = 0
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
        Me.pnlHeader.Controls.Add(Me.cmdClose)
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
        Me.pnlHeader.Size = New System.Drawing.Size(883, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Flat
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'cmdClose
        '
        Me.cmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClose.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.cmdClose.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdClose.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.Maroon
        Me.cmdClose.Location = New System.Drawing.Point(712, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(148, 50)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(19, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(165, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Counter Service"
        '
        'frmCounterService
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(883, 515)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbAddOtherIncome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCounterService"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Counter Service - จ่ายเงิน Invoice "
        Me.grbAddOtherIncome.ResumeLayout(False)
        Me.grbAddOtherIncome.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbAddOtherIncome As System.Windows.Forms.GroupBox
    Friend WithEvents lblInvoiceNo As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents cmdClose As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtTotalPrice As System.Windows.Forms.Label
    Friend WithEvents lblTotalPrice As System.Windows.Forms.Label
    Friend WithEvents lvwInvoiceOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdServiceType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOrderDetail As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdPricePerUnit As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblInvoiceDate As System.Windows.Forms.Label
    Friend WithEvents lblCustomerName As System.Windows.Forms.Label
    Friend WithEvents lblBusinessPlace As System.Windows.Forms.Label
    Friend WithEvents lblTelephone As System.Windows.Forms.Label
    Friend WithEvents txtBusinessPlace As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceDate As System.Windows.Forms.TextBox
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomerName As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceNo As System.Windows.Forms.TextBox
    Friend WithEvents xcmdSearchInvoice As MyXPButton.MyXPButton
    Friend WithEvents xcmdPayInvoice As MyXPButton.MyXPButton
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTaxID As System.Windows.Forms.Label
    Friend WithEvents txtTaxID As System.Windows.Forms.TextBox
    Friend WithEvents cmdTestJSon As MyXPButton.MyXPButton
    Friend WithEvents txtTestJsonInvoiceOrder As System.Windows.Forms.TextBox
    Friend WithEvents txtTestJSonInvoice As System.Windows.Forms.TextBox
    Friend WithEvents lblInvoiceDetail As System.Windows.Forms.Label
End Class
