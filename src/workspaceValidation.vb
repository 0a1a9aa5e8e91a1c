#Region "Imports"

Imports System.Drawing
Imports Belritro.Simplebim.Common
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop
Imports Belritro.Simplebim.Developer.Desktop.Workspace

#End Region ' "Imports"

#Region "Workspace"


Public Class workspaceValidation
    Implements IWorkspaceModule
    Implements IWithModuleConfiguration

#Region "Fields"

    Private m_layout As ComplexWorkspaceLayout

    Private m_isInitialized As Boolean = False


#End Region ' "Fields"

#Region "Constructor"

    Public Sub New()

    End Sub

#End Region ' "Constructor"


#Region "Properties"

    Public ReadOnly Property Guid As System.Guid Implements IModule.Guid
        Get
            Return New System.Guid("D064B480-0332-4BB7-8A57-09DF59D8D31E")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IModule.Name
        Get
            Return "IDAICE"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IModule.Description
        Get
            Return "K-dimensional Industry Data Aggregation central item catalog ID structures for Construction and Plant Engineering"
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IModule.Enabled
        Get
            Return True
        End Get
    End Property

    '' <summary>
    '' Button in cube.
    '' </summary>
    '' <remarks>Format: PNG, 16px x 16px, 32 Bit with Alpha Channel.</remarks>
    Public ReadOnly Property Image As Bitmap Implements IWorkspaceModule.Image
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Layout As WorkspaceLayoutBase Implements IWorkspaceModule.Layout
        Get
            ' The layout is built once and the same instance is returned afterwards. The flag
            ' is set only at the end, so if a step throws, the next access rebuilds
            ' everything, including a new m_layout.
            If Not m_isInitialized Then

                Dim paletteConfiguration As New ModuleConfiguration()

                ' --> Instanziere ein neues ComplexLayout indem du ein neues Objekt vom Typ ComplexLayout erstellst.
                m_layout = New ComplexWorkspaceLayout()

                ' --> Erstelle für das Canvas ein neues WorkspaceCanvasPanel Objekt
                Dim canvasPanel As New WorkspaceCanvasPanel(New System.Guid("18bd5056-f8f2-470d-ae99-4bbd5a87d5dd"), "IDAICE-Browser Integrated development environment (IDE) and windows tree")

                ' --> Füge der canvasPanel Collection die  canvasPanel hinzu!
                m_layout.CanvasPanels.Add(canvasPanel)

                ' These calls must follow the Add above, because AddToCanvas writes into
                ' CanvasPanels(0).
                AddToCanvas("IDAICE.Browser")
                AddToCanvas("IDAICE.West", "West")
                AddToCanvas("IDAICE.NorthWest", "NorthWest")
                AddToCanvas("IDAICE.Tree")
                AddToCanvas("IDAICE.Explorer", "Explorer")
                AddToCanvas("IDAICE.Properties")

                ' --> Damit auf der linken Seite der Layoutgroup ungenügend platz entsteht geben wir deren group ein MinExtentInPixels bis runter auf 200 Pixel.
                Dim extents As WorkspaceComponentExtents = m_layout.AreaLeft.InitialExtents
                ' The left area starts at half the width and is never made narrower than 200
                ' pixels.
                extents.RelativeExtent = 50
                extents.MinExtentInPixels = 200

                ' --> Erstelle einen label für die linke Seite 
                Dim palettePanel1 As New WorkspacePalettePanel(70, New System.Guid("db22aeea-357a-4df2-bf2d-01bd92db157f"))
                ' paletteConfiguration is still new and empty here. Nothing has been loaded
                ' into it yet.
                paletteConfiguration.Copy(palettePanel1.PaletteConfiguration)

                ' --> Die linke Seite wird in einer WorkspaceLayoutGroup aufgeteilt. 
                '     Die Layoutgroup erhält den Rest der Breite, die palettePanel1 nicht belegt.
                Dim layoutGroup As New WorkspaceLayoutGroup(100 - palettePanel1.InitialExtents.RelativeExtent)

                ' The three group panels are created at 33 each, so they share the group
                ' roughly equally.
                Dim palettePanel2 As New WorkspacePalettePanel(33, New System.Guid("9202205f-f6d0-470d-af9a-9f048fa7aaeb"))
                If TryLoadPalette("IDAICE.IDE", paletteConfiguration) Then
                    paletteConfiguration.Copy(palettePanel2.PaletteConfiguration)
                Else
                    ' TryLoadPalette has just cleared paletteConfiguration, so the default
                    ' filter is the only item copied to palettePanel2.
                    paletteConfiguration.Add("FilterString", "UsedRange Gridconfig")
                    paletteConfiguration.Copy(palettePanel2.PaletteConfiguration)
                End If

                Dim palettePanel3 As New WorkspacePalettePanel(33, New System.Guid("845ab985-a438-4dc4-aae0-ed473efbbb5d"))

                'hier erst die Einstellung von der Workspacegrundeinstellung
                If TryLoadPalette("IDAICE.IDE.Cube", paletteConfiguration) Then
                    'hier erst die Einstellung von der Workspacefilter von der Cubes
                    paletteConfiguration.Copy(palettePanel3.PaletteConfiguration)
                Else
                    ' Unlike palettePanel2, the fallback here and for palettePanel4 writes
                    ' straight into the panel's own configuration, not through the shared one.
                    palettePanel3.PaletteConfiguration.Add("UsedRange", "UsedRange Gridconfig")
                End If

                Dim palettePanel4 As New WorkspacePalettePanel(33, New System.Guid("edc251b4-2b4d-46e0-ad8c-bcbdec2ee325"))
                If TryLoadPalette("IDAICE.IDE.Grid", paletteConfiguration) Then
                    paletteConfiguration.Copy(palettePanel4.PaletteConfiguration)
                Else
                    palettePanel4.PaletteConfiguration.Add("HeaderTitleBar", "Window Header Titlebar")
                    palettePanel4.PaletteConfiguration.Add("UsedRange", "UsedRange Gridconfig")
                End If

                ' The panels are added in this order, so palettePanel2, palettePanel3 and
                ' palettePanel4 appear in the group in that sequence.
                layoutGroup.Panels.Add(palettePanel2)
                layoutGroup.Panels.Add(palettePanel3)
                layoutGroup.Panels.Add(palettePanel4)

                ' palettePanel1 is added to the left area before the group.
                m_layout.AreaLeft.Panels.Add(palettePanel1)
                ' --> Die Layoutgroup wird zu linken Seite hinzugefügt
                m_layout.AreaLeft.Panels.Add(layoutGroup)

                m_isInitialized = True
            End If

            Return m_layout
        End Get
    End Property

