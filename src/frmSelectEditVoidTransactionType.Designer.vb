<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectEditVoidTransactionType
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
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdEditFromVoidTransaction As MyXPButton.MyXPButton
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents xcmdCreateNewBackSaleReceipt As MyXPButton.MyXPButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdEditFromVoidTransaction = New MyXPButton.MyXPButton
        Me.xcmdCreateNewBackSaleReceipt = New MyXPButton.MyXPButton
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(14, 18)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(328, 28)
        Me.lblHeader.TabIndex = 76
        Me.lblHeader.Text = "Select Edit Receipt Type"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Oval
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(49, 262)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(269, 48)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "Cancel"
        '
        'xcmdEditFromVoidTransaction
        '
        Me.xcmdEditFromVoidTransaction.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditFromVoidTransaction.BtnShape = MyXPButton.emunType.BtnShape.Oval
        Me.xcmdEditFromVoidTransaction.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdEditFromVoidTransaction.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditFromVoidTransaction.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEditFromVoidTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdEditFromVoidTransaction.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditFromVoidTransaction.Location = New System.Drawing.Point(49, 95)
        Me.xcmdEditFromVoidTransaction.Name = "xcmdEditFromVoidTransaction"
        Me.xcmdEditFromVoidTransaction.Size = New System.Drawing.Size(269, 48)
        Me.xcmdEditFromVoidTransaction.TabIndex = 0
        Me.xcmdEditFromVoidTransaction.Text = "Edit From Void Transaction"
        '
        'xcmdCreateNewBackSaleReceipt
        '
        Me.xcmdCreateNewBackSaleReceipt.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCreateNewBackSaleReceipt.BtnShape = MyXPButton.emunType.BtnShape.Oval
        Me.xcmdCreateNewBackSaleReceipt.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdCreateNewBackSaleReceipt.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCreateNewBackSaleReceipt.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCreateNewBackSaleReceipt.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdCreateNewBackSaleReceipt.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCreateNewBackSaleReceipt.Location = New System.Drawing.Point(49, 168)
        Me.xcmdCreateNewBackSaleReceipt.Name = "xcmdCreateNewBackSaleReceipt"
        Me.xcmdCreateNewBackSaleReceipt.Size = New System.Drawing.Size(269, 48)
        Me.xcmdCreateNewBackSaleReceipt.TabIndex = 1
        Me.xcmdCreateNewBackSaleReceipt.Text = "Create New Back Sale Receipt"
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
        Me.pnlHeader.Size = New System.Drawing.Size(354, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.BlueGel
        Me.pnlHeader.TabIndex = 84
        Me.pnlHeader.TextAntialias = True
        '
        'frmSelectEditVoidTransactionType
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(354, 333)
        Me.Controls.Add(Me.xcmdEditFromVoidTransaction)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdCreateNewBackSaleReceipt)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectEditVoidTransactionType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Edit Receipt Type"
        Me.pnlHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
