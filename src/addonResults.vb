' Describes a desktop add-on module to the host through fixed values: a configuration with a title
' entry, a constant identifier, name, description, image, an enabled flag and the identifiers of
' the modules it depends on. Every property builds its value again on each read, and both
' lifecycle hooks are empty, so the class keeps no state and its members can be read in any order.
Option Explicit On

Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop
Imports SimplebimDev.Core.DataCube
Imports Belritro.Simplebim.ContainerProject.Common
Imports SimplebimDev.Core.Application.IO
Imports System.Collections.ObjectModel
Imports SimplebimDev.Core.Runtime
Imports Belritro.Simplebim.Developer.Desktop.Module.Application
Imports Belritro.Simplebim.Developer.Desktop.Module.Application.Common
Imports Infragistics.Win.UltraWinDataSource
Public Class addonResults
    Implements IDesktopAddonModule
    Implements IWithModuleConfiguration


    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            ' Each read makes a new ModuleConfiguration holding the single key TextTitle, so
            ' changes a caller makes to the returned object do not reach the next read.
            Return New ModuleConfiguration From {{"TextTitle", "results"}}
        End Get
    End Property

    Public ReadOnly Property Guid As Guid Implements IDesktopAddonModule.Guid
        Get
            ' Parsed from a constant string, so every instance and every read give the same
            ' identifier.
            Return New Guid("233618E5-3D05-453E-97E1-29F87EF3D103")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IDesktopAddonModule.Name
        Get
            Return "Results Addon"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IDesktopAddonModule.Description
        Get
            Return "Results Addon"
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IDesktopAddonModule.Image
        Get
            Return My.Resources.results
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IDesktopAddonModule.Enabled
        Get
            Return True
        End Get
    End Property


    Public Sub ApplicationClose() Implements IDesktopAddonModule.ApplicationClose

    End Sub

    Public Sub ApplicationStartup() Implements IDesktopAddonModule.ApplicationStartup

    End Sub
    Public ReadOnly Property Modules As ReadOnlyCollection(Of Guid) Implements IWithModuleDependencies.Modules
        Get
            ' Two dependency identifiers, rebuilt on each read and wrapped read-only so callers
            ' cannot add or remove entries.
            Return New List(Of Guid) From {
                 New Guid("EE68FEDC-0343-4E37-AEE5-960A93D07C19"),
                 New Guid("AEFA4B64-14B9-46A6-A695-32D899FC2812")
                                        }.AsReadOnly()
        End Get
    End Property


End Class
