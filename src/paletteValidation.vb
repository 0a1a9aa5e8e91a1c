Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop

''' <summary>
''' Palette module through which the host creates the validation palette for its player, under
''' the Guid that the validation workspace's first palette panel names.
''' </summary>
Public Class paletteValidation
    Implements IPaletteModule

    Public ReadOnly Property Guid As Guid Implements IModule.Guid
        Get
            Return New Guid("db22aeea-357a-4df2-bf2d-01bd92db157f")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IModule.Name
        Get
            Return "Palette Validation"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IModule.Description
        Get
            Return "Validation of the model's requirements"
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IModule.Image
        Get
            Return My.Resources.validate
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IModule.Enabled
        Get
            Return True
        End Get
    End Property

    Public Function CreatePalette(player As Players.SingleModelPlayer) As Control Implements IPaletteModule.CreatePalette
        Return New ControlSimplebimForIDAICEQuickView(player)
    End Function

    ''' <summary>
    ''' Called when the host closes the model or the palette; later refreshes then do nothing.
    ''' </summary>
    Public Sub ClosePalette(palette As Control) Implements IPaletteModule.ClosePalette
        DirectCast(palette, ControlSimplebimForIDAICEQuickView).ClearModel()
    End Sub

End Class
