' Registers a model view module that adds a Results ribbon group with one large button, which asks
' the player passed to SetPlayer to open a fixed workspace. The module serves as its own ModelView
' and builds its configuration lazily. SetPlayer must run before the button is clicked, because
' the click handler calls OpenWorkspace on the stored player.
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop

Public Class modelviewResults
    Inherits Editor.Desktop.Modules.Basic.ModelViewEditorBase
    Implements Belritro.Simplebim.Developer.Desktop.IModelViewModule
    Implements Belritro.Simplebim.Developer.Core.IWithModuleConfiguration

    Private _configuration As ModuleConfiguration

    Public Sub New()
        MyBase.UseBasicRibbon = True
        MyBase.UseBasicRibbonHandler = True
        MyBase.UseBasicConfigurations = True
    End Sub

    Public ReadOnly Property Guid As Guid Implements IModule.Guid
        Get
            Return New Guid("80B4CA13-5EF3-4089-8A0B-E355E52D9A49")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IModule.Name
        Get
            Return "Modelview Results"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IModule.Description
        Get
            Return "Modelview Results"
        End Get
    End Property

    Public ReadOnly Property Image As System.Drawing.Bitmap Implements IModule.Image
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements IModule.Enabled
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself, which compiles because the base editor is a ModelView.
    ''' </summary>
    Public ReadOnly Property ModelView As Developer.Core.DataCube.DataModelView.ModelView Implements IModelViewModule.ModelView
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Same identifier the Results button opens, so the default workspace and the button lead to
    ''' the same workspace.
    ''' </summary>
    Public ReadOnly Property DefaultWorkspaceGuid As Guid Implements IModelViewModule.DefaultWorkspaceGuid
        Get
            Return New Guid("D0509361-BE6C-481A-B884-47ADE2B4CA1D")
        End Get
    End Property

    ''' <summary>
    ''' Fills the base field that the click handler reads; a click before this call would call
    ''' OpenWorkspace on Nothing.
    ''' </summary>
    Public Sub SetPlayer(player As Players.SingleModelPlayer) Implements IModelViewModule.SetPlayer
        Me._modelPlayer = player
    End Sub

    ''' <summary>
    ''' Calls the base first, so anything it adds precedes the Results group in _ribbonGroups.
    ''' </summary>
    Protected Overrides Sub BasicAdditionalCreateRibbonGroups()
        MyBase.BasicAdditionalCreateRibbonGroups()

        Dim rg As New Ribbon.RibbonGroup("gRibbon_Results", "Results") ' key, caption

        Dim rb As New Ribbon.RibbonButton("btn_Results", String.Empty, Ribbon.RibbonButtonSize.Large, False, My.Resources.results)
        rb.ToolTipText = "Modelview Results"
        rb.Enabled = True
        rg.Tools.Add(rb)
        Me._ribbonGroups.Add(rg)
    End Sub

    ''' <summary>
    ''' Returns True only for the Results key; any other key leaves handled False.
    ''' </summary>
    Protected Overrides Function BasicAdditionalHandleRibbonToolClick(key As String) As Boolean
        Dim handled As Boolean = False
        Select Case key
            Case "btn_Results" ' this must be same as your button in the BasicAdditionalCreateRibbonGroups                
                Dim guid As Guid = New Guid("D0509361-BE6C-481A-B884-47ADE2B4CA1D") ' workspace to open
                Me._modelPlayer.OpenWorkspace(guid) ' open window on the player
                handled = True
        End Select
        Return handled
    End Function

    ''' <summary>
    ''' Created on first read with one entry named after the module, then cached, so later reads
    ''' return the same object.
    ''' </summary>
    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            If _configuration Is Nothing Then
                _configuration = New ModuleConfiguration
                _configuration.Add("Modelview Results")
            End If
            Return _configuration
        End Get
    End Property
End Class
