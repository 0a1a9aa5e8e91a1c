' The host's own palettes that the add-on's workspaces name: the 3D canvas, the tree of rows (the
' selection source) and the attribute list (columns that can be dragged onto a gauge).
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.Columns

''' <summary>
''' Each host palette implements this so a reload of the active model view can rebuild it in place.
''' OnReloaded in HostWindow finds such controls by walking the control tree.
''' </summary>
Friend Interface IRefreshable
    Sub RefreshFromModel()
End Interface

Friend Module HostPaletteHelpers

    ''' <summary>
    ''' Yields every descendant, depth first, with each child before its own children. The parent
    ''' itself is not included, and a control with no children gives an empty sequence.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(child.AllControls()))
    End Function

    ''' <summary>
    ''' Returns no tables while no model view is active, so palettes can be built, refreshed or
    ''' painted before the first view is activated.
    ''' </summary>
    Friend Function InScopeTables(player As SingleModelPlayer) As IEnumerable(Of TableView)
        If player.ActiveModelView Is Nothing Then Return Enumerable.Empty(Of TableView)()
        Return player.ActiveModelView.ModelView.InScopeTables
    End Function

    ''' <summary>
    ''' Labels a row by its table name and its Name string, for example "Walls: W1". A row without a
    ''' Name falls back to its one-based position, so the third row of Walls reads "Walls: row 3".
    ''' </summary>
    Friend Function RowName(row As Row) As String
        Dim name As String = Nothing
        If row.Helper.TryGetString("Name", name) Then Return row.Table.Name & ": " & name
        Return row.Table.Name & ": row " & (row.Table.Rows.IndexOf(row) + 1).ToString()
    End Function

End Module

''' <summary>
''' Draws the plan boxes of the in-scope rows that have reference geometry; selected rows in orange.
''' </summary>
Friend Class CanvasPalette
    Inherits Control
    Implements IRefreshable

    ''' <summary>
    ''' WithEvents binds OnSelection, so the canvas repaints after every change to the player's
    ''' selection, whichever palette made it.
    ''' </summary>
    Private WithEvents _player As SingleModelPlayer

    Friend Sub New(player As SingleModelPlayer)
        _player = player
        ' Double buffering keeps the full redraw after each selection change from flickering.
        DoubleBuffered = True
        BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Draws the same picture as the on-screen canvas into a new bitmap of the given size on a
    ''' white background. The returned bitmap belongs to the caller. HostWindow uses it for
    ''' clipboard snapshots.
    ''' </summary>
    Friend Shared Function Snapshot(player As SingleModelPlayer, size As Size) As Bitmap
        Dim image As New Bitmap(size.Width, size.Height)
        Using graphics As Graphics = Graphics.FromImage(image)
            graphics.Clear(Color.White)
            Draw(player, graphics, size)
        End Using
        Return image
    End Function

    Private Shared Sub Draw(player As SingleModelPlayer, graphics As Graphics, size As Size)
        ' Only in-scope rows with reference geometry are drawn. With none, the canvas is left
        ' blank.
        Dim rows = InScopeTables(player).SelectMany(Function(t) t.InScopeRows.Cast(Of RowView)()).Where(Function(r) r.HasReferenceGeometry).ToList()
        If rows.Count = 0 Then Return
        ' The union of all boxes is the area to fit. For example, boxes (0,0,10,5) and (20,0,10,5)
        ' give (0,0,30,5).
        Dim bounds As RectangleF = rows.Select(Function(r) r.ModelRow.Geometry.Bounds).Aggregate(AddressOf RectangleF.Union)
        ' Fits that area inside a 10-pixel margin on every side and keeps the aspect ratio by
        ' taking the smaller factor. For a 620x420 size and 30x5 bounds, min(600/30, 400/5) =
        ' min(20, 80) = 20.
        Dim scale As Single = Math.Min((size.Width - 20) / bounds.Width, (size.Height - 20) / bounds.Height)
        ' The translation is set before the scale, so with prepended matrices a point p is scaled
        ' first and then moved: 10 + (p - bounds origin) * scale. This puts the bounds' top-left
        ' corner at (10,10).
        graphics.TranslateTransform(10 - bounds.X * scale, 10 - bounds.Y * scale)
        graphics.ScaleTransform(scale, scale)
        ' A set of model rows makes the colour test for each row a direct lookup. Matching is by
        ' Row, not by RowView.
        Dim selected = New HashSet(Of Row)(player.SelectedRowViews.Cast(Of RowView)().Select(Function(r) r.ModelRow))
        For Each row As RowView In rows
            Dim geometry = row.ModelRow.Geometry
            ' Transparency, capped at 1, raises opacity from 80 to 220. For example, 0 gives 80,
            ' 0.5 gives 80 + 70 = 150, and 1 or more gives 220.
            Dim alpha As Integer = CInt(80 + 140 * Math.Min(1, geometry.Transparency))
            ' A pen width of 1/scale cancels the scale transform, so outlines stay one pixel wide
            ' on screen. The brush and pen are disposed on every pass.
            Using fill As New SolidBrush(Color.FromArgb(alpha, If(selected.Contains(row.ModelRow), Color.Orange, Color.SteelBlue))),
                  border As New Pen(Color.Black, 1 / scale)
                graphics.FillRectangle(fill, geometry.Bounds)
                graphics.DrawRectangle(border, geometry.Bounds.X, geometry.Bounds.Y, geometry.Bounds.Width, geometry.Bounds.Height)
            End Using
        Next
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The drawing is fitted to the current ClientSize on every paint.
        Draw(_player, e.Graphics, ClientSize)
    End Sub

    Private Sub OnSelection(sender As SingleModelPlayer, e As RowViewSelectionChangedEventArgs) Handles _player.RowViewSelectionChanged
        Invalidate()
    End Sub

    ''' <summary>
    ''' Invalidating is enough, because Draw reads the rows from the player each time it paints.
    ''' </summary>
    Public Sub RefreshFromModel() Implements IRefreshable.RefreshFromModel
        Invalidate()
    End Sub

