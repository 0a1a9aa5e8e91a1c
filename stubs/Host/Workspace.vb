' Stand-in for the host's SDK: workspace modules and the layouts they describe.

Imports Belritro.Simplebim.Developer.Core

Namespace Belritro.Simplebim.Developer.Desktop.Workspace

    Public Interface IWorkspaceModule
        Inherits IModule

        ReadOnly Property Layout As WorkspaceLayoutBase
    End Interface

    Public MustInherit Class WorkspaceLayoutBase
    End Class

    ''' <summary>
    ''' Canvas panels beside a left area of palettes and groups.
    ''' </summary>
    Public Class ComplexWorkspaceLayout
        Inherits WorkspaceLayoutBase

        Public ReadOnly Property CanvasPanels As New List(Of WorkspaceCanvasPanel)
        Public ReadOnly Property AreaLeft As New WorkspaceLayoutGroup(50)
    End Class

    Public Class WorkspaceComponentExtents
        ''' <summary>The share, in percent, of the enclosing area.</summary>
        Public Property RelativeExtent As Integer
        Public Property MinExtentInPixels As Integer
    End Class

    Public MustInherit Class WorkspaceComponent
        Protected Sub New(relativeExtent As Integer)
            InitialExtents.RelativeExtent = relativeExtent
        End Sub

        Public ReadOnly Property InitialExtents As New WorkspaceComponentExtents
    End Class

    Public Class WorkspacePalettePanel
        Inherits WorkspaceComponent

        Public Sub New(relativeExtent As Integer, paletteGuid As Guid)
            MyBase.New(relativeExtent)
            Me.PaletteGuid = paletteGuid
        End Sub

        Public ReadOnly Property PaletteGuid As Guid
        Public ReadOnly Property PaletteConfiguration As New ModuleConfiguration
    End Class

    ''' <summary>
    ''' Panels that share the group's extent.
    ''' </summary>
    Public Class WorkspaceLayoutGroup
        Inherits WorkspaceComponent

        Public Sub New(relativeExtent As Integer)
            MyBase.New(relativeExtent)
        End Sub

        Public ReadOnly Property Panels As New List(Of WorkspaceComponent)
    End Class

    Public Class WorkspaceCanvasPanel
        Public Sub New(canvasGuid As Guid, caption As String)
            Me.CanvasGuid = canvasGuid
            Me.Caption = caption
        End Sub

        Public ReadOnly Property CanvasGuid As Guid
        Public ReadOnly Property Caption As String
        Public ReadOnly Property CanvasConfiguration As New ModuleConfiguration
    End Class

End Namespace