#End Region ' "Properties"


#Region "Private Methods"


#Region "Try To Load Configuration"

    ''' <summary>
    ''' Load the Filter and Grid Configuration from the module configuration.
    ''' </summary>
    ''' <param name="configurationName">Name of the configuration which should be loaded.</param>
    ''' <param name="palette"> The ModuleConfiguration that receives the loaded items. </param>
    ''' <remarks></remarks>
    Private Function TryLoadPalette(ByVal configurationName As String, ByRef palette As ModuleConfiguration) As Boolean
        ' Clearing first means the shared configuration never carries one panel's items into
        ' the next load, and a lookup that finds nothing leaves it empty.
        palette.Clear()

        If configurationName = configurationName Then
            ' Copy the configuration items into the palette
            Configuration.Copy(palette, configurationName)

            ' An empty result counts as "not found", so callers fall back to their built-in
            ' defaults.
            If palette.Count <= 0 Then
                Return False
            End If

            Return True
        End If

        Return False

    End Function

#End Region ' "Try To Load Configuration"

#Region "Add to Canvas"

    ''' <summary>
    ''' Add String to Canvas.
    ''' </summary>
    ''' <param name="menuItem"></param>
    ''' <remarks>Add String, like Channelname to skin name....</remarks>
    Private Sub AddToCanvas(ByVal menuItem As String)

        ' This works only after the canvas panel has been added to CanvasPanels, so the Layout
        ' getter must add it before any AddToCanvas call. An entry that is already present is
        ' skipped, so repeated names are not added twice.
        If Not m_layout.CanvasPanels(0).CanvasConfiguration.Contains(menuItem) Then
            m_layout.CanvasPanels(0).CanvasConfiguration.Add(menuItem)
        End If
    End Sub

    Private Sub AddToCanvas(ByVal menuItem As String, ByVal value As String)

        If Not m_layout.CanvasPanels(0).CanvasConfiguration.Contains(menuItem) Then
            m_layout.CanvasPanels(0).CanvasConfiguration.Add(menuItem, value)
        End If
    End Sub

#End Region ' "Add to Canvas"

    ''' <summary>
    ''' Test whether the module configuration contains the subscriber workspace
    ''' entry, whose existence validates to this module's workspace.
    ''' </summary>
    ''' <returns>True if contains; false otherwise.</returns>
    Private Function HasSubscriberItem() As Boolean

        If (Configuration Is Nothing) Then
            Return False
        End If

        Return Configuration.Contains("series1")

    End Function

#End Region ' "Private Methods"

#Region "IWithModuleConfiguration implementation"

    '' <summary>
    '' workspace module configuration.
    '' </summary>
    Private m_configuration As ModuleConfiguration


    Public ReadOnly Property Configuration() As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            ' The configuration is created on first access with one default entry. From then
            ' on this property never returns Nothing.
            If (m_configuration Is Nothing) Then
                m_configuration = New Simplebim.Developer.Core.ModuleConfiguration
                m_configuration.Add("Simplebim.Common.Symbol.FirstOrDefault")
            End If
            Return m_configuration
        End Get
    End Property

#End Region ' "IWithModuleConfiguration implementation"

End Class

#End Region ' "Workspace"
