' Registers a workspace module that lays out a canvas panel and palette panels, and adds a ribbon
' tab whose button starts a result reader. The Layout getter builds the layout once from settings
' read through GetConfig and caches it. The configuration is created on first access and is the
' shared source for GetConfig and HasResultsPalette. One ModuleConfiguration instance serves as a
' scratch buffer for the whole build.
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop.Ribbon
Imports Belritro.Simplebim.Developer.Desktop.Workspace

Public Class workspaceResults
    Implements IWorkspaceModule, IWithModuleConfiguration, IWithRibbonTab

    Dim _layout As ComplexWorkspaceLayout
    ''' <summary>
    ''' Guards the cached layout: it is built on the first Layout read and returned as is
    ''' afterwards.
    ''' </summary>
    Dim _layoutBuilt As Boolean = False
    Dim _configuration As ModuleConfiguration

    Public ReadOnly Property Guid As Guid Implements IWorkspaceModule.Guid
        Get
            Return New Guid("D0509361-BE6C-481A-B884-47ADE2B4CA1D")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IWorkspaceModule.Name
        Get
            Return "IDA ICE"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IWorkspaceModule.Description
        Get
            Return "IDA ICE High Performance Building Simulation Tool"
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IWorkspaceModule.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IWorkspaceModule.Image
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Layout As WorkspaceLayoutBase Implements IWorkspaceModule.Layout
        Get
            If _layoutBuilt Then Return _layout

            ' Scratch buffer reused by every GetConfig call below. Each call replaces its
            ' contents, so each block reads only what the preceding call copied.
            Dim references = New ModuleConfiguration
            Dim canvasLeftSize = String.Empty
            Dim canvasLeftFound = False
            Dim canvasLeftValue = 0
            ' Default share for the palette panels when no valid saved value is found; it is
            ' divided further below.
            Dim palettesValue = 70

            ' Layout
            _layout = New ComplexWorkspaceLayout

            Dim canvasLeft = New WorkspaceCanvasPanel(New Guid(Belritro.Simplebim.Editor.Desktop.Common.Constants.Palette3D), "Zone Results")
            _layout.CanvasPanels.Add(canvasLeft)

            ' Saved canvas settings are copied as they are; otherwise the canvas configuration is
            ' seeded. The helpers skip names already present, so a repeated name is added only
            ' once.
            If GetConfig("", references) Then
                references.Copy(canvasLeft.CanvasConfiguration)
            Else
                AddCanvasConfiguration(canvasLeft, "")
                SetCanvasConfiguration(canvasLeft, "", "")
                SetCanvasConfiguration(canvasLeft, "", "")
                AddCanvasConfiguration(canvasLeft, "")
                SetCanvasConfiguration(canvasLeft, "", Belritro.Simplebim.Editor.Desktop.Common.Constants.Palette3DName)
                AddCanvasConfiguration(canvasLeft, "")
            End If

            ' SETTINGS CANVAS LEFT

            If GetConfig("", references) Then
                If references.Contains("Panels.Split.CanvasLeft.Size") Then
                    canvasLeftValue = CInt(references.Item("Panels.Split.CanvasLeft.Size").Value)
                    ' Only a saved size from 21 to 100 is accepted. For example 35 sets
                    ' RelativeExtent to 35, while 15 falls back to 40 with a 300 pixel minimum.
                    If canvasLeftValue > 20 AndAlso canvasLeftValue < 101 Then canvasLeftFound = True
                End If

                If references.Contains("") Then
                    ' The saved palette share is taken only when the canvas size was valid, so an
                    ' out-of-range canvas size discards it too.
                    If canvasLeftValue > 20 AndAlso canvasLeftValue < 101 Then palettesValue = CInt(references.Item("").Value)
                End If

                If references.Contains("") Then
                    canvasLeftSize = references.Item("").Value
                End If
            End If

            If canvasLeftFound Then
                _layout.AreaLeft.InitialExtents.RelativeExtent = canvasLeftValue
            Else
                With _layout.AreaLeft.InitialExtents
                    .RelativeExtent = 40
                    .MinExtentInPixels = 300
                End With
            End If

            If HasResultsPalette() Then
                ' CInt rounds half to even: the default 70 becomes 18 here (17.5 rounded) and 35
                ' in the other branch.
                palettesValue = CInt(palettesValue / 4)
            Else
                palettesValue = CInt(palettesValue / 2)
            End If

            Dim panelResults = New WorkspacePalettePanel(palettesValue, New Guid(""))
            _layout.AreaLeft.Panels.Add(panelResults)

            Dim palettePanels = New WorkspaceLayoutGroup(palettesValue)
            Dim panelTreePalette = New WorkspacePalettePanel(50, New Guid("8967e219-c7c6-40af-8462-02d1b1a8e78f"))

            If GetConfig("", references) Then references.Copy(panelTreePalette.PaletteConfiguration)

            Dim panelTreeAttrib = New WorkspacePalettePanel(50, New Guid("9310c940-ad04-4c4d-8d51-e702b20c1591"))

            If GetConfig("", references) Then
                ' Entries copied from the configuration are kept and one more is appended before
                ' the set goes to the attribute palette. Without saved entries, three fixed
                ' entries are added instead.
                references.Add("", "")
                references.Copy(panelTreeAttrib.PaletteConfiguration)
            Else
                references.Add("", "")
                references.Add("", "")
                references.Add("", "")
                references.Copy(panelTreeAttrib.PaletteConfiguration)
            End If

            palettePanels.Panels.Add(panelTreePalette)
            palettePanels.Panels.Add(panelTreeAttrib)

            _layout.AreaLeft.Panels.Add(palettePanels)

            If HasResultsPalette() Then
                ' The right palette takes the rest of the area, e.g. 100 - 18 = 82 with default
                ' settings.
                Dim panelRight = New WorkspacePalettePanel(100 - palettesValue, New Guid(""))
                If GetConfig("", references) Then references.Copy(panelRight.PaletteConfiguration)
                _layout.AreaLeft.Panels.Add(panelRight)
            End If

            ' Set only after the layout is fully assembled, so an exception part-way leaves the
            ' flag false and the next read starts over with a fresh layout.
            _layoutBuilt = True
            Return _layout
        End Get
    End Property

    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            If _configuration Is Nothing Then
                _configuration = New ModuleConfiguration
                ' Created lazily with a single entry. GetConfig and HasResultsPalette read this
                ' same instance, so their first use builds it too.
                _configuration.Add("Belritro.Addons.IDAICE")
            End If
            Return _configuration
        End Get
    End Property

    Public Function GetRibbonTab() As RibbonTab Implements IWithRibbonTab.GetRibbonTab
        Dim groupImport = New RibbonGroup("Import", "Import IDA ICE XML Files")
        groupImport.Tools.Add(New RibbonButton("Export", "Open IDA ICE XML Resultes for analysis", RibbonButtonSize.Small, False, My.Resources.import) With {.ToolTipText = "Open IDA ICE XML Resultes for analysis"})

        Dim tabIDAICE = New RibbonTab("IDA ICE")
        tabIDAICE.Groups.Add(groupImport)

        Return tabIDAICE
    End Function

    Public Sub RibbonToolClick(key As String) Implements IWithRibbonTab.RibbonToolClick
        ' Matches the key given to the button in GetRibbonTab; any other key is ignored.
        If key = "Export" Then
            Dim reader = New IDAICE.ResultReaderIFC2x3
            reader.LoadIfcFile()
        End If
    End Sub

    Private Function GetConfig(name As String, ByRef references As ModuleConfiguration) As Boolean

        references.Clear()

        Select Case name

            Case name
                Configuration.Copy(references, name)
                ' The buffer was cleared above, so it holds only this call's entries. The result
                ' tells callers whether any were found.
                Return (references.Count > 0)

        End Select

        Return False
    End Function

    Private Sub SetCanvasConfiguration(canvas As WorkspaceCanvasPanel, name As String, value As String)
        ' Adds the name with a value only if absent, so an existing value is never overwritten.
        If Not canvas.CanvasConfiguration.Contains(name) Then
            canvas.CanvasConfiguration.Add(name, value)
        End If
    End Sub

    Private Sub AddCanvasConfiguration(canvas As WorkspaceCanvasPanel, name As String)
        If Not canvas.CanvasConfiguration.Contains(name) Then canvas.CanvasConfiguration.Add(name)
    End Sub

    Private Function HasResultsPalette() As Boolean
        If Not Configuration Is Nothing Then
            If Configuration.Contains("") Then Return True
        End If
        Return False
    End Function

End Class
