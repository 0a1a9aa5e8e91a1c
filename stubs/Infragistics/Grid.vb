' Stand-in for the commercial control library's grid: bound to a data source, painted as stacked rows.
Imports Infragistics.Win.Layout
Imports Infragistics.Win.UltraWinDataSource

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Each enum here holds only some of the library's members; the library's Activation, for one,
    ''' also has AllowEdit and NoEdit.
    ''' </summary>
    Public Enum Activation
        Disabled
        ActivateOnly
    End Enum

    Public Enum AllowColMoving
        NotAllowed
    End Enum

    Public Enum AllowColSwapping
        NotAllowed
    End Enum

    Public Enum AutoFitStyle
        None
        ExtendLastColumn
    End Enum

    Public Enum ButtonDisplayStyle
        Always
    End Enum

    Public Enum CellClickAction
        RowSelect
    End Enum

    Public Enum ColumnStyle
        [Default]
        Button
    End Enum

    Public Enum LabelPosition
        None
        Bottom
    End Enum

    Public Enum RowLayoutStyle
        ColumnLayout
    End Enum

    Public Enum RowSizing
        Free
    End Enum

    Public Enum RowSizingArea
        RowBordersOnly
    End Enum

    Public Enum ScrollStyle
        Immediate
    End Enum

    Public Enum SelectType
        None
        [Single]
    End Enum

    Public Enum SortIndicator
        Disabled
    End Enum

    Public Enum ViewStyle
        SingleBand
    End Enum

    Public Enum ViewStyleBand
        Horizontal
    End Enum

    Public Class ColumnHeader
        Public Property Caption As String
        Public Property VisiblePosition As Integer
    End Class

    ''' <summary>Placement of a column in a row layout; kept, not used for painting.</summary>
    Public Class RowLayoutColumnInfo
        Public ReadOnly Property CellInsets As New Insets
        Public Property OriginX As Integer
        Public Property OriginY As Integer
        Public Property SpanX As Integer
        Public Property SpanY As Integer
        Public Property WeightX As Single
        Public Property WeightY As Single
        Public Property PreferredCellSize As Size
        Public Property MinimumCellSize As Size
        Public Property LabelPosition As LabelPosition
    End Class

    ''' <summary>A grid column: painted with its Width, in Header.VisiblePosition order, as a button when Style is Button.</summary>
    Public Class UltraGridColumn
        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As New ColumnHeader
        Public ReadOnly Property RowLayoutColumnInfo As New RowLayoutColumnInfo
        Public Property Width As Integer = 100
        Public Property MinWidth As Integer
        Public Property Style As ColumnStyle
        ''' <summary>
        ''' CellAppearance is never read for painting, which uses the row's appearance instead; in
        ''' the library a column's CellAppearance styles its cells.
        ''' </summary>
        Public Property CellAppearance As New Appearance
        Public Property CellButtonAppearance As New Appearance
        Public Property CellActivation As Activation
        Public Property CellClickAction As CellClickAction
        ''' <summary>
        ''' Cell text always word-wraps here, whatever CellMultiLine says, whereas the library wraps
        ''' a cell's text onto several lines only when CellMultiLine is True.
        ''' </summary>
        Public Property CellMultiLine As DefaultableBoolean
        Public Property ButtonDisplayStyle As ButtonDisplayStyle
        Public Property SortIndicator As SortIndicator

        Public Sub New(key As String)
            Me.Key = key
            Header.Caption = key
        End Sub
    End Class

    Public Class ColumnsCollection
        Inherits KeyedColumns(Of UltraGridColumn)

        Protected Overrides Function GetKeyForItem(item As UltraGridColumn) As String
            Return item.Key
        End Function
    End Class

    ''' <summary>
    ''' Of these settings the grid reads only MinRowHeight, and only from DisplayLayout.Override; a
    ''' band's Override is never consulted, while in the library a band's override takes precedence
    ''' over the layout's and all these settings take effect.
    ''' </summary>
    Public Class UltraGridOverride
        Public Property AllowColMoving As AllowColMoving
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property CellClickAction As CellClickAction
        Public Property MinRowHeight As Integer
        Public Property RowSelectors As DefaultableBoolean
        Public Property RowSizing As RowSizing
        Public Property RowSizingArea As RowSizingArea
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeRow As SelectType
    End Class

    Public Class SpecialBoxBase
        Public Property BorderStyle As UIElementBorderStyle
    End Class

    Public Class GroupByBox
        Inherits SpecialBoxBase
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property PromptAppearance As New Appearance
    End Class

    Public Class UltraGridBand
        Public ReadOnly Property Key As String
        Public ReadOnly Property Columns As New ColumnsCollection
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property RowLayoutStyle As RowLayoutStyle

        ''' <summary>
        ''' parentIndex is ignored, so no band has a parent; in the library it places the band under
        ''' its parent band.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
            Me.Key = key
        End Sub
    End Class

    ''' <summary>The grid's settings; the first band of BandsSerializer styles the bound columns.</summary>
    Public Class UltraGridLayout
        Public ReadOnly Property UIElement As UIElement
        Public ReadOnly Property BandsSerializer As New List(Of UltraGridBand)
        Public ReadOnly Property Override As New UltraGridOverride
        ''' <summary>
        ''' GroupByBox, ScrollStyle, ViewStyle, ViewStyleBand, the scroll-region limits and the
        ''' default selected colors are kept but never read, so unlike in the library they change
        ''' nothing on screen.
        ''' </summary>
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property AutoFitStyle As AutoFitStyle
        Public Property CaptionAppearance As New Appearance
        Public Property CaptionVisible As DefaultableBoolean
        Public Property DefaultSelectedBackColor As Color
        Public Property DefaultSelectedForeColor As Color
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyle As ViewStyle
        Public Property ViewStyleBand As ViewStyleBand

        Friend Sub New(grid As UltraGridBase)
            UIElement = New UIElement(grid)
        End Sub
    End Class

    Public MustInherit Class UltraGridBase
        Inherits ScrollableControl
        Public ReadOnly Property DisplayLayout As UltraGridLayout

        Friend Sub New()
            DisplayLayout = New UltraGridLayout(Me)
        End Sub

        Friend MustOverride Function HitTest(point As Point) As UIElement
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cell As UltraGridCell

        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub
    End Class

    Public Class ClickCellEventArgs
        Inherits CellEventArgs

        Public Sub New(cell As UltraGridCell)
            MyBase.New(cell)
        End Sub
    End Class

    ''' <summary>
    ''' Shows the rows of the bound data source: a caption, a header line, then each row with one
    ''' cell per bound column. A click in a cell raises ClickCell, and ClickCellButton in a Button column.
    ''' </summary>
    Public Class UltraGrid
        Inherits UltraGridBase
        Implements ISupportInitialize

        Friend Const LineHeight As Integer = 22
        Private _dataSource As UltraDataSource
        Private ReadOnly _unstyledColumns As New Dictionary(Of String, UltraGridColumn)

        ''' <summary>
        ''' Rows stay in the data source's order; the sorting and filtering that the library's grid
        ''' offers are absent here.
        ''' </summary>
        Public ReadOnly Property Rows As New RowsCollection
        Public Property StyleSetName As String
        Public Event ClickCell(sender As Object, e As ClickCellEventArgs)
        Public Event ClickCellButton(sender As Object, e As CellEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            AutoScroll = True
        End Sub

        ''' <summary>A data source of this library; its rows become the grid's rows as they are added or cleared.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If _dataSource IsNot Nothing Then RemoveHandler _dataSource.Rows.Changed, AddressOf OnDataRowsChanged
                ' Only this library's UltraDataSource is accepted: any other object fails the
                ' CType cast, whereas the library's grid also binds to tables, data sets and
                ' lists.
                _dataSource = CType(value, UltraDataSource)
                OnDataRowsChanged(Nothing)
                If _dataSource Is Nothing Then Return
                AddHandler _dataSource.Rows.Changed, AddressOf OnDataRowsChanged
                For i As Integer = 0 To _dataSource.Rows.Count - 1
                    OnDataRowsChanged(_dataSource.Rows(i))
                Next
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub OnDataRowsChanged(row As UltraDataRow)
            If row Is Nothing Then
                Rows.Items.Clear()
            Else
                Rows.Items.Add(New UltraGridRow(Me, row, Rows.Items.Count))
            End If
            Relayout()
        End Sub

        ''' <summary>The styled column for a bound column key; a key that the data source lacks throws.</summary>
        Friend Function GridColumn(key As String) As UltraGridColumn
            key = _dataSource.Band.Columns(key).Key
            Dim band As UltraGridBand = DisplayLayout.BandsSerializer.FirstOrDefault()
            If band IsNot Nothing AndAlso band.Columns.Contains(key) Then Return band.Columns(key)
            If Not _unstyledColumns.ContainsKey(key) Then
                _unstyledColumns(key) = New UltraGridColumn(key)
                _unstyledColumns(key).Header.VisiblePosition = Integer.MaxValue
            End If
            Return _unstyledColumns(key)
        End Function

        ''' <summary>The bound columns in VisiblePosition order.</summary>
        Friend Function DisplayColumns() As List(Of UltraGridColumn)
            If _dataSource Is Nothing Then Return New List(Of UltraGridColumn)
            Return _dataSource.Band.Columns.Select(Function(c) GridColumn(c.Key)).OrderBy(Function(c) c.Header.VisiblePosition).ToList()
        End Function

        ''' <summary>The displayed columns with their left edge and painted width.</summary>
        Private Function ColumnSpans() As List(Of (Column As UltraGridColumn, X As Integer, Width As Integer))
            Dim spans As New List(Of (Column As UltraGridColumn, X As Integer, Width As Integer))
            Dim columns As List(Of UltraGridColumn) = DisplayColumns()
            Dim x As Integer = 0
            For i As Integer = 0 To columns.Count - 1
                Dim width As Integer = columns(i).Width
                If i = columns.Count - 1 AndAlso DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn Then width = Math.Max(width, ClientSize.Width - x)
                spans.Add((columns(i), x, width))
                x += width
            Next
            Return spans
        End Function

        Private ReadOnly Property RowsTop As Integer
            Get
                Return If(DisplayLayout.CaptionVisible = DefaultableBoolean.True, 2 * LineHeight, LineHeight)
            End Get
        End Property

        ''' <summary>Sets the scrollable extent after rows or heights changed, and repaints.</summary>
        Friend Sub Relayout()
            AutoScrollMinSize = New Size(DisplayColumns().Sum(Function(c) c.Width), RowsTop + Rows.Items.Sum(Function(r) r.Height))
            Invalidate()
        End Sub

        ''' <summary>The row and the column under a client point.</summary>
        Friend Overrides Function HitTest(point As Point) As UIElement
            Dim p As New Point(point.X - AutoScrollPosition.X, point.Y - AutoScrollPosition.Y)
            Dim column As UltraGridColumn = ColumnSpans().FirstOrDefault(Function(s) p.X >= s.X AndAlso p.X < s.X + s.Width).Column
            Dim y As Integer = RowsTop
            For Each row As UltraGridRow In Rows.Items
                If p.Y >= y AndAlso p.Y < y + row.Height Then Return New UIElement(Me, row, column)
                y += row.Height
            Next
            Return New UIElement(Me, column)
        End Function

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim hit As UIElement = HitTest(e.Location)
            Dim row = CType(hit.GetContext(GetType(UltraGridRow)), UltraGridRow)
            Dim column = CType(hit.GetContext(GetType(UltraGridColumn)), UltraGridColumn)
            If row Is Nothing OrElse column Is Nothing OrElse row.Cells(column.Key).Hidden Then Return
            Dim cell As UltraGridCell = row.Cells(column.Key)
            RaiseEvent ClickCell(Me, New ClickCellEventArgs(cell))
            If column.Style = ColumnStyle.Button Then RaiseEvent ClickCellButton(Me, New CellEventArgs(cell))
        End Sub

        ''' <summary>A font of the grid's family with the appearance's size and boldness.</summary>
        Private Function FontOf(appearance As Appearance) As Font
            Dim size As Single = If(appearance.FontData.SizeInPoints > 0, appearance.FontData.SizeInPoints, Font.SizeInPoints)
            Return New Font(Font.FontFamily, size, If(appearance.FontData.Bold = DefaultableBoolean.True, FontStyle.Bold, FontStyle.Regular))
        End Function

        Private Shared Function TextFlags(appearance As Appearance) As TextFormatFlags
            Return TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl Or If(appearance.TextVAlign = VAlign.Middle, TextFormatFlags.VerticalCenter, TextFormatFlags.Top)
        End Function

        Private Shared Function CellImage(cell As UltraGridCell) As Image
            Return If(cell.Column.Style = ColumnStyle.Button, cell.Column.CellButtonAppearance.Image, TryCast(cell.Value, Image))
        End Function

        ''' <summary>The height that fits the row's visible texts and images.</summary>
        Friend Function FittingHeight(row As UltraGridRow) As Integer
            Dim height As Integer = Math.Max(DisplayLayout.Override.MinRowHeight, LineHeight)
            Using font As Font = FontOf(row.Appearance)
                For Each span In ColumnSpans()
                    Dim cell As UltraGridCell = row.Cells(span.Column.Key)
                    If cell.Hidden Then Continue For
                    Dim image As Image = CellImage(cell)
                    Dim content As Integer = If(image IsNot Nothing, image.Height, TextRenderer.MeasureText(cell.Text, font, New Size(span.Width - 6, 0), TextFlags(row.Appearance)).Height)
                    height = Math.Max(height, content + 6)
                Next
            End Using
            Return height
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            Dim spans = ColumnSpans()
            Dim width As Integer = spans.Sum(Function(s) s.Width)
            Dim y As Integer = 0
            If DisplayLayout.CaptionVisible = DefaultableBoolean.True Then
                Dim caption As New Rectangle(0, 0, width, LineHeight)
                g.FillRectangle(SystemBrushes.ActiveCaption, caption)
                Using font As Font = FontOf(DisplayLayout.CaptionAppearance)
                    TextRenderer.DrawText(g, Text, font, caption, SystemColors.ActiveCaptionText, TextFormatFlags.VerticalCenter)
                End Using
                y = LineHeight
            End If
            For Each span In spans
                Dim header As New Rectangle(span.X, y, span.Width, LineHeight)
                ControlPaint.DrawButton(g, header, ButtonState.Flat)
                TextRenderer.DrawText(g, span.Column.Header.Caption, Font, header, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Next
            y += LineHeight
            For Each row As UltraGridRow In Rows.Items
                PaintRow(g, row, spans, y, width)
                y += row.Height
            Next
        End Sub

        Private Sub PaintRow(g As Graphics, row As UltraGridRow, spans As List(Of (Column As UltraGridColumn, X As Integer, Width As Integer)), y As Integer, width As Integer)
            If Not row.Appearance.BackColor.IsEmpty Then
                Using back As New SolidBrush(row.Appearance.BackColor)
                    g.FillRectangle(back, 0, y, width, row.Height)
                End Using
            End If
            Dim textColor As Color = If(row.Appearance.ForeColor.IsEmpty, ForeColor, row.Appearance.ForeColor)
            Using font As Font = FontOf(row.Appearance)
                For Each span In spans
                    Dim cell As UltraGridCell = row.Cells(span.Column.Key)
                    If cell.Hidden Then Continue For
                    Dim bounds As New Rectangle(span.X, y, span.Width, row.Height)
                    g.DrawRectangle(SystemPens.ControlDark, bounds)
                    Dim image As Image = CellImage(cell)
                    If span.Column.Style = ColumnStyle.Button Then ControlPaint.DrawButton(g, Rectangle.Inflate(bounds, -1, -1), ButtonState.Normal)
                    If image IsNot Nothing Then
                        Dim scale As Double = Math.Min(1, Math.Min((bounds.Width - 4) / image.Width, (bounds.Height - 4) / image.Height))
                        Dim size As New Size(CInt(image.Width * scale), CInt(image.Height * scale))
                        g.DrawImage(image, bounds.X + (bounds.Width - size.Width) \ 2, bounds.Y + 2, size.Width, size.Height)
                    Else
                        TextRenderer.DrawText(g, cell.Text, font, Rectangle.Inflate(bounds, -3, -3), textColor, TextFlags(row.Appearance))
                    End If
                Next
            End Using
        End Sub
    End Class

    ''' <summary>The grid's rows, in the data source's order.</summary>
    Public Class RowsCollection
        Friend ReadOnly Items As New List(Of UltraGridRow)

        Default Public ReadOnly Property Item(index As Integer) As UltraGridRow
            Get
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' RowsCollection offers GetEnumerator only by pattern and implements no IEnumerable, so
        ''' For Each works but LINQ and other IEnumerable consumers cannot take grid.Rows, unlike
        ''' the library's RowsCollection.
        ''' </summary>
        Public Function GetEnumerator() As RowEnumerator
            Return New RowEnumerator(Items)
        End Function
    End Class

    Public Class RowEnumerator
        Private ReadOnly _rows As List(Of UltraGridRow)
        Private _index As Integer = -1

        Friend Sub New(rows As List(Of UltraGridRow))
            _rows = rows
        End Sub

        Public ReadOnly Property Current As UltraGridRow
            Get
                Return _rows(_index)
            End Get
        End Property

        Public Function MoveNext() As Boolean
            _index += 1
            Return _index < _rows.Count
        End Function
    End Class

    ''' <summary>A grid row over one data source row (its ListObject).</summary>
    Public Class UltraGridRow
        Private ReadOnly _grid As UltraGrid
        Private ReadOnly _cells As New Dictionary(Of UltraGridColumn, UltraGridCell)
        Private _height As Integer = UltraGrid.LineHeight
        Public ReadOnly Property ListObject As Object
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Appearance As New Appearance

        Friend Sub New(grid As UltraGrid, dataRow As UltraDataRow, index As Integer)
            _grid = grid
            ListObject = dataRow
            Me.Index = index
        End Sub

        ''' <summary>The data row's index in the data source.</summary>
        Public ReadOnly Property ListIndex As Integer
            Get
                Return CType(ListObject, UltraDataRow).Index
            End Get
        End Property

        ''' <summary>The cell under a bound column key; a key that no column has throws.</summary>
        Public ReadOnly Property Cells(key As String) As UltraGridCell
            Get
                Dim column As UltraGridColumn = _grid.GridColumn(key)
                If Not _cells.ContainsKey(column) Then _cells(column) = New UltraGridCell(Me, column)
                Return _cells(column)
            End Get
        End Property

        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
                _grid.Relayout()
            End Set
        End Property

        ''' <summary>Sets the height that fits the row's visible texts and images.</summary>
        Public Sub PerformAutoSize()
            Height = _grid.FittingHeight(Me)
        End Sub
    End Class

    Public Class UltraGridCell
        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn
        Public Property Hidden As Boolean

        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        ''' <summary>
        ''' Value can only be read here, straight from the bound data row; the library's cell also
        ''' lets Value be set.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return CType(Row.ListObject, UltraDataRow)(Column.Key)
            End Get
        End Property

        ''' <summary>The value as text; an image shows no text.</summary>
        Public ReadOnly Property Text As String
            Get
                Return If(TypeOf Value Is Image, String.Empty, Convert.ToString(Value))
            End Get
        End Property
    End Class

End Namespace
