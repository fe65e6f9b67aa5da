' Stand-in for the maker's MyXPButton library: a WinForms Button drawn with a two-colour gradient in
' a chosen shape, rebuilt from its callers in src/ (the forms' Designer files).
' It is a plain System.Windows.Forms.Button (Click, PerformClick, DialogResult, Image, ImageAlign,
' Enabled ... all work as usual) with the extra design properties the Designer files set:
' BtnShape, BtnStyle, ButtonColorA/B and AdjustImageLocation. They are stored and used when the
' button paints itself: BtnStyle Standard or BtnShape Standard keeps the ordinary Button look; every
' other style paints a vertical gradient from ButtonColorA to ButtonColorB inside the shape
' (rectangle, rounded XP-style rectangle or oval), with the image moved by AdjustImageLocation.
Namespace MyXPButton

    Public NotInheritable Class emunType

        Private Sub New()
        End Sub

        Public Enum BtnShape
            Rectangle
            Style_XP
            Standard
            Oval
        End Enum

        Public Enum XPStyle
            [Default]
            Standard
            Silver
            Skyblue
            OliveGreen
            GelButton
            RoundOrange
            RoundBlue
            Bold
            VS2005
            NormalColor
            Blue
        End Enum

    End Class

    Public Class MyXPButton
        Inherits Global.System.Windows.Forms.Button

        Private _btnShape As emunType.BtnShape = emunType.BtnShape.Rectangle
        Private _btnStyle As emunType.XPStyle = emunType.XPStyle.Default
        Private _buttonColorA As Color = SystemColors.ControlLightLight
        Private _buttonColorB As Color = SystemColors.Control
        Private _adjustImageLocation As Point = Point.Empty

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property BtnShape() As emunType.BtnShape
            Get
                Return _btnShape
            End Get
            Set(ByVal value As emunType.BtnShape)
                _btnShape = value
                UpdateShapeRegion()
                Invalidate()
            End Set
        End Property

        Public Property BtnStyle() As emunType.XPStyle
            Get
                Return _btnStyle
            End Get
            Set(ByVal value As emunType.XPStyle)
                _btnStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Gradient colour at the top of the button.</summary>
        Public Property ButtonColorA() As Color
            Get
                Return _buttonColorA
            End Get
            Set(ByVal value As Color)
                _buttonColorA = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Gradient colour at the bottom of the button.</summary>
        Public Property ButtonColorB() As Color
            Get
                Return _buttonColorB
            End Get
            Set(ByVal value As Color)
                _buttonColorB = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Offset added to the image position given by ImageAlign.</summary>
        Public Property AdjustImageLocation() As Point
            Get
                Return _adjustImageLocation
            End Get
            Set(ByVal value As Point)
                _adjustImageLocation = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property UsesStandardLook() As Boolean
            Get
                Return _btnStyle = emunType.XPStyle.Standard OrElse _btnShape = emunType.BtnShape.Standard
            End Get
        End Property

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            UpdateShapeRegion()
        End Sub

        Private Sub UpdateShapeRegion()
            If Width <= 0 OrElse Height <= 0 Then Exit Sub
            If _btnShape = emunType.BtnShape.Oval Then
                Using path As New Drawing2D.GraphicsPath()
                    path.AddEllipse(0, 0, Width, Height)
                    Me.Region = New Region(path)
                End Using
            Else
                Me.Region = Nothing
            End If
        End Sub

        Private Function ShapePath(ByVal r As Rectangle) As Drawing2D.GraphicsPath
            Dim path As New Drawing2D.GraphicsPath()
            Select Case _btnShape
                Case emunType.BtnShape.Oval
                    path.AddEllipse(r)
                Case emunType.BtnShape.Style_XP
                    Dim d As Integer = Math.Max(2, Math.Min(8, Math.Min(r.Width, r.Height) \ 3))
                    path.AddArc(r.Left, r.Top, d, d, 180, 90)
                    path.AddArc(r.Right - d, r.Top, d, d, 270, 90)
                    path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                    path.AddArc(r.Left, r.Bottom - d, d, d, 90, 90)
                    path.CloseFigure()
                Case Else
                    path.AddRectangle(r)
            End Select
            Return path
        End Function

        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            If UsesStandardLook Then
                MyBase.OnPaint(pevent)
                Exit Sub
            End If

            Dim g As Graphics = pevent.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim parentColor As Color = If(Parent IsNot Nothing, Parent.BackColor, SystemColors.Control)
            Using bg As New SolidBrush(parentColor)
                g.FillRectangle(bg, ClientRectangle)
            End Using

            Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
            If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub
            Dim colorA As Color = _buttonColorA
            Dim colorB As Color = _buttonColorB
            If Not Enabled Then
                colorA = SystemColors.Control
                colorB = SystemColors.ControlDark
            End If

            Using path As Drawing2D.GraphicsPath = ShapePath(r)
                Using fill As New Drawing2D.LinearGradientBrush(r, colorA, colorB, Drawing2D.LinearGradientMode.Vertical)
                    g.FillPath(fill, path)
                End Using
                Dim borderColor As Color = If(Focused, SystemColors.Highlight, SystemColors.ControlDarkDark)
                Using pen As New Pen(borderColor)
                    g.DrawPath(pen, path)
                End Using
            End Using

            If Image IsNot Nothing Then
                Dim imgPos As Point = AlignedPosition(Image.Size, ImageAlign)
                imgPos.Offset(_adjustImageLocation)
                If Enabled Then
                    g.DrawImage(Image, New Rectangle(imgPos, Image.Size))
                Else
                    ControlPaint.DrawImageDisabled(g, Image, imgPos.X, imgPos.Y, colorA)
                End If
            End If

            Dim flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak
            If RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.RightToLeft
            Dim textColor As Color = If(Enabled, ForeColor, SystemColors.GrayText)
            TextRenderer.DrawText(g, Text, Font, ClientRectangle, textColor, flags)
        End Sub

        Private Function AlignedPosition(ByVal itemSize As Size, ByVal align As ContentAlignment) As Point
            Dim x As Integer, y As Integer
            Const margin As Integer = 4
            Select Case align
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    x = margin
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    x = Width - itemSize.Width - margin
                Case Else
                    x = (Width - itemSize.Width) \ 2
            End Select
            Select Case align
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    y = margin
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    y = Height - itemSize.Height - margin
                Case Else
                    y = (Height - itemSize.Height) \ 2
            End Select
            Return New Point(x, y)
        End Function

    End Class

End Namespace
