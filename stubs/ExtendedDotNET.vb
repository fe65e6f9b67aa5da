' Stand-in for the maker's ExtendedDotNET library: a WinForms Panel with a gradient background,
' an optional caption bar with icon and an optional border, rebuilt from its callers in src/ (the
' forms' Designer files, which use it for their header and footer bands).
' The panel stores the design properties the Designer files set and paints with them: the
' background gradient GradientStart -> GradientEnd in GradientDirection; when Caption is True a
' caption bar of CaptionHeight with its own gradient, CaptionText in CaptionTextColor aligned by
' CaptionTextAlignment and, when IconVisible, PanelIcon; when Border is True a border of
' BorderColor / BorderWidth whose corners are rounded for the Rounded style.
Namespace ExtendedDotNET.Controls

    Public Enum BorderStyle
        Normal
        Flat
        XP
        Rounded
        Office2007
        BlueGel
    End Enum

End Namespace

Namespace ExtendedDotNET.Controls.Panels

    Public Class Panel
        Inherits Global.System.Windows.Forms.Panel

        Private _border As Boolean = True
        Private _borderColor As Color = Color.Gray
        Private _borderWidth As Integer = 1
        Private _caption As Boolean
        Private _captionBeginColor As Color = SystemColors.ActiveCaption
        Private _captionEndColor As Color = SystemColors.GradientActiveCaption
        Private _captionGradientDirection As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
        Private _captionHeight As Integer = 24
        Private _captionText As String = ""
        Private _captionTextAlignment As StringAlignment = StringAlignment.Near
        Private _captionTextColor As Color = SystemColors.ActiveCaptionText
        Private _gradientDirection As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
        Private _gradientStart As Color = SystemColors.Control
        Private _gradientEnd As Color = SystemColors.Control
        Private _iconVisible As Boolean
        Private _panelIcon As Image
        Private _style As ExtendedDotNET.Controls.BorderStyle = ExtendedDotNET.Controls.BorderStyle.Normal
        Private _textAntialias As Boolean = True

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        Public Property Border() As Boolean
            Get
                Return _border
            End Get
            Set(ByVal value As Boolean)
                _border = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth() As Integer
            Get
                Return _borderWidth
            End Get
            Set(ByVal value As Integer)
                _borderWidth = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>Shows the caption bar at the top of the panel.</summary>
        Public Property Caption() As Boolean
            Get
                Return _caption
            End Get
            Set(ByVal value As Boolean)
                _caption = value
                Invalidate()
            End Set
        End Property

        Public Property CaptionBeginColor() As Color
            Get
                Return _captionBeginColor
            End Get
            Set(ByVal value As Color)
                _captionBeginColor = value
                Invalidate()
            End Set
        End Property

        Public Property CaptionEndColor() As Color
            Get
                Return _captionEndColor
            End Get
            Set(ByVal value As Color)
                _captionEndColor = value
                Invalidate()
            End Set
        End Property

        Public Property CaptionGradientDirection() As Drawing2D.LinearGradientMode
            Get
                Return _captionGradientDirection
            End Get
            Set(ByVal value As Drawing2D.LinearGradientMode)
                _captionGradientDirection = value
                Invalidate()
            End Set
        End Property

        Public Property CaptionHeight() As Integer
            Get
                Return _captionHeight
            End Get
            Set(ByVal value As Integer)
                _captionHeight = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        Public Property CaptionText() As String
            Get
                Return _captionText
            End Get
            Set(ByVal value As String)
                _captionText = If(value, "")
                Invalidate()
            End Set
        End Property

        Public Property CaptionTextAlignment() As StringAlignment
            Get
                Return _captionTextAlignment
            End Get
            Set(ByVal value As StringAlignment)
                _captionTextAlignment = value
                Invalidate()
            End Set
        End Property

        Public Property CaptionTextColor() As Color
            Get
                Return _captionTextColor
            End Get
            Set(ByVal value As Color)
                _captionTextColor = value
                Invalidate()
            End Set
        End Property

        Public Property GradientDirection() As Drawing2D.LinearGradientMode
            Get
                Return _gradientDirection
            End Get
            Set(ByVal value As Drawing2D.LinearGradientMode)
                _gradientDirection = value
                Invalidate()
            End Set
        End Property

        Public Property GradientStart() As Color
            Get
                Return _gradientStart
            End Get
            Set(ByVal value As Color)
                _gradientStart = value
                Invalidate()
            End Set
        End Property

        Public Property GradientEnd() As Color
            Get
                Return _gradientEnd
            End Get
            Set(ByVal value As Color)
                _gradientEnd = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Draws PanelIcon at the left of the caption bar.</summary>
        Public Property IconVisible() As Boolean
            Get
                Return _iconVisible
            End Get
            Set(ByVal value As Boolean)
                _iconVisible = value
                Invalidate()
            End Set
        End Property

        Public Property PanelIcon() As Image
            Get
                Return _panelIcon
            End Get
            Set(ByVal value As Image)
                _panelIcon = value
                Invalidate()
            End Set
        End Property

        Public Property Style() As ExtendedDotNET.Controls.BorderStyle
            Get
                Return _style
            End Get
            Set(ByVal value As ExtendedDotNET.Controls.BorderStyle)
                _style = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Draws the caption text with anti-aliasing.</summary>
        Public Property TextAntialias() As Boolean
            Get
                Return _textAntialias
            End Get
            Set(ByVal value As Boolean)
                _textAntialias = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim r As Rectangle = ClientRectangle
            If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub

            Using bg As New Drawing2D.LinearGradientBrush(r, _gradientStart, _gradientEnd, _gradientDirection)
                g.FillRectangle(bg, r)
            End Using

            If _caption AndAlso _captionHeight > 0 Then
                Dim cap As New Rectangle(0, 0, r.Width, Math.Min(_captionHeight, r.Height))
                Using capBrush As New Drawing2D.LinearGradientBrush(cap, _captionBeginColor, _captionEndColor, _captionGradientDirection)
                    g.FillRectangle(capBrush, cap)
                End Using
                Dim textRect As RectangleF = New RectangleF(cap.X + 4, cap.Y, cap.Width - 8, cap.Height)
                If _iconVisible AndAlso _panelIcon IsNot Nothing Then
                    Dim iconSize As Integer = Math.Max(1, cap.Height - 4)
                    g.DrawImage(_panelIcon, New Rectangle(4, 2, iconSize, iconSize))
                    textRect = New RectangleF(iconSize + 8, cap.Y, Math.Max(0, cap.Width - iconSize - 12), cap.Height)
                End If
                g.TextRenderingHint = If(_textAntialias, Drawing.Text.TextRenderingHint.AntiAlias, Drawing.Text.TextRenderingHint.SystemDefault)
                Using sf As New StringFormat()
                    sf.Alignment = _captionTextAlignment
                    sf.LineAlignment = StringAlignment.Center
                    Using tb As New SolidBrush(_captionTextColor)
                        g.DrawString(_captionText, Font, tb, textRect, sf)
                    End Using
                End Using
            End If

            If _border AndAlso _borderWidth > 0 Then
                Using pen As New Pen(_borderColor, _borderWidth)
                    pen.Alignment = Drawing2D.PenAlignment.Inset
                    Dim br As New Rectangle(0, 0, r.Width - 1, r.Height - 1)
                    If _style = ExtendedDotNET.Controls.BorderStyle.Rounded Then
                        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        Dim d As Integer = Math.Max(2, Math.Min(16, Math.Min(br.Width, br.Height) \ 2))
                        Using path As New Drawing2D.GraphicsPath()
                            path.AddArc(br.Left, br.Top, d, d, 180, 90)
                            path.AddArc(br.Right - d, br.Top, d, d, 270, 90)
                            path.AddArc(br.Right - d, br.Bottom - d, d, d, 0, 90)
                            path.AddArc(br.Left, br.Bottom - d, d, d, 90, 90)
                            path.CloseFigure()
                            g.DrawPath(pen, path)
                        End Using
                    Else
                        g.DrawRectangle(pen, br)
                    End If
                End Using
            End If
        End Sub

    End Class

End Namespace
