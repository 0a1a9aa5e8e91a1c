' Stand-in for the host's SDK: module interfaces, module configuration, the ribbon and the basic
' model view editor.

Imports System.Collections.ObjectModel
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Desktop.Players
Imports Belritro.Simplebim.Developer.Desktop.Ribbon

Namespace Belritro.Simplebim.Developer.Core

    Public Interface IModule
        ReadOnly Property Guid As Guid
        ReadOnly Property Name As String
        ReadOnly Property Description As String
        ReadOnly Property Image As Bitmap
        ReadOnly Property Enabled As Boolean
    End Interface

    Public Interface IWithModuleDependencies
        ReadOnly Property Modules As ReadOnlyCollection(Of Guid)
    End Interface

    Public Interface IWithModuleConfiguration
        ReadOnly Property Configuration As ModuleConfiguration
    End Interface

    Public Class ModuleConfigurationItem
        Implements IKeyedItem

        Public Sub New(key As String, value As String)
            Me.Key = key
            Me.Value = value
        End Sub

        Public ReadOnly Property Key As String
        Public Property Value As String

        Public Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return Me.Key = key
        End Function
    End Class

    ''' <summary>
    ''' A module's configuration items; Item gives the first with a key, and a repeated key is kept.
    ''' </summary>
    Public Class ModuleConfiguration
        Inherits KeyedList(Of ModuleConfigurationItem)

        Public Overloads Sub Add(key As String, Optional value As String = Nothing)
            Add(New ModuleConfigurationItem(key, value))
        End Sub

        Public Sub Copy(target As ModuleConfiguration)
            Copy(target, String.Empty)
        End Sub

        ''' <summary>
        ''' Copies the items whose key starts with name (all of them when name is blank).
        ''' </summary>
        Public Sub Copy(target As ModuleConfiguration, name As String)
            target.AddRange(FindAll(Function(item) String.IsNullOrEmpty(name) OrElse item.Key.StartsWith(name)))
        End Sub
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Desktop

    Public Interface IDesktopAddonModule
        Inherits IModule, IWithModuleDependencies

        Sub ApplicationStartup()
        Sub ApplicationClose()
    End Interface

    Public Interface IModelViewModule
        Inherits IModule

        ReadOnly Property ModelView As ModelView
        ReadOnly Property DefaultWorkspaceGuid As Guid
        Sub SetPlayer(player As SingleModelPlayer)
    End Interface

    ''' <summary>
    ''' A palette: the host creates its control for a player and closes it when it closes the
    ''' model or the palette.
    ''' </summary>
    Public Interface IPaletteModule
        Inherits IModule

        Function CreatePalette(player As SingleModelPlayer) As Control
        Sub ClosePalette(palette As Control)
    End Interface

End Namespace

Namespace Belritro.Simplebim.Developer.Desktop.Ribbon

    Public Interface IWithRibbonTab
        Function GetRibbonTab() As RibbonTab
        Sub RibbonToolClick(key As String)
    End Interface

    Public Enum RibbonButtonSize
        Small
        Large
    End Enum

    Public Class RibbonTab
        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub

        Public ReadOnly Property Caption As String
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Public Sub New(key As String, caption As String)
            Me.Key = key
            Me.Caption = caption
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Caption As String
        Public ReadOnly Property Tools As New List(Of RibbonButton)
    End Class

    Public Class RibbonButton
        Public Sub New(key As String, caption As String, size As RibbonButtonSize, isToggle As Boolean, image As Bitmap)
            Me.Key = key
            Me.Caption = caption
            Me.Size = size
            Me.IsToggle = isToggle
            Me.Image = image
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Caption As String
        Public ReadOnly Property Size As RibbonButtonSize
        Public ReadOnly Property IsToggle As Boolean
        Public ReadOnly Property Image As Bitmap
        Public Property ToolTipText As String
        Public Property Enabled As Boolean = True
    End Class

End Namespace

Namespace Belritro.Simplebim.Editor.Desktop.Modules.Basic

    ''' <summary>
    ''' A model view that builds its ribbon groups and handles their clicks through overridable
    ''' hooks, when the basic ribbon and handler are switched on.
    ''' </summary>
    Public Class ModelViewEditorBase
        Inherits ModelView

        Protected _modelPlayer As SingleModelPlayer
        Protected _ribbonGroups As New List(Of RibbonGroup)

        Public Property UseBasicRibbon As Boolean
        Public Property UseBasicRibbonHandler As Boolean
        Public Property UseBasicConfigurations As Boolean

        Protected Overridable Sub BasicAdditionalCreateRibbonGroups()
        End Sub

        Protected Overridable Function BasicAdditionalHandleRibbonToolClick(key As String) As Boolean
            Return False
        End Function

        Public Function GetRibbonGroups() As List(Of RibbonGroup)
            _ribbonGroups.Clear()
            If UseBasicRibbon Then BasicAdditionalCreateRibbonGroups()
            Return _ribbonGroups
        End Function

        Public Function HandleRibbonToolClick(key As String) As Boolean
            Return UseBasicRibbonHandler AndAlso BasicAdditionalHandleRibbonToolClick(key)
        End Function
    End Class

End Namespace

Namespace Belritro.Simplebim.Editor.Desktop.Common

    Public Module Constants
        Public Const Palette3D As String = "14e4a206-6224-4c79-bc13-5f1c701bda8a"
        Public Const Palette3DName As String = "3D View"
    End Module

End Namespace

Namespace Belritro.Simplebim.Editor.Desktop.Common.Broker.Frame

    ''' <summary>
    ''' The frame broker: the host sets its active player here.
    ''' </summary>
    Public Module FrameBroker
        Public Property ModelPlayer As SingleModelPlayer
    End Module

End Namespace
