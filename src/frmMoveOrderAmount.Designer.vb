<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveOrderAmount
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
    Friend WithEvents xcmdDecreaseAmount As MyXPButton.MyXPButton
    Friend WithEvents xcmdIncreaseAmount As MyXPButton.MyXPButton
    Friend WithEvents txtMoveAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblMoveAmount As System.Windows.Forms.Label
    Friend WithEvents lblTotalAmount As System.Windows.Forms.Label
    Friend WithEvents txtTotalAmount As System.Windows.Forms.Label
    Friend WithEvents txtMoveToTable As System.Windows.Forms.Label
    Friend WithEvents txtMoveFromTable As System.Windows.Forms.Label
    Friend WithEvents lblMoveToTable As System.Windows.Forms.Label
    Friend WithEvents lblMoveFromTable As System.Windows.Forms.Label
    Friend WithEvents txtProductName As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoveOrderAmount))
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdDecreaseAmount = New MyXPButton.MyXPButton
        Me.xcmdIncreaseAmount = New MyXPButton.MyXPButton
        Me.txtMoveAmount = New System.Windows.Forms.TextBox
        Me.lblMoveAmount = New System.Windows.Forms.Label
        Me.lblTotalAmount = New System.Windows.Forms.Label
        Me.txtTotalAmount = New System.Windows.Forms.Label
        Me.txtMoveToTable = New System.Windows.Forms.Label
        Me.txtMoveFromTable = New System.Windows.Forms.Label
        Me.lblMoveToTable = New System.Windows.Forms.Label
        Me.lblMoveFromTable = New System.Windows.Forms.Label
        Me.txtProductName = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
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
        Me.xcmdOk.Image = CType(resources.GetObject("xcmdOk.Image"), System.Drawing.Image)
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(207, 305)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(131, 54)
        Me.xcmdOk.TabIndex = 7
        Me.xcmdOk.Text = "OK"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = CType(2, MyXPButton.emunType.XPStyle)
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(355, 305)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 8
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'xcmdDecreaseAmount
        '
        Me.xcmdDecreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdDecreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdDecreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.GelButton
        Me.xcmdDecreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdDecreaseAmount.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdDecreaseAmount.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdDecreaseAmount.Image = CType(resources.GetObject("xcmdDecreaseAmount.Image"), System.Drawing.Image)
        Me.xcmdDecreaseAmount.Location = New System.Drawing.Point(451, 224)
        Me.xcmdDecreaseAmount.Name = "xcmdDecreaseAmount"
        Me.xcmdDecreaseAmount.Size = New System.Drawing.Size(61, 55)
        Me.xcmdDecreaseAmount.TabIndex = 6
        Me.xcmdDecreaseAmount.UseVisualStyleBackColor = True
        '
        'xcmdIncreaseAmount
        '
        Me.xcmdIncreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdIncreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdIncreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.GelButton
        Me.xcmdIncreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdIncreaseAmount.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdIncreaseAmount.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdIncreaseAmount.Image = CType(resources.GetObject("xcmdIncreaseAmount.Image"), System.Drawing.Image)
        Me.xcmdIncreaseAmount.Location = New System.Drawing.Point(384, 224)
        Me.xcmdIncreaseAmount.Name = "xcmdIncreaseAmount"
        Me.xcmdIncreaseAmount.Size = New System.Drawing.Size(61, 55)
        Me.xcmdIncreaseAmount.TabIndex = 5
        Me.xcmdIncreaseAmount.UseVisualStyleBackColor = True
        '
        'txtMoveAmount
        '
        Me.txtMoveAmount.BackColor = System.Drawing.Color.AliceBlue
        Me.txtMoveAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMoveAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMoveAmount.Location = New System.Drawing.Point(382, 188)
        Me.txtMoveAmount.Name = "txtMoveAmount"
        Me.txtMoveAmount.Size = New System.Drawing.Size(130, 30)
        Me.txtMoveAmount.TabIndex = 4
        Me.txtMoveAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMoveAmount
        '
        Me.lblMoveAmount.AutoSize = True
        Me.lblMoveAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMoveAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblMoveAmount.Location = New System.Drawing.Point(155, 191)
        Me.lblMoveAmount.Name = "lblMoveAmount"
        Me.lblMoveAmount.Size = New System.Drawing.Size(221, 23)
        Me.lblMoveAmount.TabIndex = 119
        Me.lblMoveAmount.Text = "จำนวนที่ต้องการเปลี่ยน :"
        Me.lblMoveAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotalAmount
        '
        Me.lblTotalAmount.AutoSize = True
        Me.lblTotalAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotalAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblTotalAmount.Location = New System.Drawing.Point(246, 143)
        Me.lblTotalAmount.Name = "lblTotalAmount"
        Me.lblTotalAmount.Size = New System.Drawing.Size(130, 23)
        Me.lblTotalAmount.TabIndex = 120
        Me.lblTotalAmount.Text = "จำนวนตั้งต้น :"
        '
        'txtTotalAmount
        '
        Me.txtTotalAmount.BackColor = System.Drawing.Color.White
        Me.txtTotalAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTotalAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTotalAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTotalAmount.Location = New System.Drawing.Point(382, 139)
        Me.txtTotalAmount.Name = "txtTotalAmount"
        Me.txtTotalAmount.Size = New System.Drawing.Size(133, 31)
        Me.txtTotalAmount.TabIndex = 3
        Me.txtTotalAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMoveToTable
        '
        Me.txtMoveToTable.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMoveToTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMoveToTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMoveToTable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMoveToTable.Location = New System.Drawing.Point(382, 79)
        Me.txtMoveToTable.Name = "txtMoveToTable"
        Me.txtMoveToTable.Size = New System.Drawing.Size(133, 31)
        Me.txtMoveToTable.TabIndex = 2
        Me.txtMoveToTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMoveFromTable
        '
        Me.txtMoveFromTable.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMoveFromTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMoveFromTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMoveFromTable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMoveFromTable.Location = New System.Drawing.Point(149, 79)
        Me.txtMoveFromTable.Name = "txtMoveFromTable"
        Me.txtMoveFromTable.Size = New System.Drawing.Size(121, 31)
        Me.txtMoveFromTable.TabIndex = 1
        Me.txtMoveFromTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMoveToTable
        '
        Me.lblMoveToTable.AutoSize = True
        Me.lblMoveToTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMoveToTable.ForeColor = System.Drawing.Color.Navy
        Me.lblMoveToTable.Location = New System.Drawing.Point(276, 83)
        Me.lblMoveToTable.Name = "lblMoveToTable"
        Me.lblMoveToTable.Size = New System.Drawing.Size(100, 23)
        Me.lblMoveToTable.TabIndex = 114
        Me.lblMoveToTable.Text = "ไปยังโต๊ะ :"
        '
        'lblMoveFromTable
        '
        Me.lblMoveFromTable.AutoSize = True
        Me.lblMoveFromTable.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMoveFromTable.ForeColor = System.Drawing.Color.Navy
        Me.lblMoveFromTable.Location = New System.Drawing.Point(54, 83)
        Me.lblMoveFromTable.Name = "lblMoveFromTable"
        Me.lblMoveFromTable.Size = New System.Drawing.Size(89, 23)
        Me.lblMoveFromTable.TabIndex = 115
        Me.lblMoveFromTable.Text = "จากโต๊ะ :"
        '
        'txtProductName
        '
        Me.txtProductName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtProductName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtProductName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtProductName.Location = New System.Drawing.Point(154, 23)
        Me.txtProductName.Name = "txtProductName"
        Me.txtProductName.Size = New System.Drawing.Size(361, 31)
        Me.txtProductName.TabIndex = 0
        Me.txtProductName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblProductName.Location = New System.Drawing.Point(11, 27)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(137, 23)
        Me.lblProductName.TabIndex = 112
        Me.lblProductName.Text = "รายการสินค้า :"
        '
        'frmMoveOrderAmount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(543, 377)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdDecreaseAmount)
        Me.Controls.Add(Me.xcmdIncreaseAmount)
        Me.Controls.Add(Me.txtMoveAmount)
        Me.Controls.Add(Me.lblMoveAmount)
        Me.Controls.Add(Me.lblTotalAmount)
        Me.Controls.Add(Me.txtTotalAmount)
        Me.Controls.Add(Me.txtMoveToTable)
        Me.Controls.Add(Me.txtMoveFromTable)
        Me.Controls.Add(Me.lblMoveToTable)
        Me.Controls.Add(Me.lblMoveFromTable)
        Me.Controls.Add(Me.txtProductName)
        Me.Controls.Add(Me.lblProductName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveOrderAmount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ย้ายจำนวน"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
