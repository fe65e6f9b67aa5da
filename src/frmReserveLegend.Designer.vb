<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReserveLegend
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReserveLegend))
        Me.lvwDisplayReserveStatus = New System.Windows.Forms.ListView
        Me.chdReserveImage = New System.Windows.Forms.ColumnHeader
        Me.chdReserveStatus = New System.Windows.Forms.ColumnHeader
        Me.imglstReserveStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.SuspendLayout()
        '
        'lvwDisplayReserveStatus
        '
        Me.lvwDisplayReserveStatus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdReserveImage, Me.chdReserveStatus})
        Me.lvwDisplayReserveStatus.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.lvwDisplayReserveStatus.FullRowSelect = True
        Me.lvwDisplayReserveStatus.GridLines = True
        Me.lvwDisplayReserveStatus.Location = New System.Drawing.Point(12, 16)
        Me.lvwDisplayReserveStatus.Name = "lvwDisplayReserveStatus"
        Me.lvwDisplayReserveStatus.Size = New System.Drawing.Size(291, 192)
        Me.lvwDisplayReserveStatus.SmallImageList = Me.imglstReserveStatus
        Me.lvwDisplayReserveStatus.TabIndex = 0
        Me.lvwDisplayReserveStatus.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayReserveStatus.View = System.Windows.Forms.View.Details
        '
        'chdReserveImage
        '
        Me.chdReserveImage.Text = ""
        '
        'chdReserveStatus
        '
        Me.chdReserveStatus.Text = "สถานะ"
        Me.chdReserveStatus.Width = 197
        '
        'imglstReserveStatus
        '
        Me.imglstReserveStatus.ImageStream = CType(resources.GetObject("imglstReserveStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstReserveStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstReserveStatus.Images.SetKeyName(0, "")
        Me.imglstReserveStatus.Images.SetKeyName(1, "")
        Me.imglstReserveStatus.Images.SetKeyName(2, "")
        Me.imglstReserveStatus.Images.SetKeyName(3, "")
        Me.imglstReserveStatus.Images.SetKeyName(4, "")
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.NormalColor
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(99, 216)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(117, 41)
        Me.xcmdCancel.TabIndex = 1
        Me.xcmdCancel.Text = "ปิด"
        '
        'frmReserveLegend
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 17)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(314, 272)
        Me.Controls.Add(Me.lvwDisplayReserveStatus)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReserveLegend"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Reserve Status Description"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imglstReserveStatus As System.Windows.Forms.ImageList
    Friend WithEvents chdReserveImage As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdReserveStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwDisplayReserveStatus As System.Windows.Forms.ListView
End Class
