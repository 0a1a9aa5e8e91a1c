' Registers a second desktop add-on with the same shape as the results module: a configuration
' that now carries both a title and a long description text, a constant identifier, name,
' description, image and enabled flag, and one module dependency. No field is shared between
' calls; each property returns a fixed or freshly built value, and the startup and close hooks do
' nothing, so no call order is required.
Option Explicit On

Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop
Imports SimplebimDev.Core.DataCube
Imports Belritro.Simplebim.ContainerProject.Common
Imports SimplebimDev.Core.Libraries.DC
Imports SimplebimDev.Core.Application.IO
Imports System.Collections.ObjectModel
Imports SimplebimDev.Core.Runtime
Imports Belritro.Simplebim.Developer.Desktop.Module.Application
Imports Belritro.Simplebim.Developer.Desktop.Module.Application.Common
Imports Infragistics.Win.UltraWinDataSource

Public Class addonValidation
    Implements IDesktopAddonModule
    Implements IWithModuleConfiguration

    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            ' A new two-entry ModuleConfiguration is built on each read: TextTitle holds the short
            ' title and TextDescription holds the full prose text, and the collection initializer
            ' adds them in that order.
            Return New ModuleConfiguration From {{"TextTitle", "validation"},
                                                 {"TextDescription", "Based on the standardized Topics, SimpleBIM systematically defines what a Validation consists of, allows the interoperability of these validation rules and executes them. At Belritro we assume that the performance of a check is based on standardized validation rules that are defined in a standardized/ interoperable format collaborating on the relationship to attributes/ Topic Type/ Properties reported in SimpleBIM 6D. A RiskCloud contains different legal entities. These entities create value in a SimplebIM and give information about the Legal Entity/ Organizations involved."}}
        End Get
    End Property

    Public ReadOnly Property Guid As Guid Implements IDesktopAddonModule.Guid
        Get
            ' Constant identifier, different from the results module's, so the two add-ons report
            ' distinct values.
            Return New Guid("62D95789-132B-4D4E-A360-887E7CD1B299")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IDesktopAddonModule.Name
        Get
            Return "Validation Addon"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IDesktopAddonModule.Description
        Get
            Return "Validation Addon"
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements IDesktopAddonModule.Image
        Get
            Return My.Resources.validate
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IDesktopAddonModule.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Modules As ReadOnlyCollection(Of Guid) Implements IWithModuleDependencies.Modules
        Get
            ' A single dependency identifier, returned as a new read-only list each time so the
            ' caller cannot change it.
            Return New List(Of Guid) From {
                 New Guid("36CAD11A-F7BA-4B46-B462-18F7C9608161")
                                        }.AsReadOnly()
        End Get
    End Property


    ''' <summary>
    ''' Left empty, so closing the application does no cleanup for this module; startup below
    ''' likewise does nothing.
    ''' </summary>
    Public Sub ApplicationClose() Implements IDesktopAddonModule.ApplicationClose

    End Sub

    Public Sub ApplicationStartup() Implements IDesktopAddonModule.ApplicationStartup

    End Sub

End Class
