' Stand-in for the maker's XPTable library: a WinForms grid control that shows the rows of a
' TableModel with the columns of a ColumnModel, rebuilt from its callers in src/.
' Kept simple: a header band (ColumnModel.HeaderHeight) with the column texts, one band per row
' (TableModel.RowHeight) with the cell texts, alternating row colour, optional grid lines, text
' columns aligned by their Alignment, and button columns drawn as push buttons. A click on a row
' selects it (SelectedItems); a click on a button cell raises CellButtonClicked with the cell and
' its column index; a double-click raises the usual Control.DoubleClick. A vertical scroll bar
' appears when the rows do not fit. Changes to rows and cell texts repaint the table.
Namespace XPTable.Models

    ''' <summary>
    ''' Only the value 0 (none) and Both are declared here, while XPTable also has Columns (1) and
    ''' Rows (2), which draw lines in one direction only.
    ''' </summary>
    Public Enum GridLines
        ' 0: no grid lines (the default)
        Both = 3
    End Enum

    Public Enum GridLineStyle
        ' 0: solid lines (the default)
        Dot = 1
        Dash = 2
        Dashed = 3
    End Enum

    Public Enum ColumnAlignment
        ' 0: left (the default)
        Center = 1
        Right = 2
    End Enum

    ''' <summary>A column of the ColumnModel: header text and width.</summary>
    Public MustInherit Class Column
        Private _text As String = ""
        Private _width As Integer = 75
        Private _alignment As ColumnAlignment
        Friend Owner As ColumnModel

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = Math.Max(0, value)
                Changed()
            End Set
        End Property

        Public Property Alignment() As ColumnAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As ColumnAlignment)
                _alignment = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    ''' <summary>A column whose cells show their text.</summary>
    Public Class TextColumn
        Inherits Column
        Private _editable As Boolean = True

        ''' <summary>Stored only: this table never edits cells in place.</summary>
        Public Property Editable() As Boolean
            Get
                Return _editable
            End Get
            Set(ByVal value As Boolean)
                _editable = value
            End Set
        End Property
    End Class

    ''' <summary>A column whose cells are push buttons labelled with the cell text.</summary>
    Public Class ButtonColumn
        Inherits Column
    End Class

    Public Class ColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of Column)
        Private ReadOnly _owner As ColumnModel

        Friend Sub New(ByVal owner As ColumnModel)
            _owner = owner
        End Sub

        Public Sub AddRange(ByVal columns() As Column)
            For Each c As Column In columns
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Column)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Column)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            item.Owner = _owner
            MyBase.SetItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c As Column In Me
                c.Owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.Changed()
        End Sub
    End Class

    Public Class ColumnModel
        Private ReadOnly _columns As ColumnCollection
        Private _headerHeight As Integer = 20
        Friend Event ModelChanged As EventHandler

        Public Sub New()
            _columns = New ColumnCollection(Me)
        End Sub

        Public ReadOnly Property Columns() As ColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Public Property HeaderHeight() As Integer
            Get
                Return _headerHeight
            End Get
            Set(ByVal value As Integer)
                _headerHeight = Math.Max(0, value)
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            RaiseEvent ModelChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>One cell of a row; its text is shown in the column at the same position.</summary>
    Public Class Cell
        Private _text As String
        Private _row As Row

        Public Sub New(ByVal text As String)
            _text = If(text, "")
        End Sub

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                If _row IsNot Nothing Then _row.Changed()
            End Set
        End Property

        ''' <summary>The row holding this cell (Nothing until the cell is added to a row).</summary>
        Public ReadOnly Property Row() As Row
            Get
                Return _row
            End Get
        End Property

        Friend Sub SetRow(ByVal owner As Row)
            _row = owner
        End Sub
    End Class

    Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)
        Private ReadOnly _owner As Row

        Friend Sub New(ByVal owner As Row)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Cell)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            item.SetRow(_owner)
            MyBase.InsertItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Cell)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            item.SetRow(_owner)
            MyBase.SetItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).SetRow(Nothing)
            MyBase.RemoveItem(index)
            _owner.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c As Cell In Me
                c.SetRow(Nothing)
            Next
            MyBase.ClearItems()
            _owner.Changed()
        End Sub
    End Class

    ''' <summary>One row of the TableModel.</summary>
    Public Class Row
        Private ReadOnly _cells As CellCollection
        Private _foreColor As Color = Color.Empty
        Friend Owner As TableModel

        Public Sub New()
            _cells = New CellCollection(Me)
        End Sub

        Public ReadOnly Property Cells() As CellCollection
            Get
                Return _cells
            End Get
        End Property

        ''' <summary>Text colour of the row; Color.Empty uses the table's ForeColor.</summary>
        Public Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Position of the row in its TableModel's Rows, -1 when not in a model.</summary>
        Public ReadOnly Property Index() As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Rows.IndexOf(Me)
            End Get
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    Public Class RowCollection
        Inherits System.Collections.ObjectModel.Collection(Of Row)
        Private ReadOnly _owner As TableModel

        Friend Sub New(ByVal owner As TableModel)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Row)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Row)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            Me(index).Owner = Nothing
            item.Owner = _owner
            MyBase.SetItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each r As Row In Me
                r.Owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.Changed()
        End Sub
    End Class

    Public Class TableModel
        Private ReadOnly _rows As RowCollection
        Private _rowHeight As Integer = 15
        Friend Event ModelChanged As EventHandler

        Public Sub New()
            _rows = New RowCollection(Me)
        End Sub

        Public ReadOnly Property Rows() As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public Property RowHeight() As Integer
            Get
                Return _rowHeight
            End Get
            Set(ByVal value As Integer)
                _rowHeight = Math.Max(1, value)
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            RaiseEvent ModelChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The grid control.</summary>
    Public Class Table
        Inherits Global.System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs)

        Private WithEvents _columnModel As ColumnModel
        Private WithEvents _tableModel As TableModel
        Private ReadOnly _selected As New List(Of Row)
        Private ReadOnly _scroll As VScrollBar
        Private _alternatingRowColor As Color = Color.Transparent
        Private _fullRowSelect As Boolean
        Private _gridColor As Color = SystemColors.Control
        Private _gridLines As GridLines
        Private _gridLineStyle As GridLineStyle
        Private _headerFont As Font
        Private _headerStyle As ColumnHeaderStyle = ColumnHeaderStyle.Clickable
        Private _noItemsText As String = ""
        Private _initializing As Boolean
        Private _pressedRow As Row
        Private _pressedColumn As Integer = -1

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            _scroll = New VScrollBar()
            _scroll.Dock = DockStyle.Right
            _scroll.Visible = False
            AddHandler _scroll.ValueChanged, Sub(s, e) Invalidate()
            Controls.Add(_scroll)
        End Sub

#Region "Properties"

        Public Property ColumnModel() As ColumnModel
            Get
                Return _columnModel
            End Get
            Set(ByVal value As ColumnModel)
                _columnModel = value
                ModelsChanged()
            End Set
        End Property

        Public Property TableModel() As TableModel
            Get
                Return _tableModel
            End Get
            Set(ByVal value As TableModel)
                _tableModel = value
                _selected.Clear()
                ModelsChanged()
            End Set
        End Property

        ''' <summary>Background of every second row; Transparent keeps BackColor.</summary>
        Public Property AlternatingRowColor() As Color
            Get
                Return _alternatingRowColor
            End Get
            Set(ByVal value As Color)
                _alternatingRowColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Highlights the whole selected row instead of only its first cell.</summary>
        Public Property FullRowSelect() As Boolean
            Get
                Return _fullRowSelect
            End Get
            Set(ByVal value As Boolean)
                _fullRowSelect = value
                Invalidate()
            End Set
        End Property

        Public Property GridColor() As Color
            Get
                Return _gridColor
            End Get
            Set(ByVal value As Color)
                _gridColor = value
                Invalidate()
            End Set
        End Property

        Public Property GridLines() As GridLines
            Get
                Return _gridLines
            End Get
            Set(ByVal value As GridLines)
                _gridLines = value
                Invalidate()
            End Set
        End Property

        Public Property GridLineStyle() As GridLineStyle
            Get
                Return _gridLineStyle
            End Get
            Set(ByVal value As GridLineStyle)
                _gridLineStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Font of the header band; Nothing uses the table's Font.</summary>
        Public Property HeaderFont() As Font
            Get
                Return If(_headerFont, Font)
            End Get
            Set(ByVal value As Font)
                _headerFont = value
                Invalidate()
            End Set
        End Property

        ''' <summary>None hides the header band; the other values show it (no sorting either way).</summary>
        Public Property HeaderStyle() As ColumnHeaderStyle
            Get
                Return _headerStyle
            End Get
            Set(ByVal value As ColumnHeaderStyle)
                _headerStyle = value
                ModelsChanged()
            End Set
        End Property

        ''' <summary>Text shown when the table has no rows.</summary>
        Public Property NoItemsText() As String
            Get
                Return _noItemsText
            End Get
            Set(ByVal value As String)
                _noItemsText = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>The selected rows (at most one: the row last clicked).</summary>
        Public ReadOnly Property SelectedItems() As Row()
            Get
                Return _selected.ToArray()
            End Get
        End Property

