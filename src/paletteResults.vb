Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop

''' <summary>
''' Palette module through which the host creates the results gauges for its player, laid out as
''' the configuration's GaugeLayout item names.
''' </summary>
Public Class paletteResults
    Implements IPaletteModule
    Implements IWithModuleConfiguration

    Private _configuration As ModuleConfiguration

    Public ReadOnly Property Guid As Guid Implements IModule.Guid
        Get
            Return New Guid("5E2B7C41-93A0-4F6D-8B1E-2C7D9A4F0B63")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IModule.Name
        Get
            Return "Palette Results"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IModule.Description
        Get
            Return "Gauges of the selected rows' share"
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IModule.Image
        Get
            Return My.Resources.results
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IModule.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            If _configuration Is Nothing Then
                _configuration = New ModuleConfiguration From {{"GaugeLayout", GaugeLayoutOption.two.ToString()}}
            End If
            Return _configuration
        End Get
    End Property

    Public Function CreatePalette(player As Players.SingleModelPlayer) As Control Implements IPaletteModule.CreatePalette
        Return New ControlGaugeLayout(player, CType([Enum].Parse(GetType(GaugeLayoutOption), Configuration.Item("GaugeLayout").Value), GaugeLayoutOption))
    End Function

    ''' <summary>
    ''' Called when the host closes the model or the palette: every gauge lets go of the player.
    ''' </summary>
    Public Sub ClosePalette(palette As Control) Implements IPaletteModule.ClosePalette
        DirectCast(palette, ControlGaugeLayout).DetachFromModel()
    End Sub

End Class