End Class

''' <summary>
''' The in-scope rows; the rows selected here become the player's selection, and the player's
''' selection is shown here.
''' </summary>
Friend Class TreePalette
    Inherits ListBox
    Implements IRefreshable

    Private WithEvents _player As SingleModelPlayer
    ''' <summary>
    ''' Breaks the feedback loop. While OnSelection copies the player's selection into the list,
    ''' each SetSelected raises OnSelectedIndexChanged, which must not send that partial selection
    ''' back to the player.
    ''' </summary>
    Private _showing As Boolean

    Friend Sub New(player As SingleModelPlayer)
        _player = player
        ' Shift and Ctrl can pick several rows, which then become one multi-row selection in the
        ' player.
        SelectionMode = SelectionMode.MultiExtended
        IntegralHeight = False
        RefreshFromModel()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, table by table, then row by row in scope order. Any
    ''' selection shown before is lost along with the cleared items.
    ''' </summary>
    Public Sub RefreshFromModel() Implements IRefreshable.RefreshFromModel
        Items.Clear()
        For Each table As TableView In InScopeTables(_player)
            For Each row As RowView In table.InScopeRows
                Items.Add(New RowItem With {.Row = row})
            Next
        Next
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Sends the whole current selection each time, not just the change. Nothing is sent while
        ' OnSelection is mirroring the player.
        If Not _showing Then _player.SetRowViewSelection(SelectedItems.Cast(Of RowItem)().Select(Function(item) item.Row).ToList())
    End Sub

    Private Sub OnSelection(sender As SingleModelPlayer, e As RowViewSelectionChangedEventArgs) Handles _player.RowViewSelectionChanged
        If _showing Then Return
        _showing = True
        ' Items are matched by model row, so an item is selected whenever its row is in the
        ' player's selection, whichever RowView instance carries it.
        Dim selected = New HashSet(Of Row)(e.Selection.Cast(Of RowView)().Select(Function(r) r.ModelRow))
        For index As Integer = 0 To Items.Count - 1
            SetSelected(index, selected.Contains(DirectCast(Items(index), RowItem).Row.ModelRow))
        Next
        _showing = False
    End Sub

    ''' <summary>
    ''' The ListBox shows the RowName text, while the item still carries the RowView that is sent
    ''' back to the player.
    ''' </summary>
    Private Class RowItem
        Public Row As RowView
        Public Overrides Function ToString() As String
            Return RowName(Row.ModelRow)
        End Function
    End Class

End Class

''' <summary>
''' The in-scope columns; dragging one hands the column on as the player's drag data.
''' </summary>
Friend Class AttributePalette
    Inherits ListBox
    Implements IRefreshable

    ''' <summary>
    ''' Not WithEvents: this palette reacts to no player event, only to RefreshFromModel.
    ''' </summary>
    Private ReadOnly _player As SingleModelPlayer

    Friend Sub New(player As SingleModelPlayer)
        _player = player
        IntegralHeight = False
        RefreshFromModel()
    End Sub

    Public Sub RefreshFromModel() Implements IRefreshable.RefreshFromModel
        Items.Clear()
        For Each table As TableView In InScopeTables(_player)
            For Each column As ColumnView In table.InScopeColumns
                Items.Add(New ColumnItem With {.Column = column.ModelColumn})
            Next
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' IndexFromPoint is negative when the press lands below the last item, and then no drag
        ' starts.
        Dim index As Integer = IndexFromPoint(e.Location)
        If index < 0 Then Return
        ' The pressed column is selected first so it stays highlighted. DoDragDrop does not return
        ' until the drop ends or is cancelled.
        SelectedIndex = index
        ' The data is stored under the wrapper type's full name as its format, so a drop target
        ' must ask for that format to get the column back. Only the Link effect is offered.
        DoDragDrop(New DataObject(GetType(DragDropWrapper).FullName, New DragDropWrapper(DirectCast(Items(index), ColumnItem).Column)), DragDropEffects.Link)
    End Sub

    ''' <summary>
    ''' Holds the model column rather than the ColumnView, because the model column is what the drag
    ''' hands on.
    ''' </summary>
    Private Class ColumnItem
        Public Column As ColumnBase
        Public Overrides Function ToString() As String
            Return Column.Table.Name & ": " & Column.Key & " (" & Column.ColumnType.ToString() & ")"
        End Function
    End Class

End Class
