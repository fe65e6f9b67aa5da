<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDepositCash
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents txtDepositAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblDepositAmount As System.Windows.Forms.Label
    Friend WithEvents lblDepositLimit As System.Windows.Forms.Label
    Friend WithEvents txtDepositLimit As System.Windows.Forms.Label
    Friend WithEvents lblCashSaleAmount As System.Windows.Forms.Label
    Friend WithEvents txtCashSaleAmount As System.Windows.Forms.Label
    Friend WithEvents lblDepositDate As System.Windows.Forms.Label
    Friend WithEvents txtDepositDate As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.txtDepositAmount = New System.Windows.Forms.TextBox
        Me.lblDepositAmount = New System.Windows.Forms.Label
        Me.lblDepositLimit = New System.Windows.Forms.Label
        Me.txtDepositLimit = New System.Windows.Forms.Label
        Me.lblCashSaleAmount = New System.Windows.Forms.Label
        Me.txtCashSaleAmount = New System.Windows.Forms.Label
        Me.lblDepositDate = New System.Windows.Forms.Label
        Me.txtDepositDate = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.GelButton
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Location = New System.Drawing.Point(207, 260)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(131, 54)
        Me.xcmdOk.TabIndex = 1
        Me.xcmdOk.Text = "ตกลง"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.GelButton
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Location = New System.Drawing.Point(355, 260)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "ยกเลิก"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'txtDepositAmount
        '
        Me.txtDepositAmount.BackColor = System.Drawing.Color.AliceBlue
        Me.txtDepositAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtDepositAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDepositAmount.Location = New System.Drawing.Point(300, 188)
        Me.txtDepositAmount.Name = "txtDepositAmount"
        Me.txtDepositAmount.Size = New System.Drawing.Size(212, 30)
        Me.txtDepositAmount.TabIndex = 0
        Me.txtDepositAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDepositAmount
        '
        Me.lblDepositAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDepositAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblDepositAmount.Location = New System.Drawing.Point(12, 191)
        Me.lblDepositAmount.Name = "lblDepositAmount"
        Me.lblDepositAmount.Size = New System.Drawing.Size(282, 23)
        Me.lblDepositAmount.TabIndex = 103
        Me.lblDepositAmount.Text = "จำนวนเงินที่นำฝาก :"
        Me.lblDepositAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDepositLimit
        '
        Me.lblDepositLimit.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDepositLimit.ForeColor = System.Drawing.Color.Navy
        Me.lblDepositLimit.Location = New System.Drawing.Point(12, 133)
        Me.lblDepositLimit.Name = "lblDepositLimit"
        Me.lblDepositLimit.Size = New System.Drawing.Size(282, 23)
        Me.lblDepositLimit.TabIndex = 102
        Me.lblDepositLimit.Text = "ยอดที่กำหนดให้นำฝาก :"
        Me.lblDepositLimit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDepositLimit
        '
        Me.txtDepositLimit.BackColor = System.Drawing.Color.White
        Me.txtDepositLimit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDepositLimit.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtDepositLimit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDepositLimit.Location = New System.Drawing.Point(300, 129)
        Me.txtDepositLimit.Name = "txtDepositLimit"
        Me.txtDepositLimit.Size = New System.Drawing.Size(212, 31)
        Me.txtDepositLimit.TabIndex = 5
        Me.txtDepositLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCashSaleAmount
        '
        Me.lblCashSaleAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCashSaleAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblCashSaleAmount.Location = New System.Drawing.Point(12, 79)
        Me.lblCashSaleAmount.Name = "lblCashSaleAmount"
        Me.lblCashSaleAmount.Size = New System.Drawing.Size(282, 23)
        Me.lblCashSaleAmount.TabIndex = 101
        Me.lblCashSaleAmount.Text = "ยอดเงินสดจากการขาย :"
        Me.lblCashSaleAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCashSaleAmount
        '
        Me.txtCashSaleAmount.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCashSaleAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCashSaleAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCashSaleAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCashSaleAmount.Location = New System.Drawing.Point(300, 75)
        Me.txtCashSaleAmount.Name = "txtCashSaleAmount"
        Me.txtCashSaleAmount.Size = New System.Drawing.Size(212, 31)
        Me.txtCashSaleAmount.TabIndex = 4
        Me.txtCashSaleAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDepositDate
        '
        Me.lblDepositDate.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDepositDate.ForeColor = System.Drawing.Color.Navy
        Me.lblDepositDate.Location = New System.Drawing.Point(12, 27)
        Me.lblDepositDate.Name = "lblDepositDate"
        Me.lblDepositDate.Size = New System.Drawing.Size(282, 23)
        Me.lblDepositDate.TabIndex = 100
        Me.lblDepositDate.Text = "วันที่ขาย :"
        Me.lblDepositDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDepositDate
        '
        Me.txtDepositDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDepositDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDepositDate.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtDepositDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDepositDate.Location = New System.Drawing.Point(300, 23)
        Me.txtDepositDate.Name = "txtDepositDate"
        Me.txtDepositDate.Size = New System.Drawing.Size(212, 31)
        Me.txtDepositDate.TabIndex = 3
        Me.txtDepositDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmDepositCash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(543, 338)
        Me.ControlBox = False
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.txtDepositAmount)
        Me.Controls.Add(Me.lblDepositAmount)
        Me.Controls.Add(Me.txtDepositLimit)
        Me.Controls.Add(Me.lblDepositLimit)
        Me.Controls.Add(Me.txtCashSaleAmount)
        Me.Controls.Add(Me.lblCashSaleAmount)
        Me.Controls.Add(Me.txtDepositDate)
        Me.Controls.Add(Me.lblDepositDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDepositCash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "นำฝากเงินสด"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
