<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNoCopy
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
    Friend WithEvents lblNoCopy As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents nudNoCopy As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNumber As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNoCopy = New System.Windows.Forms.Label
        Me.nudNoCopy = New System.Windows.Forms.NumericUpDown
        Me.lblNumber = New System.Windows.Forms.Label
        Me.xcmdOk = New MyXPButton.MyXPButton
        CType(Me.nudNoCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNoCopy
        '
        Me.lblNoCopy.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblNoCopy.ForeColor = System.Drawing.Color.Navy
        Me.lblNoCopy.Location = New System.Drawing.Point(12, 29)
        Me.lblNoCopy.Name = "lblNoCopy"
        Me.lblNoCopy.Size = New System.Drawing.Size(181, 30)
        Me.lblNoCopy.TabIndex = 0
        Me.lblNoCopy.Text = "จำนวนที่ต้องการ"
        '
        'nudNoCopy
        '
        Me.nudNoCopy.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.nudNoCopy.ForeColor = System.Drawing.Color.Navy
        Me.nudNoCopy.Location = New System.Drawing.Point(184, 27)
        Me.nudNoCopy.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudNoCopy.Name = "nudNoCopy"
        Me.nudNoCopy.Size = New System.Drawing.Size(64, 30)
        Me.nudNoCopy.TabIndex = 1
        Me.nudNoCopy.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblNumber
        '
        Me.lblNumber.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblNumber.ForeColor = System.Drawing.Color.Navy
        Me.lblNumber.Location = New System.Drawing.Point(254, 27)
        Me.lblNumber.Name = "lblNumber"
        Me.lblNumber.Size = New System.Drawing.Size(63, 30)
        Me.lblNumber.TabIndex = 2
        Me.lblNumber.Text = "ชุด"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Location = New System.Drawing.Point(83, 80)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(154, 56)
        Me.xcmdOk.TabIndex = 12
        Me.xcmdOk.Text = "ตกลง"
        '
        'frmNoCopy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(321, 158)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.lblNumber)
        Me.Controls.Add(Me.nudNoCopy)
        Me.Controls.Add(Me.lblNoCopy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNoCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "จำนวนที่พิมพ์"
        CType(Me.nudNoCopy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
