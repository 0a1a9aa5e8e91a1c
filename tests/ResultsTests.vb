Imports Belritro.Simplebim.Developer.Core.Application
Imports Belritro.Simplebim.Developer.Core.Libraries

Public Class ResultsTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseWindows()
    End Sub

    ''' <summary>Spaces with a decimal, an integer, a measure and a text column, in two tables.</summary>
    Private Shared Function SpaceModel() As Model
        ' Two tables, IfcSpace and Zones, each classified as IfcSpace and each with rows of area
        ' 10 and 30, so a table's Area total is 40 and the total over both is 80. Occupants are 1
        ' and 3, volumes 30 and 90, and names are like IfcSpace10.
        Dim model As New Model("Results model")
        For Each name As String In {"IfcSpace", "Zones"}
            Dim table As Table = model.Tables.Add(name, name)
            ' The import tests rely on this classification; a table without it makes the import
            ' report an error.
            table.Classifications.Add(DC.Classifications.GetClassificationIdentity(IFC4.Classifications.GetInheritanceHierarchyKey("IfcSpace"), model).Key)
            table.Columns.Add("Area", ColumnType.Decimal)
            table.Columns.Add("Occupants", ColumnType.Integer)
            table.Columns.Add("Volume", ColumnType.Measure)
            table.Columns.Add("Name", ColumnType.String)
            For Each area As Double In {10.0, 30.0}
                Dim row As Row = table.Rows.Add()
                row.Cells.Add("Area", area)
                row.Cells.Add("Occupants", CInt(area / 10))
                row.Cells.Add("Volume", New Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues.MeasureValue(area * 3))
                row.Cells.Add("Name", name & area.ToString())
            Next
        Next
        Return model
    End Function

    Private Shared Function Gauge(player As SingleModelPlayer) As ControlGauge
        ' Shows the results palette in a window, takes its gauge layout and returns the first
        ' gauge.
        Dim gauges = ShowPalette(Of ControlGaugeLayout)(New paletteResults(), player)
        Return gauges.TLP_Gauges.Controls.OfType(Of ControlGauge)().First()
    End Function

    Private Shared Sub Drop(gauge As ControlGauge, column As ColumnBase)
        ' The column is packaged as a host drag would be, under the wrapper's full type name as
        ' the data format.
        Dim data As New DataObject(GetType(DragDropWrapper).FullName, New DragDropWrapper(column))
        ' OnDragDrop is protected on Control, so it is invoked by reflection on the radial gauge,
        ' as if the column were dropped with a Link effect.
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(gauge.UltraRadialGauge, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)})
    End Sub

    Private Shared Function Rows(player As SingleModelPlayer, table As String) As List(Of RowView)
        ' Only rows the active view's filter lets through are returned, in row order, so Take(1)
        ' picks the area-10 row.
        Return player.ActiveModelView.ModelView.FilteredInTables(table).FilteredInRows.ToList()
    End Function

    <Fact>
    Public Sub ModelViewButtonOpensTheResultsWorkspace()
        Dim view As New modelviewResults()
        Dim player As SingleModelPlayer = NewPlayer(SpaceModel(), view)
        Dim opened As Guid = Guid.Empty
        AddHandler player.WorkspaceRequested, Sub(sender, workspaceGuid) opened = workspaceGuid

        ' The model view's single ribbon tool requests the results workspace, and that same Guid
        ' is the view's default workspace.
        Assert.True(view.HandleRibbonToolClick(view.GetRibbonGroups().Single().Tools.Single().Key))
        Assert.Equal(New workspaceResults().Guid, opened)
        Assert.Equal(opened, view.DefaultWorkspaceGuid)
    End Sub

    <Fact>
    Public Sub WorkspaceLayoutStopsAtItsBlankPaletteGuid()
        Dim workspace As New workspaceResults()

        ' Reading Layout throws FormatException, yet the ribbon tab still builds, with the single
        ' Export tool.
        Assert.Throws(Of FormatException)(Function() workspace.Layout)
        Assert.Equal("Export", workspace.GetRibbonTab().Groups.Single().Tools.Single().Key)
    End Sub

    <Fact>
    Public Sub ImportReadsTheChosenFileThenReloadsTheView()
        Dim model As Model = SpaceModel()
        Dim player As SingleModelPlayer = NewPlayer(model, New modelviewResults())
        Dim reloads As Integer = 0
        Dim reports As New List(Of String)
        Dim report As HostReports.ReportedEventHandler = Sub(severity, message) reports.Add(message)
        AddHandler player.ActiveModelViewReloaded, Sub(sender, e) reloads += 1
        AddHandler HostReports.Reported, report
        Dim columns As Integer = model.Tables("IfcSpace").Columns.Count

        ' The dialog is answered by a timer that fires inside the modal dialog's loop, so the
        ' answer must be set before the click that opens it. A cancel must leave the view
        ' unreloaded.
        AnswerFileDialog(Nothing)
        Call New workspaceResults().RibbonToolClick("Export")
        Assert.Equal(0, reloads)

        AnswerFileDialog(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "results.ifc"))
        Call New workspaceResults().RibbonToolClick("Export")
        ' The handler is attached on HostReports itself rather than on an instance, so it is
        ' removed before the asserts to keep it from collecting reports from later tests.
        RemoveHandler HostReports.Reported, report

        ' With a file chosen, the view reloads exactly once, nothing is reported, and the IfcSpace
        ' table keeps its column count.
        Assert.Equal(1, reloads)
        Assert.Empty(reports)
        Assert.Equal(columns, model.Tables("IfcSpace").Columns.Count)
    End Sub

    <Fact>
    Public Sub ImportWithoutSpaceClassificationReportsAnError()
        Dim model As New Model("No spaces")
        model.Tables.Add("IfcSpace", "IfcSpace")
        ' The player is not kept: NewPlayer also stores it on the shared frame, and the workspace
        ' below is created without one.
        NewPlayer(model, New modelviewResults())
        Dim reports As New List(Of String)
        ' This handler keeps the severity rather than the message, so the assert compares
        ' severities: one report, of severity Error, because the table has the IfcSpace name but
        ' no classification.
        Dim report As HostReports.ReportedEventHandler = Sub(severity, message) reports.Add(severity)

        AddHandler HostReports.Reported, report
        AnswerFileDialog(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "results.ifc"))
        Call New workspaceResults().RibbonToolClick("Export")
        RemoveHandler HostReports.Reported, report

        Assert.Equal({"Error"}, reports)
    End Sub

    <Fact>
    Public Sub GaugeShowsTheSelectedShareOfADroppedColumn()
        Dim player As SingleModelPlayer = NewPlayer(SpaceModel(), New modelviewResults())
        Dim control As ControlGauge = Gauge(player)

        Drop(control, player.Model.Tables("IfcSpace").Columns("Area"))
        player.SetRowViewSelection(Rows(player, "IfcSpace").Take(1))
        ' The area-10 row of a table totalling 40 gives 10 / 40 = 25 percent.
        Assert.Equal(25, control.UltraRadialGauge.Value)

        ' Dropping the text column Name keeps Area in place, so the area-30 row then gives 30 / 40
        ' = 75.
        Drop(control, player.Model.Tables("IfcSpace").Columns("Name"))
        player.SetRowViewSelection(Rows(player, "IfcSpace").Skip(1))
        Assert.Equal(75, control.UltraRadialGauge.Value)
    End Sub

    <Theory>
    <InlineData("Occupants", 25.0)>
    <InlineData("Volume", 25.0)>
    Public Sub GaugeReadsIntegerAndMeasureColumns(column As String, share As Double)
        Dim player As SingleModelPlayer = NewPlayer(SpaceModel(), New modelviewResults())
        Dim control As ControlGauge = Gauge(player)

        Drop(control, player.Model.Tables("IfcSpace").Columns(column))
        player.SetRowViewSelection(Rows(player, "IfcSpace").Take(1))

        ' Occupants 1 of 1 + 3 and Volume 30 of 30 + 90 both give 25 percent, the same share as
        ' Area.
        Assert.Equal(share, control.UltraRadialGauge.Value)
    End Sub

    <Fact>
    Public Sub GaugeTotalCoversTheDroppedTableOrEveryTableWithTheColumn()
        Dim player As SingleModelPlayer = NewPlayer(SpaceModel(), New modelviewResults())
        Dim control As ControlGauge = Gauge(player)

        Drop(control, player.Model.Tables("IfcSpace").Columns("Area"))
        ' The Zones rows in the selection do not count while IfcSpace is in scope: the gauge still
        ' shows 10 / 40 = 25.
        player.SetRowViewSelection(Rows(player, "IfcSpace").Take(1).Concat(Rows(player, "Zones")))
        Assert.Equal(25, control.UltraRadialGauge.Value)

        Dim view = player.ActiveModelView.ModelView
        ' With IfcSpace out of the view's scope, the total covers the Area column in every table
        ' that has it, 40 + 40 = 80, so one area-10 row gives 10 / 80 = 12.5.
        view.InScopeTables.Remove(view.InScopeTables("IfcSpace"))
        Drop(control, player.Model.Tables("IfcSpace").Columns("Area"))
        player.SetRowViewSelection(Rows(player, "IfcSpace").Take(1))
        Assert.Equal(12.5, control.UltraRadialGauge.Value)
    End Sub

    <Theory>
    <InlineData(GaugeLayoutOption.one, 1, 1)>
    <InlineData(GaugeLayoutOption.two, 2, 1)>
    <InlineData(GaugeLayoutOption.three, 3, 1)>
    <InlineData(GaugeLayoutOption.twoXtwo, 2, 2)>
    <InlineData(GaugeLayoutOption.threeXthree, 3, 3)>
    Public Sub LayoutPlacesItsGaugesOnOnePlayer(option_ As GaugeLayoutOption, columnCount As Integer, rowCount As Integer)
        Dim player As SingleModelPlayer = NewPlayer(SpaceModel(), New modelviewResults())
        Dim layout As New ControlGaugeLayout(player, option_)
        Dim gauges = layout.TLP_Gauges.Controls.OfType(Of ControlGauge)().ToList()

        ' Each option fills columnCount × rowCount distinct cells reaching column and row index
        ' count - 1; for example, twoXtwo gives 4 gauges up to cell (1, 1).
        Assert.Equal(columnCount * rowCount, gauges.Count)
        Assert.Equal(columnCount * rowCount, gauges.Select(Function(g) layout.TLP_Gauges.GetPositionFromControl(g)).Distinct().Count())
        Assert.True(gauges.Max(Function(g) layout.TLP_Gauges.GetPositionFromControl(g).Column) = columnCount - 1)
        Assert.True(gauges.Max(Function(g) layout.TLP_Gauges.GetPositionFromControl(g).Row) = rowCount - 1)

        Drop(gauges.Last(), player.Model.Tables("IfcSpace").Columns("Area"))
        player.SetRowViewSelection(Rows(player, "IfcSpace"))
        ' Selecting every IfcSpace row gives 40 / 40 = 100.
        Assert.Equal(100, gauges.Last().UltraRadialGauge.Value)

        layout.Dispose()
        ' After the layout is disposed, a new selection no longer reaches the gauge: it keeps 100
        ' instead of falling to 25.
        player.SetRowViewSelection(Rows(player, "IfcSpace").Take(1))
        Assert.Equal(100, gauges.Last().UltraRadialGauge.Value)
    End Sub

End Class
