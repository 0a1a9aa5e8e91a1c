Imports Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry
Imports Belritro.Simplebim.Developer.Core.Libraries.DC
Imports Infragistics.Win.UltraWinGrid

' The tests drive Windows Forms controls, which share one display: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Models for the tests, built as the host builds them, and the user's clicks and dialog answers.
''' </summary>
Friend Module TestSupport

    ''' <summary>The key the add-on's hidden look-up gives for a number, as the add-on reads it.</summary>
    Friend Function Key(number As Integer) As String
        Return ResourceStrings.StringLookup.GetString(number)
    End Function

    Friend Function AddTable(model As Model, number As Integer, ParamArray columns() As (Number As Integer, Type As ColumnType)) As Table
        Dim table As Table = model.Tables.Add(Key(number), Key(number))
        For Each column In columns
            table.Columns.Add(Key(column.Number), column.Type)
        Next
        Return table
    End Function

    ''' <summary>A row with the fallback classification, reference geometry and the given cells.</summary>
    Friend Function AddRow(table As Table, ParamArray cells() As (Number As Integer, Value As Object)) As Row
        Dim row As Row = table.Rows.Add()
        row.Classifications.Add(Classifications.GetClassificationIdentity(Key(13792), table.Model).Key)
        row.Geometry = New RowGeometry(New RectangleF(table.Rows.Count, 0, 1, 1), 1)
        For Each cell In cells
            row.Cells.Add(Key(cell.Number), cell.Value)
        Next
        Return row
    End Function

    ''' <summary>
    ''' A model that passes every automatic check: two flagged spaces with names and geometry, walls
    ''' of two constructions inside and outside, windows and slabs of two types, one door.
    ''' </summary>
    Friend Function PassingModel() As Model
        Dim model As New Model("Test model")
        Dim spaces As Table = AddTable(model, 13894, (14054, ColumnType.Boolean), (14210, ColumnType.String), (14260, ColumnType.Boolean))
        AddRow(spaces, (14054, True), (14210, "Office"), (14260, False))
        AddRow(spaces, (14054, True), (14210, "Meeting"), (14260, False))
        Dim walls As Table = AddTable(model, 13866, (14348, ColumnType.String), (14428, ColumnType.Boolean), (14466, ColumnType.Reference))
        AddRow(walls, (14348, "Brick"), (14428, True))
        AddRow(walls, (14348, "Gypsum"), (14428, False))
        AddTable(model, 14012, (14428, ColumnType.Boolean))
        AddTable(model, 14954, (14984, ColumnType.Boolean))
        Dim windows As Table = AddTable(model, 13924, (15082, ColumnType.Boolean), (15126, ColumnType.Boolean), (14348, ColumnType.String), (15176, ColumnType.Reference))
        AddRow(windows, (15082, False), (15126, True), (14348, "Double"))
        AddRow(windows, (15082, False), (15126, True), (14348, "Triple"))
        AddRow(AddTable(model, 13956, (15082, ColumnType.Boolean), (15176, ColumnType.Reference)), (15082, False))
        Dim slabs As Table = AddTable(model, 13984, (15428, ColumnType.String))
        AddRow(slabs, (15428, Key(15494)))
        AddRow(slabs, (15428, "Roof"))
        AddTable(model, 15332, (15880, ColumnType.Boolean))
        Return model
    End Function

    ''' <summary>A player on the model with the validation model view active.</summary>
    Friend Function NewPlayer(model As Model, Optional view As IModelViewModule = Nothing) As SingleModelPlayer
        Dim player As New SingleModelPlayer(model)
        player.ActivateModelView(If(view, New modelviewValidation()))
        Belritro.Simplebim.Editor.Desktop.Common.Broker.Frame.ModelPlayer = player
        Return player
    End Function

    ''' <summary>The palette control as its palette module creates it, shown in a window.</summary>
    Friend Function ShowPalette(Of T As Control)(paletteModule As IPaletteModule, player As SingleModelPlayer) As T
        Dim window As New Form With {.Size = New Size(900, 1400), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        Dim palette As Control = paletteModule.CreatePalette(player)
        palette.Dock = DockStyle.Fill
        window.Controls.Add(palette)
        window.Show()
        Application.DoEvents()
        Return DirectCast(palette, T)
    End Function

    Friend Function Validate(model As Model, Optional ByRef player As SingleModelPlayer = Nothing) As ControlSimplebimForIDAICEQuickView
        player = NewPlayer(model)
        Dim palette = ShowPalette(Of ControlSimplebimForIDAICEQuickView)(New paletteValidation(), player)
        palette.UpdateButton.PerformClick()
        Application.DoEvents()
        Return palette
    End Function

    ''' <summary>The result texts of the grid's rows, in order.</summary>
    Friend Function ResultTexts(palette As ControlSimplebimForIDAICEQuickView) As List(Of String)
        Return Enumerable.Range(0, palette.dsResults.Rows.Count).Select(Function(i) CStr(palette.dsResults.Rows(i)(Key(13180)))).ToList()
    End Function

    ''' <summary>Sends the grid a mouse event in the cell of the row whose result or requirement is text.</summary>
    Friend Sub MouseOnCell(palette As ControlSimplebimForIDAICEQuickView, text As String, columnKey As String, handler As String)
        Dim grid As UltraGrid = palette.ugResults
        For y As Integer = 0 To grid.ClientSize.Height Step 3
            For x As Integer = 0 To grid.ClientSize.Width Step 8
                Dim element = grid.DisplayLayout.UIElement.ElementFromPoint(New Point(x, y))
                Dim row = TryCast(element?.GetContext(GetType(UltraGridRow)), UltraGridRow)
                Dim column = TryCast(element?.GetContext(GetType(UltraGridColumn)), UltraGridColumn)
                If row IsNot Nothing AndAlso column IsNot Nothing AndAlso column.Key = columnKey AndAlso
                   (CStr(row.Cells(Key(13180)).Value) = text OrElse CStr(row.Cells(Key(13162)).Value) = text) Then
                    GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                        Invoke(grid, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                    Application.DoEvents()
                    Return
                End If
            Next
        Next
        Throw New InvalidOperationException("No cell for " & text)
    End Sub

    ''' <summary>Answers the next file dialog as a user does: types the file name and confirms, or cancels.</summary>
    Friend Sub AnswerFileDialog(fileName As String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                If dialog Is Nothing Then Return
                timer.Dispose()
                Dim controls = dialog.Controls.Cast(Of Control)()
                If fileName Is Nothing Then
                    controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick()
                Else
                    controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                    controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                End If
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Does the host's part of a snapshot request: a bitmap on the clipboard, as Mono keeps it.</summary>
    Friend Sub AnswerSnapshots(player As SingleModelPlayer)
        AddHandler player.MessageSent,
            Sub(sender, message)
                Dim data As New DataObject
                data.SetData(GetType(Bitmap), New Bitmap(400, 300))
                Clipboard.SetDataObject(data)
            End Sub
    End Sub

    Friend Sub CloseWindows()
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Dispose()
        Next
    End Sub

End Module
