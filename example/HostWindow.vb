' The example host: one window that does the host program's part for the add-on. It loads
' model.xml into the host SDK's stand-in, creates the add-on's module classes by reflection and
' shows their ribbon buttons, workspaces and palettes.
Imports Belritro.Simplebim.Developer.Desktop.Ribbon
Imports Belritro.Simplebim.Developer.Desktop.Workspace
Imports Belritro.Simplebim.Editor.Desktop.Modules.Basic

Public Class HostWindow
    Inherits Form

    ''' <summary>
    ''' Fixed identities for the host's tree and attribute palettes. A workspace layout or the
    ''' Palettes menu that names one of them gets TreePalette or AttributePalette from
    ''' CreatePalette.
    ''' </summary>
    Private Shared ReadOnly TreePaletteGuid As New Guid("8967e219-c7c6-40af-8462-02d1b1a8e78f")
    Private Shared ReadOnly AttributePaletteGuid As New Guid("9310c940-ad04-4c4d-8d51-e702b20c1591")

    ''' <summary>
    ''' WithEvents binds the handlers below for workspace requests, messages, selection changes and
    ''' reloads to this player.
    ''' </summary>
    Private WithEvents _player As SingleModelPlayer
    ''' <summary>
    ''' Holds one instance of each add-on type created by the constructor, and that instance serves
    ''' every interface it implements. Lookups by Guid take the first match in this list.
    ''' </summary>
    Private ReadOnly _modules As New List(Of Object)
    ''' <summary>
    ''' Maps each add-on palette control in use to the module that created it. The module's
    ''' ClosePalette then gets the same control back when its workspace is replaced, its window
    ''' closes or the model closes. Host palettes are never entered here.
    ''' </summary>
    Private ReadOnly _palettes As New Dictionary(Of Control, IPaletteModule)
    Private ReadOnly _menu As New MenuStrip
    Private ReadOnly _ribbon As New ToolStrip With {.ImageScalingSize = New Size(32, 32)}
    Private ReadOnly _status As New ToolStripStatusLabel
    Private ReadOnly _workspace As New Panel With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' The workspace module shown now. It is Nothing after a request for an unknown workspace.
    ''' ShowRibbon reads it to add the workspace's tab.
    ''' </summary>
    Private _workspaceModule As IWorkspaceModule

    <STAThread>
    Public Shared Sub Main(args As String())
        ' The model path comes from the first argument when one is given, otherwise from model.xml
        ' beside the executable. The add-on is always loaded from the executable's folder.
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Application.Run(New HostWindow(If(args.Length > 0, args(0), IO.Path.Combine(folder, "model.xml")),
                                       IO.Path.Combine(folder, "BelritroSimplebimEditorAddonsIDA.dll")))
    End Sub

    Public Sub New(modelPath As String, addonPath As String)
        Text = "Example host"
        Size = New Size(1600, 1000)
        ' The loaded assembly serves twice: ModelFile uses its string look-up, and the loop below
        ' creates its types.
        Dim addon As Reflection.Assembly = Reflection.Assembly.LoadFrom(addonPath)
        _player = New SingleModelPlayer(ModelFile.Load(modelPath, addon))
        ' The player is published through the broker frame before any add-on module is created or
        ' started.
        Belritro.Simplebim.Editor.Desktop.Common.Broker.Frame.ModelPlayer = _player
        ' Reports raised through the host reports event go to the status line and standard error
        ' by way of Report.
        AddHandler Belritro.Simplebim.Developer.Core.Application.HostReports.Reported, AddressOf Report
        For Each type As Type In addon.GetExportedTypes()
            ' Creates every public, non-abstract class with a parameterless constructor that
            ' implements at least one interface from a developer namespace. Types are created in
            ' the order GetExportedTypes returns them.
            If type.IsClass AndAlso Not type.IsAbstract AndAlso type.GetConstructor(Type.EmptyTypes) IsNot Nothing AndAlso
               type.GetInterfaces().Any(Function(i) i.Namespace.StartsWith("Belritro.Simplebim.Developer")) Then
                _modules.Add(Activator.CreateInstance(type))
            End If
        Next

        Dim addons As New ToolStripMenuItem("Add-ons")
        ' ApplicationStartup runs once for each add-on module, in list order, while the Add-ons
        ' menu is built.
        For Each addonModule As IDesktopAddonModule In _modules.OfType(Of IDesktopAddonModule)()
            addonModule.ApplicationStartup()
            ' The tooltip lists the modules the add-on needs, then one "key: value" line per
            ' configuration setting. A module without IWithModuleConfiguration falls back to a new
            ' ModuleConfiguration.
            addons.DropDownItems.Add(New ToolStripMenuItem(addonModule.Name & " - " & addonModule.Description, addonModule.Image) With {
                .ToolTipText = "Needs " & String.Join(", ", addonModule.Modules) & vbLf & String.Join(vbLf,
                    If(TryCast(addonModule, IWithModuleConfiguration)?.Configuration, New ModuleConfiguration).Select(Function(setting) setting.Key & ": " & setting.Value))})
        Next
        Dim views As New ToolStripMenuItem("Model views")
        For Each view As IModelViewModule In _modules.OfType(Of IModelViewModule)()
            ' Each view entry activates that view and then opens its default workspace.
            views.DropDownItems.Add(view.Name, view.Image, Sub() ActivateView(view))
        Next
        Dim palettes As New ToolStripMenuItem("Palettes")
        For Each paletteModule As IPaletteModule In _modules.OfType(Of IPaletteModule)()
            ' Clicking the entry opens the palette in a window of its own. A configurable module
            ' also gets one sub-item per setting.
            Dim item As New ToolStripMenuItem(paletteModule.Name, paletteModule.Image, Sub() OpenPaletteWindow(paletteModule.Name, paletteModule.Guid))
            Dim configured = TryCast(paletteModule, IWithModuleConfiguration)
            If configured IsNot Nothing Then
                For Each setting In configured.Configuration
                    ' Each sub-item asks for a new value for its setting, then opens the palette
                    ' in a new window.
                    item.DropDownItems.Add("Open with " & setting.Key & "...", Nothing, Sub() ChangeSetting(configured.Configuration, setting.Key, paletteModule))
                Next
            End If
            palettes.DropDownItems.Add(item)
        Next
        palettes.DropDownItems.Add(New ToolStripSeparator)
        ' The host's own palettes follow a separator: the 3D view under the editor's 3D palette
        ' identity, then the tree and attribute palettes under the identities above.
        For Each hostPalette In {("3D view", New Guid(Belritro.Simplebim.Editor.Desktop.Common.Constants.Palette3D)), ("Tree", TreePaletteGuid), ("Attributes", AttributePaletteGuid)}
            palettes.DropDownItems.Add(hostPalette.Item1, Nothing, Sub() OpenPaletteWindow(hostPalette.Item1, hostPalette.Item2))
        Next
        Dim file As New ToolStripMenuItem("File")
        file.DropDownItems.Add("Close model", Nothing, Sub() CloseModel())
        file.DropDownItems.Add("Exit", Nothing, Sub() Close())
        _menu.Items.AddRange({file, views, palettes, addons})

        ' The fill panel is added first, so WinForms docks it last, into the space left by the
        ' menu at the top, the ribbon below the menu and the status strip at the bottom.
        Controls.Add(_workspace)
        Controls.Add(_ribbon)
        Controls.Add(_menu)
        Dim statusLine As New StatusStrip
        statusLine.Items.Add(_status)
        Controls.Add(statusLine)
        MainMenuStrip = _menu
        ' Starts with the first model view found, if any. Without one, the workspace stays empty
        ' until a view is picked from the menu.
        Dim first As IModelViewModule = _modules.OfType(Of IModelViewModule)().FirstOrDefault()
        If first IsNot Nothing Then ActivateView(first)
    End Sub

    Private Sub ActivateView(view As IModelViewModule)
        ' The view is activated before its workspace is opened, so anything that reads the active
        ' view while the workspace is built, such as ShowRibbon, sees the new one.
        _player.ActivateModelView(view)
        _player.OpenWorkspace(view.DefaultWorkspaceGuid)
    End Sub

    Private Sub OnWorkspaceRequested(sender As SingleModelPlayer, workspaceGuid As Guid) Handles _player.WorkspaceRequested
        ' Only add-on palettes inside the workspace panel are closed and unregistered; those in
        ' separate windows stay registered. ToList copies the entries, so removing them inside the
        ' loop is allowed.
        For Each palette In _palettes.ToList()
            If _workspace.Contains(palette.Key) Then palette.Value.ClosePalette(palette.Key) : _palettes.Remove(palette.Key)
        Next
        _workspace.Controls.Clear()
        ' Takes the first workspace module with the requested Guid. If none matches, a report is
        ' shown and the panel stays empty, but the ribbon is still rebuilt below.
        _workspaceModule = _modules.OfType(Of IWorkspaceModule)().FirstOrDefault(Function(m) m.Guid = workspaceGuid)
        If _workspaceModule Is Nothing Then
            Report("Information", "No workspace " & workspaceGuid.ToString())
        Else
            Try
                ' The layout must be a ComplexWorkspaceLayout with a left area and at least one
                ' canvas panel. Otherwise the cast or the index throws, and the catch shows the
                ' message in place of the workspace.
                Dim layout = DirectCast(_workspaceModule.Layout, ComplexWorkspaceLayout)
                Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
                _workspace.Controls.Add(split)
                ' The split is docked before its distance is set, so its width is that of the
                ' filled panel. RelativeExtent is read as a percentage: an extent of 30 on a
                ' 1000-pixel split gives 300.
                split.SplitterDistance = CInt(split.Width * layout.AreaLeft.InitialExtents.RelativeExtent / 100)
                split.Panel1.Controls.Add(Arrange(layout.AreaLeft.Panels.Cast(Of Object)(), True))
                ' The right side holds only the first canvas panel of the layout.
                split.Panel2.Controls.Add(CreatePalette(layout.CanvasPanels(0).CanvasGuid))
            Catch ex As Exception
                ' Clears any half-built layout so the error label stands alone.
                _workspace.Controls.Clear()
                _workspace.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                                                        .Text = _workspaceModule.Name & ": its layout failed: " & ex.Message})
                Report("Error", _workspaceModule.Name & ": " & ex.Message)
            End Try
        End If
        ShowRibbon()
    End Sub

    ''' <summary>
    ''' Stacks the panels of an area (or a group, across) by their relative extents.
    ''' </summary>
    Private Function Arrange(panels As IEnumerable(Of Object), vertical As Boolean) As Control
        ' Starts as a 1x1 table so an empty area still gives a valid control. The counts are
        ' corrected after the loop.
        Dim table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .RowCount = 1, .ColumnCount = 1}
        For Each panel As Object In panels
            ' A group recurses with the direction flipped, so a vertical area holds groups laid
            ' out across, and those hold groups stacked down. Any other panel is cast as a palette
            ' panel.
            Dim content As Control = If(TypeOf panel Is WorkspaceLayoutGroup,
                Arrange(DirectCast(panel, WorkspaceLayoutGroup).Panels.Cast(Of Object)(), Not vertical),
                CreatePalette(DirectCast(panel, WorkspacePalettePanel).PaletteGuid))
            ' Read late-bound, since panel is typed Object. Groups and palette panels must both
            ' expose InitialExtents.
            Dim extent As Single = CSng(panel.InitialExtents.RelativeExtent)
            If vertical Then
                ' Extents become percent styles. Two panels of 60 and 40 stacked vertically get
                ' 60% and 40% of the height. Each content goes into the row or column its style
                ' just created.
                table.RowStyles.Add(New RowStyle(SizeType.Percent, extent))
                table.Controls.Add(content, 0, table.RowStyles.Count - 1)
            Else
                table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, extent))
                table.Controls.Add(content, table.ColumnStyles.Count - 1, 0)
            End If
        Next
        ' Sets the counts to the number of styles added, but never below 1.
        table.RowCount = Math.Max(1, table.RowStyles.Count)
        table.ColumnCount = Math.Max(1, table.ColumnStyles.Count)
        Return table
    End Function

    Private Function CreatePalette(paletteGuid As Guid) As Control
        ' Add-on modules are checked before the host identities, so a module with a matching Guid
        ' takes that palette over. Only add-on palettes are registered for ClosePalette. An
        ' unknown Guid gives a bordered label naming it.
        Dim paletteModule = _modules.OfType(Of IPaletteModule)().FirstOrDefault(Function(m) m.Guid = paletteGuid)
        Dim palette As Control
        If paletteModule IsNot Nothing Then
            palette = paletteModule.CreatePalette(_player)
            _palettes.Add(palette, paletteModule)
        ElseIf paletteGuid = New Guid(Belritro.Simplebim.Editor.Desktop.Common.Constants.Palette3D) Then
            palette = New CanvasPalette(_player)
        ElseIf paletteGuid = TreePaletteGuid Then
            palette = New TreePalette(_player)
        ElseIf paletteGuid = AttributePaletteGuid Then
            palette = New AttributePalette(_player)
        Else
            palette = New Label With {.Text = "Palette " & paletteGuid.ToString(), .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle}
        End If
        palette.Dock = DockStyle.Fill
        Return palette
    End Function

    ''' <summary>
    ''' Each call opens a new owned window with a fresh palette, even when that palette is already
    ''' open. OnReloaded searches owned windows for palettes to refresh.
    ''' </summary>
    Private Sub OpenPaletteWindow(name As String, paletteGuid As Guid)
        Dim window As New Form With {.Text = name, .Size = New Size(700, 560), .Owner = Me}
        Dim palette As Control = CreatePalette(paletteGuid)
        window.Controls.Add(palette)
        AddHandler window.FormClosed, Sub()
                                          Dim paletteModule As IPaletteModule = Nothing
                                          ' An add-on palette is unregistered before its module's
                                          ' ClosePalette runs. A palette already closed by
                                          ' CloseModel is no longer in the dictionary, so it is
                                          ' not closed a second time.
                                          If _palettes.TryGetValue(palette, paletteModule) Then _palettes.Remove(palette) : paletteModule.ClosePalette(palette)
                                      End Sub
        window.Show()
    End Sub

    ''' <summary>
    ''' Lets the user change one item of a palette module's configuration, then opens the palette.
    ''' </summary>
    Private Sub ChangeSetting(configuration As ModuleConfiguration, key As String, paletteModule As IPaletteModule)
        ' InputBox returns an empty string both when cancelled and when the field is cleared, so
        ' neither case changes the setting or opens a window.
        Dim value As String = InputBox(key, paletteModule.Name, configuration.Item(key).Value)
        If value = String.Empty Then Return
        configuration.Item(key).Value = value
        OpenPaletteWindow(paletteModule.Name, paletteModule.Guid)
    End Sub

    Private Sub ShowRibbon()
        ' Rebuilt from scratch on each workspace request. The active view's groups come first when
        ' the view is an editor view, then a separator, the bracketed tab caption and the
        ' workspace module's groups when it has a tab.
        _ribbon.Items.Clear()
        Dim view = TryCast(_player.ActiveModelView, ModelViewEditorBase)
        If view IsNot Nothing Then
            For Each group As RibbonGroup In view.GetRibbonGroups()
                AddRibbonGroup(group, Sub(key) view.HandleRibbonToolClick(key))
            Next
        End If
        Dim tabbed = TryCast(_workspaceModule, IWithRibbonTab)
        If tabbed IsNot Nothing Then
            Dim tab As RibbonTab = tabbed.GetRibbonTab()
            _ribbon.Items.Add(New ToolStripSeparator)
            _ribbon.Items.Add(New ToolStripLabel("[" & tab.Caption & "]"))
            For Each group As RibbonGroup In tab.Groups
                AddRibbonGroup(group, AddressOf tabbed.RibbonToolClick)
            Next
        End If
    End Sub

    Private Sub AddRibbonGroup(group As RibbonGroup, click As Action(Of String))
        _ribbon.Items.Add(New ToolStripLabel(group.Caption))
        For Each button As RibbonButton In group.Tools
            ' The key is copied into a local, so each button's handler passes its own key to the
            ' click action.
            Dim key As String = button.Key
            ' A button without a caption shows its group's caption. Its enabled state is read only
            ' here, so it changes only when the ribbon is rebuilt.
            _ribbon.Items.Add(New ToolStripButton(If(String.IsNullOrEmpty(button.Caption), group.Caption, button.Caption), button.Image, Sub() click(key)) With {
                .Name = key, .ToolTipText = button.ToolTipText, .Enabled = button.Enabled, .TextImageRelation = TextImageRelation.ImageAboveText})
        Next
    End Sub

    ''' <summary>
    ''' A snapshot request puts a bitmap of the 3D view on the clipboard, kept as Mono keeps it.
    ''' </summary>
    Private Sub OnPlayerMessage(sender As SingleModelPlayer, message As Belritro.Simplebim.Developer.Core.DataCube.Identification.MetadataCollection) Handles _player.MessageSent
        ' Either key triggers the same snapshot, and the message's values are not read. The
        ' 640x400 bitmap is drawn fresh from the player, not copied from an open canvas.
        If message.ContainsKey("CopyViewToClipboard") OrElse message.ContainsKey("VWImage") Then
            Dim data As New DataObject
            data.SetData(GetType(Bitmap), CanvasPalette.Snapshot(_player, New Size(640, 400)))
            Clipboard.SetDataObject(data)
        End If
    End Sub

    Private Sub OnSelection(sender As SingleModelPlayer, e As RowViewSelectionChangedEventArgs) Handles _player.RowViewSelectionChanged
        ' Lists every selected row by RowName, separated by commas. An empty selection leaves just
        ' "Selected: ".
        _status.Text = "Selected: " & String.Join(", ", e.Selection.Cast(Of RowView)().Select(Function(r) RowName(r.ModelRow)))
    End Sub

    Private Sub OnReloaded(sender As SingleModelPlayer, e As EventArgs) Handles _player.ActiveModelViewReloaded
        Report("Information", "The active model view is reloaded")
        ' Searches the workspace panel and every owned window, at any depth, for IRefreshable
        ' controls. Add-on palettes that do not implement it are left unchanged.
        For Each palette As IRefreshable In OwnedForms.Cast(Of Control)().Prepend(_workspace).SelectMany(Function(c) c.AllControls()).OfType(Of IRefreshable)()
            palette.RefreshFromModel()
        Next
    End Sub

    ''' <summary>
    ''' Closing the model detaches the add-on's palettes; they stay on screen but no longer act.
    ''' </summary>
    Private Sub CloseModel()
        ' Each registered add-on palette gets ClosePalette exactly once. Clearing the dictionary
        ' afterwards means later window closes and workspace changes find nothing left to close.
        For Each palette In _palettes
            palette.Value.ClosePalette(palette.Key)
        Next
        _palettes.Clear()
        Report("Information", "The model is closed")
    End Sub

    Private Sub Report(severity As String, message As String)
        ' Each report replaces the status text and is also written to standard error.
        _status.Text = severity & ": " & message
        Console.Error.WriteLine(severity & ": " & message)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Palettes are closed before the add-on modules get ApplicationClose, and both happen
        ' before the base class handles the close.
        CloseModel()
        For Each addonModule As IDesktopAddonModule In _modules.OfType(Of IDesktopAddonModule)()
            addonModule.ApplicationClose()
        Next
        MyBase.OnFormClosed(e)
    End Sub

End Class
