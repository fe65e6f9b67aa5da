Partial Class frmDisplayRequestOrderingCode
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdRefresh As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xptRequestOrderingCode As XPTable.Models.Table
    Friend WithEvents cmlRequestOrderingCode As XPTable.Models.ColumnModel
    Friend WithEvents tmlRequestOrderingCode As XPTable.Models.TableModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColTableName As XPTable.Models.TextColumn
    Friend WithEvents cmdColGetOrderingCode As XPTable.Models.ButtonColumn
    Friend WithEvents txtColRequestTime As XPTable.Models.TextColumn
    Friend WithEvents xcmdDisplayCurrentOrderingCode As MyXPButton.MyXPButton

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayRequestOrderingCode))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.xcmdDisplayCurrentOrderingCode = New MyXPButton.MyXPButton
        Me.xcmdRefresh = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xptRequestOrderingCode = New XPTable.Models.Table
        Me.cmlRequestOrderingCode = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColTableName = New XPTable.Models.TextColumn
        Me.txtColRequestTime = New XPTable.Models.TextColumn
        Me.cmdColGetOrderingCode = New XPTable.Models.ButtonColumn
        Me.tmlRequestOrderingCode = New XPTable.Models.TableModel
        Me.pnlHeader.SuspendLayout()
        CType(Me.xptRequestOrderingCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.pnlHeader.Controls.Add(Me.xcmdDisplayCurrentOrderingCode)
        Me.pnlHeader.Controls.Add(Me.xcmdRefresh)
        Me.pnlHeader.Controls.Add(Me.xcmdCancel)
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
        Me.pnlHeader.Size = New System.Drawing.Size(674, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Flat
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdDisplayCurrentOrderingCode
        '
        Me.xcmdDisplayCurrentOrderingCode.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdDisplayCurrentOrderingCode.BackColor = System.Drawing.Color.Transparent
        Me.xcmdDisplayCurrentOrderingCode.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdDisplayCurrentOrderingCode.BtnStyle = MyXPButton.emunType.XPStyle.Bold
        Me.xcmdDisplayCurrentOrderingCode.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdDisplayCurrentOrderingCode.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdDisplayCurrentOrderingCode.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdDisplayCurrentOrderingCode.ForeColor = System.Drawing.Color.Navy
        Me.xcmdDisplayCurrentOrderingCode.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdDisplayCurrentOrderingCode.Location = New System.Drawing.Point(301, 9)
        Me.xcmdDisplayCurrentOrderingCode.Name = "xcmdDisplayCurrentOrderingCode"
        Me.xcmdDisplayCurrentOrderingCode.Size = New System.Drawing.Size(133, 49)
        Me.xcmdDisplayCurrentOrderingCode.TabIndex = 0
        Me.xcmdDisplayCurrentOrderingCode.Text = "Current Ref."
        Me.xcmdDisplayCurrentOrderingCode.UseVisualStyleBackColor = False
        '
        'xcmdRefresh
        '
        Me.xcmdRefresh.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdRefresh.BackColor = System.Drawing.Color.Transparent
        Me.xcmdRefresh.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdRefresh.BtnStyle = MyXPButton.emunType.XPStyle.Bold
        Me.xcmdRefresh.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdRefresh.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdRefresh.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdRefresh.ForeColor = System.Drawing.Color.Navy
        Me.xcmdRefresh.Image = CType(resources.GetObject("xcmdRefresh.Image"), System.Drawing.Image)
        Me.xcmdRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdRefresh.Location = New System.Drawing.Point(440, 9)
        Me.xcmdRefresh.Name = "xcmdRefresh"
        Me.xcmdRefresh.Size = New System.Drawing.Size(108, 49)
        Me.xcmdRefresh.TabIndex = 1
        Me.xcmdRefresh.Text = "Refresh"
        Me.xcmdRefresh.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(554, 9)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(108, 49)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 27.75!, System.Drawing.FontStyle.Bold)
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(18, 9)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(238, 48)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Request Order Ref."
        '
        'xptRequestOrderingCode
        '
        Me.xptRequestOrderingCode.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptRequestOrderingCode.ColumnModel = Me.cmlRequestOrderingCode
        Me.xptRequestOrderingCode.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptRequestOrderingCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptRequestOrderingCode.FullRowSelect = True
        Me.xptRequestOrderingCode.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptRequestOrderingCode.GridLines = XPTable.Models.GridLines.Both
        Me.xptRequestOrderingCode.GridLineStyle = XPTable.Models.GridLineStyle.Dashed
        Me.xptRequestOrderingCode.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptRequestOrderingCode.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptRequestOrderingCode.Location = New System.Drawing.Point(18, 85)
        Me.xptRequestOrderingCode.Name = "xptRequestOrderingCode"
        Me.xptRequestOrderingCode.NoItemsText = ""
        Me.xptRequestOrderingCode.Size = New System.Drawing.Size(639, 445)
        Me.xptRequestOrderingCode.TabIndex = 1
        Me.xptRequestOrderingCode.TableModel = Me.tmlRequestOrderingCode
        Me.xptRequestOrderingCode.Text = "table1"
        '
        'cmlRequestOrderingCode
        '
        Me.cmlRequestOrderingCode.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColTableName, Me.txtColRequestTime, Me.cmdColGetOrderingCode})
        Me.cmlRequestOrderingCode.HeaderHeight = 25
        '
        'txtColNo
        '
        Me.txtColNo.Editable = False
        Me.txtColNo.Text = ""
        Me.txtColNo.Width = 30
        '
        'txtColTableName
        '
        Me.txtColTableName.Editable = False
        Me.txtColTableName.Text = "Table Name"
        Me.txtColTableName.Width = 300
        '
        'txtColRequestTime
        '
        Me.txtColRequestTime.Editable = False
        Me.txtColRequestTime.Text = "Request Time"
        Me.txtColRequestTime.Width = 175
        '
        'cmdColGetOrderingCode
        '
        Me.cmdColGetOrderingCode.Text = ""
        Me.cmdColGetOrderingCode.Width = 90
        '
        'tmlRequestOrderingCode
        '
        Me.tmlRequestOrderingCode.RowHeight = 35
        '
        'frmDisplayRequestOrderingCode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(674, 535)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptRequestOrderingCode)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayRequestOrderingCode"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Request Order Ref from QR Code"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.xptRequestOrderingCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
