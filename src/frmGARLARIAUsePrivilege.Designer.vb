<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGARLARIAUsePrivilege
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGARLARIAUsePrivilege))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.xcmdClose = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xcmdUsePrivilege = New MyXPButton.MyXPButton
        Me.grbMemberDetail = New System.Windows.Forms.GroupBox
        Me.xptMemberPrivilege = New XPTable.Models.Table
        Me.cmlMemberPrivilege = New XPTable.Models.ColumnModel
        Me.txtNo = New XPTable.Models.TextColumn
        Me.txtColPrivilegeProduct = New XPTable.Models.TextColumn
        Me.txtColPrivilegeAmount = New XPTable.Models.TextColumn
        Me.cmdColUsePrivilege = New XPTable.Models.ButtonColumn
        Me.tmlMemberPrivilege = New XPTable.Models.TableModel
        Me.txtMemberExpireDate = New System.Windows.Forms.Label
        Me.txtMemberTelePhone = New System.Windows.Forms.Label
        Me.txtMemberName = New System.Windows.Forms.Label
        Me.xcmdSearchMember = New MyXPButton.MyXPButton
        Me.lblMemberExpireDate = New System.Windows.Forms.Label
        Me.lblMemberTelephone = New System.Windows.Forms.Label
        Me.lblMemberName = New System.Windows.Forms.Label
        Me.lblMemberCode = New System.Windows.Forms.Label
        Me.txtMemberCode = New System.Windows.Forms.TextBox
        Me.cmlUsePrivilege = New XPTable.Models.ColumnModel
        Me.txtUseNo = New XPTable.Models.TextColumn
        Me.txtColUsePrivilegeProduct = New XPTable.Models.TextColumn
        Me.txtColUsePrivilegeAmount = New XPTable.Models.TextColumn
        Me.cmdColDeletePrivilege = New XPTable.Models.ButtonColumn
        Me.tmlUsePrivilege = New XPTable.Models.TableModel
        Me.xptUsePrivilege = New XPTable.Models.Table
        Me.pnlFooter = New ExtendedDotNET.Controls.Panels.Panel
        Me.lblFooter = New System.Windows.Forms.Label
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbMemberDetail.SuspendLayout()
        CType(Me.xptMemberPrivilege, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptUsePrivilege, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFooter.SuspendLayout()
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
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.xcmdClose)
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
        Me.pnlHeader.Size = New System.Drawing.Size(868, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Normal
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(17, 8)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 47
        Me.picHeader.TabStop = False
        '
        'xcmdClose
        '
        Me.xcmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdClose.BackColor = System.Drawing.Color.Transparent
        Me.xcmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdClose.BtnStyle = MyXPButton.emunType.XPStyle.Silver
        Me.xcmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdClose.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdClose.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdClose.Location = New System.Drawing.Point(734, 7)
        Me.xcmdClose.Name = "xcmdClose"
        Me.xcmdClose.Size = New System.Drawing.Size(116, 49)
        Me.xcmdClose.TabIndex = 46
        Me.xcmdClose.Text = "Cancel"
        Me.xcmdClose.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(74, 12)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(202, 46)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "แลก-ใช้ Privilege"
        '
        'xcmdUsePrivilege
        '
        Me.xcmdUsePrivilege.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdUsePrivilege.BackColor = System.Drawing.Color.Transparent
        Me.xcmdUsePrivilege.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdUsePrivilege.BtnStyle = MyXPButton.emunType.XPStyle.Blue
        Me.xcmdUsePrivilege.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdUsePrivilege.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdUsePrivilege.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdUsePrivilege.ForeColor = System.Drawing.Color.Navy
        Me.xcmdUsePrivilege.Image = CType(resources.GetObject("xcmdUsePrivilege.Image"), System.Drawing.Image)
        Me.xcmdUsePrivilege.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdUsePrivilege.Location = New System.Drawing.Point(643, 443)
        Me.xcmdUsePrivilege.Name = "xcmdUsePrivilege"
        Me.xcmdUsePrivilege.Size = New System.Drawing.Size(182, 49)
        Me.xcmdUsePrivilege.TabIndex = 97
        Me.xcmdUsePrivilege.Text = "Use Privilege"
        Me.xcmdUsePrivilege.UseVisualStyleBackColor = False
        '
        'grbMemberDetail
        '
        Me.grbMemberDetail.BackColor = System.Drawing.Color.Transparent
        Me.grbMemberDetail.Controls.Add(Me.xptMemberPrivilege)
        Me.grbMemberDetail.Controls.Add(Me.txtMemberExpireDate)
        Me.grbMemberDetail.Controls.Add(Me.txtMemberTelePhone)
        Me.grbMemberDetail.Controls.Add(Me.txtMemberName)
        Me.grbMemberDetail.Controls.Add(Me.xcmdSearchMember)
        Me.grbMemberDetail.Controls.Add(Me.lblMemberExpireDate)
        Me.grbMemberDetail.Controls.Add(Me.lblMemberTelephone)
        Me.grbMemberDetail.Controls.Add(Me.lblMemberName)
        Me.grbMemberDetail.Controls.Add(Me.lblMemberCode)
        Me.grbMemberDetail.Controls.Add(Me.txtMemberCode)
        Me.grbMemberDetail.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbMemberDetail.ForeColor = System.Drawing.Color.Navy
        Me.grbMemberDetail.Location = New System.Drawing.Point(5, 67)
        Me.grbMemberDetail.Name = "grbMemberDetail"
        Me.grbMemberDetail.Size = New System.Drawing.Size(857, 237)
        Me.grbMemberDetail.TabIndex = 1
        Me.grbMemberDetail.TabStop = False
        Me.grbMemberDetail.Text = "ระบุข้อมูลสมาชิก"
        '
        'xptMemberPrivilege
        '
        Me.xptMemberPrivilege.AlternatingRowColor = System.Drawing.Color.LemonChiffon
        Me.xptMemberPrivilege.ColumnModel = Me.cmlMemberPrivilege
        Me.xptMemberPrivilege.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMemberPrivilege.ForeColor = System.Drawing.Color.Navy
        Me.xptMemberPrivilege.FullRowSelect = True
        Me.xptMemberPrivilege.GridColor = System.Drawing.Color.Silver
        Me.xptMemberPrivilege.GridLines = XPTable.Models.GridLines.Both
        Me.xptMemberPrivilege.GridLineStyle = XPTable.Models.GridLineStyle.Dashed
        Me.xptMemberPrivilege.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptMemberPrivilege.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptMemberPrivilege.Location = New System.Drawing.Point(312, 31)
        Me.xptMemberPrivilege.Name = "xptMemberPrivilege"
        Me.xptMemberPrivilege.NoItemsText = ""
        Me.xptMemberPrivilege.Size = New System.Drawing.Size(545, 182)
        Me.xptMemberPrivilege.TabIndex = 9
        Me.xptMemberPrivilege.TableModel = Me.tmlMemberPrivilege
        Me.xptMemberPrivilege.Text = "table1"
        '
        'cmlMemberPrivilege
        '
        Me.cmlMemberPrivilege.Columns.AddRange(New XPTable.Models.Column() {Me.txtNo, Me.txtColPrivilegeProduct, Me.txtColPrivilegeAmount, Me.cmdColUsePrivilege})
        Me.cmlMemberPrivilege.HeaderHeight = 30
        '
        'txtNo
        '
        Me.txtNo.Editable = False
        Me.txtNo.Width = 35
        '
        'txtColPrivilegeProduct
        '
        Me.txtColPrivilegeProduct.Editable = False
        Me.txtColPrivilegeProduct.Text = "รายการที่แลกได้"
        Me.txtColPrivilegeProduct.Width = 300
        '
        'txtColPrivilegeAmount
        '
        Me.txtColPrivilegeAmount.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColPrivilegeAmount.Editable = False
        Me.txtColPrivilegeAmount.Text = "จำนวน"
        Me.txtColPrivilegeAmount.Width = 105
        '
        'cmdColUsePrivilege
        '
        Me.cmdColUsePrivilege.Text = ""
        Me.cmdColUsePrivilege.Width = 70
        '
        'tmlMemberPrivilege
        '
        Me.tmlMemberPrivilege.RowHeight = 30
        '
        'txtMemberExpireDate
        '
        Me.txtMemberExpireDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberExpireDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberExpireDate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberExpireDate.ForeColor = System.Drawing.Color.Black
        Me.txtMemberExpireDate.Location = New System.Drawing.Point(104, 190)
        Me.txtMemberExpireDate.Name = "txtMemberExpireDate"
        Me.txtMemberExpireDate.Size = New System.Drawing.Size(202, 27)
        Me.txtMemberExpireDate.TabIndex = 6
        Me.txtMemberExpireDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMemberTelePhone
        '
        Me.txtMemberTelePhone.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberTelePhone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberTelePhone.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberTelePhone.ForeColor = System.Drawing.Color.Black
        Me.txtMemberTelePhone.Location = New System.Drawing.Point(104, 150)
        Me.txtMemberTelePhone.Name = "txtMemberTelePhone"
        Me.txtMemberTelePhone.Size = New System.Drawing.Size(202, 27)
        Me.txtMemberTelePhone.TabIndex = 5
        Me.txtMemberTelePhone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMemberName
        '
        Me.txtMemberName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberName.ForeColor = System.Drawing.Color.Black
        Me.txtMemberName.Location = New System.Drawing.Point(104, 116)
        Me.txtMemberName.Name = "txtMemberName"
        Me.txtMemberName.Size = New System.Drawing.Size(202, 27)
        Me.txtMemberName.TabIndex = 3
        Me.txtMemberName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'xcmdSearchMember
        '
        Me.xcmdSearchMember.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearchMember.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSearchMember.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSearchMember.BtnStyle = MyXPButton.emunType.XPStyle.VS2005
        Me.xcmdSearchMember.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSearchMember.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSearchMember.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSearchMember.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSearchMember.Image = CType(resources.GetObject("xcmdSearchMember.Image"), System.Drawing.Image)
        Me.xcmdSearchMember.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSearchMember.Location = New System.Drawing.Point(104, 64)
        Me.xcmdSearchMember.Name = "xcmdSearchMember"
        Me.xcmdSearchMember.Size = New System.Drawing.Size(202, 46)
        Me.xcmdSearchMember.TabIndex = 1
        Me.xcmdSearchMember.Text = "ค้นหาสมาชิก"
        Me.xcmdSearchMember.UseVisualStyleBackColor = False
        '
        'lblMemberExpireDate
        '
        Me.lblMemberExpireDate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberExpireDate.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberExpireDate.Location = New System.Drawing.Point(2, 193)
        Me.lblMemberExpireDate.Name = "lblMemberExpireDate"
        Me.lblMemberExpireDate.Size = New System.Drawing.Size(96, 18)
        Me.lblMemberExpireDate.TabIndex = 8
        Me.lblMemberExpireDate.Text = "วันหมดอายุ :"
        Me.lblMemberExpireDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMemberTelephone
        '
        Me.lblMemberTelephone.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberTelephone.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberTelephone.Location = New System.Drawing.Point(2, 152)
        Me.lblMemberTelephone.Name = "lblMemberTelephone"
        Me.lblMemberTelephone.Size = New System.Drawing.Size(96, 18)
        Me.lblMemberTelephone.TabIndex = 8
        Me.lblMemberTelephone.Text = "โทรศัพท์ :"
        Me.lblMemberTelephone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMemberName
        '
        Me.lblMemberName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberName.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberName.Location = New System.Drawing.Point(2, 120)
        Me.lblMemberName.Name = "lblMemberName"
        Me.lblMemberName.Size = New System.Drawing.Size(96, 18)
        Me.lblMemberName.TabIndex = 8
        Me.lblMemberName.Text = "ชื่อนามสกุล :"
        Me.lblMemberName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMemberCode
        '
        Me.lblMemberCode.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberCode.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberCode.Location = New System.Drawing.Point(2, 37)
        Me.lblMemberCode.Name = "lblMemberCode"
        Me.lblMemberCode.Size = New System.Drawing.Size(96, 18)
        Me.lblMemberCode.TabIndex = 8
        Me.lblMemberCode.Text = "รหัสสมาชิก :"
        Me.lblMemberCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMemberCode
        '
        Me.txtMemberCode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberCode.Location = New System.Drawing.Point(104, 31)
        Me.txtMemberCode.MaxLength = 50
        Me.txtMemberCode.Name = "txtMemberCode"
        Me.txtMemberCode.Size = New System.Drawing.Size(202, 27)
        Me.txtMemberCode.TabIndex = 0
        Me.txtMemberCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmlUsePrivilege
        '
        Me.cmlUsePrivilege.Columns.AddRange(New XPTable.Models.Column() {Me.txtUseNo, Me.txtColUsePrivilegeProduct, Me.txtColUsePrivilegeAmount, Me.cmdColDeletePrivilege})
        Me.cmlUsePrivilege.HeaderHeight = 30
        '
        'txtUseNo
        '
        Me.txtUseNo.Editable = False
        Me.txtUseNo.Width = 30
        '
        'txtColUsePrivilegeProduct
        '
        Me.txtColUsePrivilegeProduct.Editable = False
        Me.txtColUsePrivilegeProduct.Text = "รายการที่ใช้"
        Me.txtColUsePrivilegeProduct.Width = 320
        '
        'txtColUsePrivilegeAmount
        '
        Me.txtColUsePrivilegeAmount.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColUsePrivilegeAmount.Editable = False
        Me.txtColUsePrivilegeAmount.Text = "จำนวน"
        Me.txtColUsePrivilegeAmount.Width = 100
        '
        'cmdColDeletePrivilege
        '
        Me.cmdColDeletePrivilege.Text = ""
        Me.cmdColDeletePrivilege.Width = 70
        '
        'tmlUsePrivilege
        '
        Me.tmlUsePrivilege.RowHeight = 30
        '
        'xptUsePrivilege
        '
        Me.xptUsePrivilege.AlternatingRowColor = System.Drawing.Color.LemonChiffon
        Me.xptUsePrivilege.ColumnModel = Me.cmlUsePrivilege
        Me.xptUsePrivilege.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptUsePrivilege.ForeColor = System.Drawing.Color.Navy
        Me.xptUsePrivilege.FullRowSelect = True
        Me.xptUsePrivilege.GridColor = System.Drawing.Color.Silver
        Me.xptUsePrivilege.GridLines = XPTable.Models.GridLines.Both
        Me.xptUsePrivilege.GridLineStyle = XPTable.Models.GridLineStyle.Dashed
        Me.xptUsePrivilege.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptUsePrivilege.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptUsePrivilege.Location = New System.Drawing.Point(14, 310)
        Me.xptUsePrivilege.Name = "xptUsePrivilege"
        Me.xptUsePrivilege.NoItemsText = ""
        Me.xptUsePrivilege.Size = New System.Drawing.Size(553, 182)
        Me.xptUsePrivilege.TabIndex = 7
        Me.xptUsePrivilege.TableModel = Me.tmlUsePrivilege
        Me.xptUsePrivilege.Text = "table1"
        '
        'pnlFooter
        '
        Me.pnlFooter.Border = True
        Me.pnlFooter.BorderColor = System.Drawing.Color.Gray
        Me.pnlFooter.BorderWidth = 1
        Me.pnlFooter.Caption = False
        Me.pnlFooter.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.pnlFooter.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.pnlFooter.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlFooter.CaptionHeight = 24
        Me.pnlFooter.CaptionText = "Panel"
        Me.pnlFooter.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlFooter.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.lblFooter)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlFooter.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlFooter.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlFooter.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlFooter.IconVisible = False
        Me.pnlFooter.Location = New System.Drawing.Point(0, 508)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.PanelIcon = Nothing
        Me.pnlFooter.Size = New System.Drawing.Size(868, 39)
        Me.pnlFooter.Style = ExtendedDotNET.Controls.BorderStyle.Normal
        Me.pnlFooter.TabIndex = 124
        Me.pnlFooter.TextAntialias = True
        '
        'lblFooter
        '
        Me.lblFooter.BackColor = System.Drawing.Color.Transparent
        Me.lblFooter.Font = New System.Drawing.Font("Browallia New", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblFooter.ForeColor = System.Drawing.Color.Red
        Me.lblFooter.Location = New System.Drawing.Point(14, 0)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(848, 36)
        Me.lblFooter.TabIndex = 3
        Me.lblFooter.Text = "!!ไม่สามารถติดต่อกับสำนักงานใหญ่ได้ ไม่อนุญาตให้ทำการแลกแต้ม !!"
        Me.lblFooter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmGARLARIAUsePrivilege
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(868, 547)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.xptUsePrivilege)
        Me.Controls.Add(Me.xcmdUsePrivilege)
        Me.Controls.Add(Me.grbMemberDetail)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGARLARIAUsePrivilege"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Use Privilege"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbMemberDetail.ResumeLayout(False)
        Me.grbMemberDetail.PerformLayout()
        CType(Me.xptMemberPrivilege, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptUsePrivilege, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Private WithEvents xcmdUsePrivilege As MyXPButton.MyXPButton
    Private WithEvents picHeader As System.Windows.Forms.PictureBox
    Private WithEvents xcmdClose As MyXPButton.MyXPButton
    Private WithEvents lblHeader As System.Windows.Forms.Label
    Private WithEvents grbMemberDetail As System.Windows.Forms.GroupBox
    Private WithEvents txtMemberExpireDate As System.Windows.Forms.Label
    Private WithEvents txtMemberTelePhone As System.Windows.Forms.Label
    Private WithEvents txtMemberName As System.Windows.Forms.Label
    Private WithEvents xcmdSearchMember As MyXPButton.MyXPButton
    Private WithEvents lblMemberExpireDate As System.Windows.Forms.Label
    Private WithEvents lblMemberTelephone As System.Windows.Forms.Label
    Private WithEvents lblMemberName As System.Windows.Forms.Label
    Private WithEvents lblMemberCode As System.Windows.Forms.Label
    Private WithEvents txtMemberCode As System.Windows.Forms.TextBox
    Private WithEvents cmlUsePrivilege As XPTable.Models.ColumnModel
    Private WithEvents tmlUsePrivilege As XPTable.Models.TableModel
    Friend WithEvents txtNo As XPTable.Models.TextColumn
    Friend WithEvents txtColPrivilegeProduct As XPTable.Models.TextColumn
    Friend WithEvents txtColPrivilegeAmount As XPTable.Models.TextColumn
    Friend WithEvents cmdColUsePrivilege As XPTable.Models.ButtonColumn
    Friend WithEvents txtUseNo As XPTable.Models.TextColumn
    Friend WithEvents txtColUsePrivilegeProduct As XPTable.Models.TextColumn
    Friend WithEvents txtColUsePrivilegeAmount As XPTable.Models.TextColumn
    Friend WithEvents cmdColDeletePrivilege As XPTable.Models.ButtonColumn
    Private WithEvents pnlFooter As ExtendedDotNET.Controls.Panels.Panel
    Private WithEvents lblFooter As System.Windows.Forms.Label
    Private WithEvents xptMemberPrivilege As XPTable.Models.Table
    Private WithEvents tmlMemberPrivilege As XPTable.Models.TableModel
    Private WithEvents cmlMemberPrivilege As XPTable.Models.ColumnModel
    Private WithEvents xptUsePrivilege As XPTable.Models.Table
End Class
