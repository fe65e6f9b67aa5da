<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportDataOption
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
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdExportUsageStock As MyXPButton.MyXPButton
    Friend WithEvents xcmdExportTextFileToAirport As MyXPButton.MyXPButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdExportUsageStock = New MyXPButton.MyXPButton
        Me.xcmdExportTextFileToAirport = New MyXPButton.MyXPButton
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(14, 8)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(376, 24)
        Me.lblHeader.TabIndex = 76
        Me.lblHeader.Text = "เลือกการ Export ข้อมูล"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Skyblue
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(77, 189)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(232, 48)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'xcmdExportUsageStock
        '
        Me.xcmdExportUsageStock.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdExportUsageStock.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdExportUsageStock.BtnStyle = MyXPButton.emunType.XPStyle.Skyblue
        Me.xcmdExportUsageStock.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdExportUsageStock.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdExportUsageStock.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdExportUsageStock.ForeColor = System.Drawing.Color.Navy
        Me.xcmdExportUsageStock.Location = New System.Drawing.Point(77, 123)
        Me.xcmdExportUsageStock.Name = "xcmdExportUsageStock"
        Me.xcmdExportUsageStock.Size = New System.Drawing.Size(232, 48)
        Me.xcmdExportUsageStock.TabIndex = 1
        Me.xcmdExportUsageStock.Text = "Usage Stock"
        '
        'xcmdExportTextFileToAirport
        '
        Me.xcmdExportTextFileToAirport.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdExportTextFileToAirport.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdExportTextFileToAirport.BtnStyle = MyXPButton.emunType.XPStyle.Skyblue
        Me.xcmdExportTextFileToAirport.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdExportTextFileToAirport.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdExportTextFileToAirport.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdExportTextFileToAirport.ForeColor = System.Drawing.Color.Navy
        Me.xcmdExportTextFileToAirport.Location = New System.Drawing.Point(77, 56)
        Me.xcmdExportTextFileToAirport.Name = "xcmdExportTextFileToAirport"
        Me.xcmdExportTextFileToAirport.Size = New System.Drawing.Size(232, 48)
        Me.xcmdExportTextFileToAirport.TabIndex = 0
        Me.xcmdExportTextFileToAirport.Text = "Sale To Text File"
        '
        'frmExportDataOption
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(405, 262)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.xcmdExportUsageStock)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdExportTextFileToAirport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportDataOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เลือกการ Export ข้อมูล"
        Me.ResumeLayout(False)

    End Sub
End Class
