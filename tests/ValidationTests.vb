Imports Belritro.Simplebim.Developer.Desktop.Workspace
Imports R = Belritro.Simplebim.Editor.Addons.IDAICE.My.Resources.Resources

Public Class ValidationTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseWindows()
    End Sub

    <Fact>
    Public Sub ModelViewButtonOpensTheValidationWorkspace()
        Dim view As New modelviewValidation()
        Dim player As SingleModelPlayer = NewPlayer(PassingModel(), view)
        Dim opened As Guid = Guid.Empty
        AddHandler player.WorkspaceRequested, Sub(sender, workspaceGuid) opened = workspaceGuid
        Dim button = view.GetRibbonGroups().Single().Tools.Single()

        ' The model view's single ribbon tool opens the validation workspace, and any other key
        ' returns False as not handled.
        Assert.True(view.HandleRibbonToolClick(button.Key))
        Assert.Equal(New workspaceValidation().Guid, opened)
        Assert.False(view.HandleRibbonToolClick("other"))
    End Sub

    <Fact>
    Public Sub WorkspaceLaysOutCanvasAndPalettes()
        Dim workspace As New workspaceValidation()
        ' The cast fails for any other layout type, and the panel casts fix the left area's order:
        ' the validation palette first, then a group of palettes.
        Dim layout = DirectCast(workspace.Layout, ComplexWorkspaceLayout)
        Dim first = DirectCast(layout.AreaLeft.Panels(0), WorkspacePalettePanel)
        Dim group = DirectCast(layout.AreaLeft.Panels(1), WorkspaceLayoutGroup)

        Assert.Single(layout.CanvasPanels)
        Assert.Equal(6, layout.CanvasPanels(0).CanvasConfiguration.Count)
        Assert.Equal(50, layout.AreaLeft.InitialExtents.RelativeExtent)
        Assert.Equal(New paletteValidation().Guid, first.PaletteGuid)
        Assert.Equal(30, group.InitialExtents.RelativeExtent)
        Assert.Equal({1, 1, 2}, group.Panels.Cast(Of WorkspacePalettePanel)().Select(Function(p) p.PaletteConfiguration.Count))
        ' Layout is built once; two reads give the same object.
        Assert.Same(layout, workspace.Layout)
    End Sub

    <Fact>
    Public Sub UpdateListsSectionsAndPassingResults()
        ' The passing model meets every automatic check, so the title is OK and the grid starts
        ' with the spaces section.
        Dim palette = Validate(PassingModel())
        Dim texts = ResultTexts(palette)

        Assert.Equal(R.MAIN_TITLE_OK, palette._mainTitle.Text)
        Assert.NotNull(palette._statusIcon.Image)
        Assert.Equal(R.OBJECT_TYPE_SPACES, CStr(palette.dsResults.Rows(0)(Key(13162))))
        ' Some OK texts are matched by prefix and cut at the first '#', because those results
        ' carry extra text after that separator. Assert.Equal compares sequences, so this also
        ' fixes the order in which the results appear in the grid.
        Assert.Equal({R.RESULT_AUTO_SPACESFOUND_OK, R.RESULT_AUTO_SPACEGEOMETRY_OK, R.RESULT_AUTO_SPACESNAMES_OK, R.RESULT_AUTO_WALLSCONSTYPE_OK,
                      R.RESULT_AUTO_WALLEXTERNAL_OK, R.RESULT_AUTO_WALLCOMPOSITE_OK, R.RESULT_AUTO_WINDOWSTANDALONE_OK, R.RESULT_AUTO_SLABTYPE_OK},
                     texts.Where(Function(t) t.StartsWith(R.RESULT_AUTO_SPACESNAMES_OK) OrElse {R.RESULT_AUTO_SPACESFOUND_OK, R.RESULT_AUTO_SPACEGEOMETRY_OK,
                      R.RESULT_AUTO_WALLEXTERNAL_OK, R.RESULT_AUTO_WALLCOMPOSITE_OK, R.RESULT_AUTO_WINDOWSTANDALONE_OK, R.RESULT_AUTO_SLABTYPE_OK}.Contains(t) OrElse
                      t.StartsWith(R.RESULT_AUTO_WALLSCONSTYPE_OK)).Select(Function(t) t.Split("#"c)(0)))
        ' The manual check on object misuse is the last row; no row may mention ERROR or the
        ' walls-not-found error.
        Assert.Equal(R.RESULT_MANUAL_OBJECTMISSUSE, texts.Last())
        Assert.DoesNotContain(texts, Function(t) t.Contains("ERROR") OrElse t = R.RESULT_AUTO_WALLSFOUND_ERROR)
    End Sub

    <Fact>
    Public Sub UpdateWarnsOfASpaceWithoutName()
        Dim model As Model = PassingModel()
        ' A third flagged space with no name cell turns the title to warning and adds the
        ' missing-name result, matched by prefix because it carries more text.
        AddRow(model.Tables(Key(13894)), (14054, True))
        Dim palette = Validate(model)

        Assert.Equal(R.MAIN_TITLE_WARNING, palette._mainTitle.Text)
        Assert.Contains(ResultTexts(palette), Function(t) t.StartsWith(R.RESULT_AUTO_SPACESNAMES_ERROR2))
    End Sub

    <Fact>
    Public Sub StopOutlastsLaterWarnings()
        Dim model As Model = PassingModel()
        ' The walls table is replaced by one with only the construction column, which gives the
        ' walls-not-found error and no composite wall OK row. The added window row has its second
        ' flag False, unlike the passing windows, and brings a window placement error, yet the
        ' title stays at stop.
        model.Tables.Remove(model.Tables(Key(13866)))
        AddTable(model, 13866, (14348, ColumnType.String))
        AddRow(model.Tables(Key(13924)), (15082, False), (15126, False), (14348, "Double"))
        Dim palette = Validate(model)
        Dim texts = ResultTexts(palette)

        Assert.Equal(R.MAIN_TITLE_STOP, palette._mainTitle.Text)
        Assert.Contains(R.RESULT_AUTO_WALLSFOUND_ERROR, texts)
        Assert.DoesNotContain(R.RESULT_AUTO_WALLCOMPOSITE_OK, texts)
        Assert.Contains(R.RESULT_AUTO_WINDOWPLACEMENT_ERROR, texts)
    End Sub

    <Fact>
    Public Sub CompositeWallStops()
        Dim model As Model = PassingModel()
        ' Builds the chain a wall's reference cell follows to its layers: wall, material row, item
        ' row, layer row, then a row of the Insulation table. The table and column keys come from
        ' the look-up, so the add-on finds them.
        Dim layers As Table = model.Tables.Add("Layers", Key(14794))
        layers.Columns.Add(Key(14838), ColumnType.Reference)
        Dim layer As Row = layers.Rows.Add()
        layer.Cells.Add(Key(14838), model.Tables.Add("Insulation", Key(14906)).Rows.Add())
        Dim items As Table = model.Tables.Add("Items", "Items")
        items.Columns.Add(Key(14624), ColumnType.String)
        items.Columns.Add(Key(14734), ColumnType.Reference)
        Dim item As Row = items.Rows.Add()
        item.Cells.Add(Key(14624), Key(14722))
        item.Cells.Add(Key(14734), {layer})
        Dim materials As Table = model.Tables.Add("Materials", "Materials")
        materials.Columns.Add(Key(14530), ColumnType.Reference)
        Dim material As Row = materials.Rows.Add()
        material.Cells.Add(Key(14530), {item})
        model.Tables(Key(13866)).Rows(0).Cells.Add(Key(14466), material)
        Dim palette = Validate(model)

        ' The wall with that layered material stops the validation with the composite wall error.
        Assert.Equal(R.MAIN_TITLE_STOP, palette._mainTitle.Text)
        Assert.Contains(R.RESULT_AUTO_WALLCOMPOSITE_ERROR, ResultTexts(palette))
    End Sub

    <Fact>
    Public Sub ClickOnResultRowSelectsItsRowsAndSectionRowClears()
        ' Validate returns the player through its ByRef argument, so the selection can be read
        ' after the clicks.
        Dim player As SingleModelPlayer = Nothing
        Dim palette = Validate(PassingModel(), player)

        ' Clicking the result cell of the walls-found row selects both wall rows, all of them from
        ' the walls table.
        MouseOnCell(palette, R.RESULT_AUTO_WALLSFOUND_OK, Key(13180), "OnMouseClick")
        Assert.Equal(2, player.SelectedRowViews.Count)
        Assert.All(player.SelectedRowViews.Cast(Of RowView)(), Sub(r) Assert.Equal(Key(13866), r.ModelRow.Table.Key))

        ' A click on the object-type cell of the walls section row clears the selection.
        MouseOnCell(palette, R.OBJECT_TYPE_WALLS, Key(13162), "OnMouseClick")
        Assert.Empty(player.SelectedRowViews)
    End Sub

    <Fact>
    Public Sub CameraStoresSnapshotThatHoverShows()
        Dim player As SingleModelPlayer = Nothing
        Dim palette = Validate(PassingModel(), player)
        ' Snapshot requests are answered with a 400 by 300 bitmap on the clipboard, so the camera
        ' click has an image to store.
        AnswerSnapshots(player)

        ' A click in the bitmap column of the doors row takes the snapshot. Moving over the same
        ' cell then shows it in the tool tip window. That window stacks the image above the text,
        ' so a height of at least 200 shows the stored image reached the tip.
        MouseOnCell(palette, R.RESULT_AUTO_DOORSFOUND_OK, MyResultsConstants.RESULTS_BITMAP_COL_NAME, "OnMouseClick")
        MouseOnCell(palette, R.RESULT_AUTO_DOORSFOUND_OK, MyResultsConstants.RESULTS_BITMAP_COL_NAME, "OnMouseMove")

        Dim tip As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "ToolTipWindow")
        Assert.True(tip.Visible)
        Assert.True(tip.Height >= 200)
        ' Moving to the result cell of the same row hides the tip, and hiding disposes the window,
        ' so it leaves OpenForms.
        MouseOnCell(palette, R.RESULT_AUTO_DOORSFOUND_OK, Key(13180), "OnMouseMove")
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.GetType().Name = "ToolTipWindow")
    End Sub

    <Fact>
    Public Sub WritePdfSavesTheReport()
        Dim player As SingleModelPlayer = Nothing
        Dim palette = Validate(PassingModel(), player)
        AnswerSnapshots(player)
        ' A fresh Guid name keeps runs from writing over each other's report.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")

        ' The dialog answer is set before the click because the dialog is modal.
        AnswerFileDialog(file)
        palette.ugbuttonWritePDF.PerformClick()

        ' Read as ASCII, the file must start with the PDF header and hold at least eight page
        ' objects. The \b keeps /Type /Pages, the page tree, from being counted.
        Dim content As String = IO.File.ReadAllText(file, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", content)
        Assert.True(Text.RegularExpressions.Regex.Matches(content, "/Type\s*/Page\b").Count >= 8)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub ClosingTheModelStopsLaterUpdates()
        Dim player As SingleModelPlayer = NewPlayer(PassingModel())
        Dim paletteModule As New paletteValidation()
        Dim palette = ShowPalette(Of ControlSimplebimForIDAICEQuickView)(paletteModule, player)

        ' Once the palette module has closed the palette, Update leaves the results empty.
        paletteModule.ClosePalette(palette)
        palette.UpdateButton.PerformClick()

        Assert.Equal(0, palette.dsResults.Rows.Count)
    End Sub

    <Theory>
    <InlineData(True, 2)>
    <InlineData(False, 3)>
    Public Sub ClassifiedRowsFallBackWhenNoneCarryThePrimaryClassification(flagged As Boolean, listed As Integer)
        ' A third space named Shaft, flagged False, is added, and the first two get the theory's
        ' flag. If both are True, the spaces-found row selects those 2. If none is flagged, it
        ' falls back to every classified space, 3.
        Dim model As Model = PassingModel()
        AddRow(model.Tables(Key(13894)), (14054, False), (14210, "Shaft"))
        For Each row As Row In model.Tables(Key(13894)).Rows.Take(2)
            row.Cells.Add(Key(14054), flagged)
        Next
        Dim player As SingleModelPlayer = Nothing
        Dim palette = Validate(model, player)

        MouseOnCell(palette, R.RESULT_AUTO_SPACESFOUND_OK, Key(13180), "OnMouseClick")
        Assert.Equal(listed, player.SelectedRowViews.Count)
    End Sub

    <Theory>
    <InlineData("Office|Meeting", "RESULT_AUTO_SPACESNAMES_OK", 2)>
    <InlineData("Office|Office", "RESULT_AUTO_SPACESNAMES_ERROR3", 2)>
    <InlineData("Office|", "RESULT_AUTO_SPACESNAMES_ERROR2", 1)>
    <InlineData("|", "RESULT_AUTO_SPACESNAMES_ERROR", 2)>
    Public Sub SpaceNamesAreCollected(names As String, expected As String, listed As Integer)
        Dim model As Model = PassingModel()
        Dim spaces As Table = model.Tables(Key(13894))
        For index As Integer = 0 To 1
            Dim name As String = names.Split("|"c)(index)
            ' An empty part removes the name cell. Distinct names pass, a repeated name gives
            ' ERROR3, one missing name ERROR2 and two missing names ERROR. The click selects the
            ' rows that result concerns: for "Office|", only the unnamed space.
            If name = String.Empty Then spaces.Rows(index).Cells.Remove(spaces.Rows(index).Cells(Key(14210))) Else spaces.Rows(index).Cells.Add(Key(14210), name)
        Next
        Dim player As SingleModelPlayer = Nothing
        Dim palette = Validate(model, player)
        ' Single fails if no row, or more than one, starts with the expected text.
        Dim text As String = ResultTexts(palette).Single(Function(t) t.StartsWith(R.ResourceManager.GetString(expected)))

        MouseOnCell(palette, text, Key(13180), "OnMouseClick")
        Assert.Equal(listed, player.SelectedRowViews.Count)
        ' The title is OK exactly when the names pass; each of the three errors moves it off OK.
        Assert.Equal(expected = "RESULT_AUTO_SPACESNAMES_OK", palette._mainTitle.Text = R.MAIN_TITLE_OK)
    End Sub

    <Theory>
    <InlineData("", "", "RESULT_AUTO_SLABTYPE_ERROR")>
    <InlineData("Floor", "Roof", "RESULT_AUTO_SLABTYPE_ERROR")>
    <InlineData("#15494", "", "RESULT_AUTO_SLABTYPE_ERROR2")>
    <InlineData("#15494", "#15494", "RESULT_AUTO_SLABTYPE_ERROR3")>
    <InlineData("#15494", "Roof", "RESULT_AUTO_SLABTYPE_OK")>
    Public Sub SlabTypesAreGrouped(first As String, second As String, expected As String)
        Dim model As Model = PassingModel()
        Dim slabs As Table = model.Tables(Key(13984))
        For Each pair In {(slabs.Rows(0), first), (slabs.Rows(1), second)}
            ' An empty part removes the type cell, and #15494 becomes the look-up key the passing
            ' model gives its first slab. No slab with that key gives ERROR. One with it and one
            ' without a type gives ERROR2, both with it ERROR3, and it paired with Roof OK.
            If pair.Item2 = String.Empty Then pair.Item1.Cells.Remove(pair.Item1.Cells(Key(15428))) Else pair.Item1.Cells.Add(Key(15428), pair.Item2.Replace("#15494", Key(15494)))
        Next
        Assert.Contains(R.ResourceManager.GetString(expected), ResultTexts(Validate(model)))
    End Sub

    <Theory>
    <InlineData(True, False, "RESULT_AUTO_WALLEXTERNAL_OK")>
    <InlineData(True, True, "RESULT_AUTO_WALLEXTERNAL_ERROR3")>
    <InlineData(False, False, "RESULT_AUTO_WALLEXTERNAL_ERROR2")>
    <InlineData(Nothing, Nothing, "RESULT_AUTO_WALLEXTERNAL_ERROR")>
    Public Sub WallsArePartitionedByTheExternalFlag(first As Boolean?, second As Boolean?, expected As String)
        Dim model As Model = PassingModel()
        Dim walls As Table = model.Tables(Key(13866))
        For Each pair In {(walls.Rows(0), first), (walls.Rows(1), second)}
            ' A Nothing flag removes the cell. One external and one internal wall pass, two
            ' external walls give ERROR3, two internal walls ERROR2 and no flags ERROR.
            If pair.Item2.HasValue Then pair.Item1.Cells.Add(Key(14428), pair.Item2.Value) Else pair.Item1.Cells.Remove(pair.Item1.Cells(Key(14428)))
        Next
        Assert.Contains(R.ResourceManager.GetString(expected), ResultTexts(Validate(model)))
    End Sub

    <Fact>
    Public Sub SectionRowsAreStyledAndHideTheirImageCells()
        Dim palette = Validate(PassingModel())
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In palette.ugResults.Rows
            ' A row counts as a section row when its result text is empty. Such rows hide their
            ' line and bitmap cells and are bold on light gray; result rows are none of these.
            Dim section As Boolean = CStr(row.Cells(Key(13180)).Value) = String.Empty
            Assert.Equal(section, row.Cells(MyResultsConstants.RESULTS_LINES_COL_NAME).Hidden)
            Assert.Equal(section, row.Cells(MyResultsConstants.RESULTS_BITMAP_COL_NAME).Hidden)
            Assert.Equal(section, row.Appearance.BackColor = Color.LightGray)
            Assert.Equal(section, row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True)
        Next
    End Sub

End Class