#End Region

#Region "ISupportInitialize"

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            ModelsChanged()
        End Sub

#End Region

#Region "Layout"

        Private Sub OnModelChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _columnModel.ModelChanged, _tableModel.ModelChanged
            ModelsChanged()
        End Sub

        Private Sub ModelsChanged()
            ' Rows that left the model are no longer selected.
            _selected.RemoveAll(Function(r) _tableModel Is Nothing OrElse r.Owner IsNot _tableModel)
            If _initializing Then Exit Sub
            UpdateScrollBar()
            Invalidate()
        End Sub

        Private ReadOnly Property HeaderBandHeight() As Integer
            Get
                If _columnModel Is Nothing OrElse _headerStyle = ColumnHeaderStyle.None Then Return 0
                Return _columnModel.HeaderHeight
            End Get
        End Property

        Private ReadOnly Property RowBandHeight() As Integer
            Get
                If _tableModel Is Nothing Then Return 15
                Return _tableModel.RowHeight
            End Get
        End Property

        Private ReadOnly Property RowCount() As Integer
            Get
                If _tableModel Is Nothing Then Return 0
                Return _tableModel.Rows.Count
            End Get
        End Property

        Private ReadOnly Property VisibleRowCount() As Integer
            Get
                Return Math.Max(1, (ClientSize.Height - HeaderBandHeight) \ RowBandHeight)
            End Get
        End Property

        Private ReadOnly Property FirstVisibleRow() As Integer
            Get
                Return If(_scroll.Visible, _scroll.Value, 0)
            End Get
        End Property

        Private Sub UpdateScrollBar()
            Dim visibleRows As Integer = VisibleRowCount
            If RowCount > visibleRows Then
                _scroll.Minimum = 0
                _scroll.LargeChange = visibleRows
                _scroll.SmallChange = 1
                _scroll.Maximum = RowCount - 1
                If _scroll.Value > RowCount - visibleRows Then _scroll.Value = Math.Max(0, RowCount - visibleRows)
                _scroll.Visible = True
            Else
                _scroll.Value = 0
                _scroll.Visible = False
            End If
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBar()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _scroll.Visible Then Exit Sub
            Dim v As Integer = _scroll.Value - Math.Sign(e.Delta) * 3
            v = Math.Max(0, Math.Min(v, RowCount - VisibleRowCount))
            _scroll.Value = v
        End Sub

        ''' <summary>Row index and column index under a point, -1 where there is none.</summary>
        Private Sub HitTest(ByVal p As Point, ByRef rowIndex As Integer, ByRef columnIndex As Integer)
            rowIndex = -1
            columnIndex = -1
            If p.Y < HeaderBandHeight Then Exit Sub
            Dim r As Integer = FirstVisibleRow + (p.Y - HeaderBandHeight) \ RowBandHeight
            If r >= 0 AndAlso r < RowCount Then rowIndex = r
            If _columnModel Is Nothing Then Exit Sub
            Dim x As Integer = 0
            For i As Integer = 0 To _columnModel.Columns.Count - 1
                Dim w As Integer = _columnModel.Columns(i).Width
                If p.X >= x AndAlso p.X < x + w Then
                    columnIndex = i
                    Exit For
                End If
                x += w
            Next
        End Sub

#End Region

#Region "Mouse"

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Focused Then Focus()
            Dim rowIndex, columnIndex As Integer
            HitTest(e.Location, rowIndex, columnIndex)
            _pressedRow = Nothing
            _pressedColumn = -1
            If rowIndex < 0 Then Exit Sub
            Dim row As Row = _tableModel.Rows(rowIndex)
            _selected.Clear()
            _selected.Add(row)
            If e.Button = MouseButtons.Left AndAlso columnIndex >= 0 AndAlso TypeOf _columnModel.Columns(columnIndex) Is ButtonColumn Then
                _pressedRow = row
                _pressedColumn = columnIndex
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim pressedRow As Row = _pressedRow
            Dim pressedColumn As Integer = _pressedColumn
            _pressedRow = Nothing
            _pressedColumn = -1
            If pressedRow Is Nothing Then Exit Sub
            Invalidate()
            Dim rowIndex, columnIndex As Integer
            HitTest(e.Location, rowIndex, columnIndex)
            ' The button fires when the mouse is released over the same button cell.
            If rowIndex < 0 OrElse _tableModel.Rows(rowIndex) IsNot pressedRow OrElse columnIndex <> pressedColumn Then Exit Sub
            If pressedColumn >= pressedRow.Cells.Count Then Exit Sub
            RaiseEvent CellButtonClicked(Me, New XPTable.Events.CellButtonEventArgs(pressedRow.Cells(pressedColumn), pressedColumn))
        End Sub

#End Region

#Region "Paint"

        Private Function NewGridPen() As Pen
            Dim pen As New Pen(_gridColor)
            Select Case _gridLineStyle
                Case GridLineStyle.Dot
                    pen.DashStyle = Drawing2D.DashStyle.Dot
                Case GridLineStyle.Dash, GridLineStyle.Dashed
                    pen.DashStyle = Drawing2D.DashStyle.Dash
            End Select
            Return pen
        End Function

        Private Shared Function FlagsFor(ByVal alignment As ColumnAlignment) As TextFormatFlags
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
            Select Case alignment
                Case ColumnAlignment.Center
                    flags = flags Or TextFormatFlags.HorizontalCenter
                Case ColumnAlignment.Right
                    flags = flags Or TextFormatFlags.Right
                Case Else
                    flags = flags Or TextFormatFlags.Left
            End Select
            Return flags
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' This stub has no horizontal scroll bar, so columns that reach past the right edge
            ' are cut off, unlike XPTable, which can scroll them into view.
            Dim areaWidth As Integer = ClientSize.Width - If(_scroll.Visible, _scroll.Width, 0)
            Using back As New SolidBrush(BackColor)
                g.FillRectangle(back, ClientRectangle)
            End Using

            Dim columns As New List(Of Column)
            If _columnModel IsNot Nothing Then columns.AddRange(_columnModel.Columns)
            Dim headerHeight As Integer = HeaderBandHeight
            Dim rowHeight As Integer = RowBandHeight

            ' Header band
            If headerHeight > 0 Then
                Dim x As Integer = 0
                For Each col As Column In columns
                    Dim cellRect As New Rectangle(x, 0, col.Width, headerHeight)
                    ControlPaint.DrawButton(g, cellRect, ButtonState.Normal)
                    TextRenderer.DrawText(g, col.Text, HeaderFont, Rectangle.Inflate(cellRect, -3, 0), ForeColor, FlagsFor(col.Alignment))
                    x += col.Width
                Next
            End If

            If RowCount = 0 Then
                If _noItemsText <> "" Then
                    Dim textRect As New Rectangle(0, headerHeight, areaWidth, Math.Max(0, ClientSize.Height - headerHeight))
                    TextRenderer.DrawText(g, _noItemsText, Font, textRect, SystemColors.GrayText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top)
                End If
                Exit Sub
            End If

            Dim first As Integer = FirstVisibleRow
            Dim last As Integer = Math.Min(RowCount - 1, first + VisibleRowCount)
            Using gridPen As Pen = NewGridPen()
                For r As Integer = first To last
                    Dim row As Row = _tableModel.Rows(r)
                    Dim y As Integer = headerHeight + (r - first) * rowHeight
                    Dim rowRect As New Rectangle(0, y, areaWidth, rowHeight)
                    Dim isSelected As Boolean = _selected.Contains(row)

                    If (r Mod 2) = 1 AndAlso _alternatingRowColor <> Color.Transparent AndAlso Not _alternatingRowColor.IsEmpty Then
                        Using alt As New SolidBrush(_alternatingRowColor)
                            g.FillRectangle(alt, rowRect)
                        End Using
                    End If
                    If isSelected Then
                        Dim selRect As Rectangle = rowRect
                        If Not _fullRowSelect AndAlso columns.Count > 0 Then selRect.Width = columns(0).Width
                        g.FillRectangle(SystemBrushes.Highlight, selRect)
                    End If

                    Dim x As Integer = 0
                    For c As Integer = 0 To columns.Count - 1
                        Dim col As Column = columns(c)
                        Dim cellRect As New Rectangle(x, y, col.Width, rowHeight)
                        Dim text As String = If(c < row.Cells.Count, row.Cells(c).Text, "")
                        If TypeOf col Is ButtonColumn Then
                            If c < row.Cells.Count Then
                                Dim buttonRect As Rectangle = Rectangle.Inflate(cellRect, -2, -2)
                                Dim state As ButtonState = If(row Is _pressedRow AndAlso c = _pressedColumn, ButtonState.Pushed, ButtonState.Normal)
                                ControlPaint.DrawButton(g, buttonRect, state)
                                TextRenderer.DrawText(g, text, Font, buttonRect, SystemColors.ControlText, FlagsFor(ColumnAlignment.Center))
                            End If
                        Else
                            Dim textColor As Color
                            If isSelected AndAlso (_fullRowSelect OrElse c = 0) Then
                                textColor = SystemColors.HighlightText
                            ElseIf Not row.ForeColor.IsEmpty Then
                                textColor = row.ForeColor
                            Else
                                textColor = ForeColor
                            End If
                            TextRenderer.DrawText(g, text, Font, Rectangle.Inflate(cellRect, -3, 0), textColor, FlagsFor(col.Alignment))
                        End If
                        x += col.Width
                    Next

                    ' Only Both draws lines in this stub; a GridLines value of 1 or 2, which
                    ' XPTable draws as column lines or row lines, draws no lines at all here.
                    If _gridLines = GridLines.Both Then
                        g.DrawLine(gridPen, 0, y + rowHeight - 1, areaWidth, y + rowHeight - 1)
                        Dim gx As Integer = 0
                        For Each col As Column In columns
                            gx += col.Width
                            g.DrawLine(gridPen, gx - 1, y, gx - 1, y + rowHeight - 1)
                        Next
                    End If
                Next
            End Using
        End Sub

#End Region

    End Class

End Namespace

Namespace XPTable.Events

    ''' <summary>Data of Table.CellButtonClicked: the clicked cell and its column index.</summary>
    Public Class CellButtonEventArgs
        Inherits Global.System.EventArgs

        Private ReadOnly _cell As XPTable.Models.Cell
        Private ReadOnly _column As Integer

        Public Sub New(ByVal cell As XPTable.Models.Cell, ByVal column As Integer)
            _cell = cell
            _column = column
        End Sub

        Public ReadOnly Property Cell() As XPTable.Models.Cell
            Get
                Return _cell
            End Get
        End Property

        ''' <summary>Index of the button's column in the ColumnModel.</summary>
        Public ReadOnly Property Column() As Integer
            Get
                Return _column
            End Get
        End Property
    End Class

End Namespace
