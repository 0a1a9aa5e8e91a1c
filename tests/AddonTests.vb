Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues

Public Class AddonTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards, so every window a
    ''' test leaves open is disposed before the next test runs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseWindows()
    End Sub

    <Fact>
    Public Sub AddonsRegisterAsTheHostDiscoversAndStartsThem()
        ' Finds add-ons as a host would: every exported type of the add-on assembly that
        ' implements IDesktopAddonModule, each created through its parameterless constructor.
        ' Ordering by Name lines up the arrays below, so index 0 is the Results add-on and index 1
        ' the Validation add-on.
        Dim addons = GetType(addonResults).Assembly.GetExportedTypes().
            Where(Function(t) GetType(IDesktopAddonModule).IsAssignableFrom(t)).
            Select(Function(t) DirectCast(Activator.CreateInstance(t), IDesktopAddonModule)).OrderBy(Function(a) a.Name).ToList()

        Assert.Equal({"Results Addon", "Validation Addon"}, addons.Select(Function(a) a.Name))
        ' A Guid shared by both add-ons would collapse Distinct to one and fail here.
        Assert.Equal(2, addons.Select(Function(a) a.Guid).Distinct().Count())
        ' Results has two modules and one configuration entry, and Validation one module and two
        ' entries, following the name order set above.
        Assert.Equal({2, 1}, addons.Select(Function(a) a.Modules.Count))
        Assert.Equal({1, 2}, addons.Select(Function(a) DirectCast(a, IWithModuleConfiguration).Configuration.Count))
        ' Startup and close wrap the checks in host order, so Enabled and the 16 by 16 image are
        ' read on a started add-on.
        For Each addon As IDesktopAddonModule In addons
            addon.ApplicationStartup()
            Assert.True(addon.Enabled)
            Assert.Equal(New Size(16, 16), addon.Image.Size)
            addon.ApplicationClose()
        Next
    End Sub

    ''' <summary>
    ''' Each call builds a fresh model with one row, fills only the chosen column and leaves the
    ''' other empty. Values from separate calls share no cells, so they can only compare equal
    ''' through their column and value, as the equality test expects.
    ''' </summary>
    Private Shared Function Cell(value As Object, Optional column As String = "A") As Value
        Dim table As Table = New Model("Values").Tables.Add("T", "T")
        table.Columns.Add("A", ColumnType.VariationColumn)
        table.Columns.Add("B", ColumnType.VariationColumn)
        Dim row As Row = table.Rows.Add()
        row.Cells.Add(column, value)
        Return New Value(row.Cells(column))
    End Function

    <Fact>
    Public Sub ValueReadsNumbersAndTextOfEachCellKind()
        ' A measure, a Double and an Integer all read as numbers. The text form matches the
        ' number's own ToString, so it follows the current culture's decimal separator.
        Assert.Equal(2.5, Cell(New MeasureValue(2.5)).GetDoubleValue())
        Assert.Equal(1.5, Cell(1.5).GetDoubleValue())
        Assert.Equal(7, Cell(7).GetDoubleValue())
        Assert.Equal(2.5.ToString(), Cell(New MeasureValue(2.5)).GetValueAsString())
        Assert.Equal(1.5.ToString(), Cell(1.5).GetValueAsString())
        Assert.Equal("7", Cell(7).GetValueAsString())
    End Sub

    <Fact>
    Public Sub ValueWithoutCellOrOfAnotherKindReadsAsNothing()
        ' A Value with no cell and one over a text cell read alike, as 0 and "N/A"; only IsEmpty
        ' tells them apart.
        For Each value As Value In {New Value(Nothing), Cell("text")}
            Assert.Equal(0, value.GetDoubleValue())
            Assert.Equal("N/A", value.GetValueAsString())
        Next
        Assert.True(New Value(Nothing).IsEmpty())
        Assert.False(Cell("text").IsEmpty())
    End Sub

    <Fact>
    Public Sub ValuesAreEqualOnlyWithTheSameColumnAndValue()
        Assert.Equal(New Value(Nothing), New Value(Nothing))
        Assert.Equal(Cell(3), Cell(3))
        Assert.NotEqual(Cell(3), Cell(4))
        ' The same number in column B differs, so the column takes part in equality.
        Assert.NotEqual(Cell(3), Cell(3, "B"))
        Assert.NotEqual(Cell(3), New Value(Nothing))
        ' Both orders are checked so that equality with a cell-less Value holds from either side.
        Assert.NotEqual(New Value(Nothing), Cell(3))
        Assert.False(Cell(3).Equals(Nothing))
        ' Comparing with Nothing or with a raw number gives False rather than an exception.
        Assert.False(Cell(3).Equals(3))
    End Sub

    <Fact>
    Public Sub ProgressBarPaintsItsPercentageOverTheBar()
        ' The window sits at the screen origin because the check reads real screen pixels; a
        ' covered or off-screen window would capture other content.
        Dim window As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(300, 160)}
        Dim plain As New ProgressBar With {.Dock = DockStyle.Top, .Height = 60, .Value = 42}
        Dim bar As New BelritroProgressBar With {.Dock = DockStyle.Bottom, .Height = 60}
        window.Controls.AddRange({plain, bar})
        window.Show()
        Application.DoEvents()

        bar.Value = 42

        Assert.Equal(42, bar.Value)
        ' At the same 42 percent, the custom bar must show at least 21 more dark pixels
        ' (brightness under 0.2) than the plain bar, and that surplus is taken as its painted
        ' percentage.
        Assert.True(DarkPixels(Capture(bar)) > DarkPixels(Capture(plain)) + 20)

        ' Other messages are handled once, as by a plain progress bar.
        Dim moves As Integer = 0
        AddHandler bar.MouseMove, Sub() moves += 1
        ' &H200 is WM_MOUSEMOVE; LParam packs x in the low word and y in the high word, so 5 + (5
        ' << 16) is the point (5, 5).
        Dim message As Message = Message.Create(bar.Handle, &H200, IntPtr.Zero, New IntPtr(5 + (5 << 16)))
        ' WndProc is protected, so it is reached by reflection. Exactly one MouseMove shows the
        ' message went through the base handling once, not twice.
        GetType(BelritroProgressBar).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, {message})
        Assert.Equal(1, moves)
    End Sub

    Private Shared Function Capture(control As Control) As Bitmap
        Dim image As New Bitmap(control.Width, control.Height)
        Using graphics As Graphics = Graphics.FromImage(image)
            ' Copies the screen area under the control, which matches the control only while
            ' nothing overlaps it.
            graphics.CopyFromScreen(control.PointToScreen(Point.Empty), Point.Empty, control.Size)
        End Using
        Return image
    End Function

    Private Shared Function DarkPixels(image As Bitmap) As Integer
        Dim count As Integer = 0
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                If image.GetPixel(x, y).GetBrightness() < 0.2 Then count += 1
            Next
        Next
        Return count
    End Function

End Class
