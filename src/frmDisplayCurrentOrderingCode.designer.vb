<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayCurrentOrderingCode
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xptRequestOrderingCode = New XPTable.Models.Table
        Me.cmlCurrentOrderingCode = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColTableName = New XPTable.Models.TextColumn
        Me.txtColOrderingCode = New XPTable.Models.TextColumn
        Me.tmlCurrentOrderingCode = New XPTable.Models.TableModel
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
        Me.pnlHeader.Size = New System.Drawing.Size(624, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Flat
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(502, 11)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(108, 49)
        Me.xcmdCancel.TabIndex = 0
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
        Me.lblHeader.Size = New System.Drawing.Size(299, 48)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Current Order Reference"
        '
        'xptRequestOrderingCode
        '
        Me.xptRequestOrderingCode.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptRequestOrderingCode.ColumnModel = Me.cmlCurrentOrderingCode
        Me.xptRequestOrderingCode.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptRequestOrderingCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptRequestOrderingCode.FullRowSelect = True
        Me.xptRequestOrderingCode.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptRequestOrderingCode.GridLines = XPTable.Models.GridLines.Both
        Me.xptRequestOrderingCode.GridLineStyle = XPTable.Models.GridLineStyle.Dot
        Me.xptRequestOrderingCode.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptRequestOrderingCode.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptRequestOrderingCode.Location = New System.Drawing.Point(19, 85)
        Me.xptRequestOrderingCode.Name = "xptRequestOrderingCode"
        Me.xptRequestOrderingCode.NoItemsText = ""
        Me.xptRequestOrderingCode.Size = New System.Drawing.Size(586, 445)
        Me.xptRequestOrderingCode.TabIndex = 1
        Me.xptRequestOrderingCode.TableModel = Me.tmlCurrentOrderingCode
        Me.xptRequestOrderingCode.Text = "table1"
        '
        'cmlCurrentOrderingCode
        '
        Me.cmlCurrentOrderingCode.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColTableName, Me.txtColOrderingCode})
        Me.cmlCurrentOrderingCode.HeaderHeight = 25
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
        'txtColOrderingCode
        '
        Me.txtColOrderingCode.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.txtColOrderingCode.Editable = False
        Me.txtColOrderingCode.Text = "Order Reference"
        Me.txtColOrderingCode.Width = 200
        '
        'tmlCurrentOrderingCode
        '
        Me.tmlCurrentOrderingCode.RowHeight = 35
        '
        'frmDisplayCurrentOrderingCode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(624, 535)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptRequestOrderingCode)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayCurrentOrderingCode"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Currnet Order Reference for QR Code Order"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.xptRequestOrderingCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xptRequestOrderingCode As XPTable.Models.Table
    Friend WithEvents cmlCurrentOrderingCode As XPTable.Models.ColumnModel
    Friend WithEvents tmlCurrentOrderingCode As XPTable.Models.TableModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColTableName As XPTable.Models.TextColumn
    Friend WithEvents txtColOrderingCode As XPTable.Models.TextColumn
End Class
