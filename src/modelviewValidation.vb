' Registers a model view module that adds a Modelview Validation ribbon group with one large
' button, which asks the player passed to SetPlayer to open a fixed workspace. The module serves
' as its own ModelView, and its configuration is built lazily on first read. SetPlayer must run
' before the button is clicked, because the click handler calls OpenWorkspace on the stored
' player.
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Desktop

Public Class modelviewValidation
    Inherits Editor.Desktop.Modules.Basic.ModelViewEditorBase
    Implements Belritro.Simplebim.Developer.Desktop.IModelViewModule
    Implements Belritro.Simplebim.Developer.Core.IWithModuleConfiguration

    Private _configuration As ModuleConfiguration

    Public Sub New()
        MyBase.New
        UseBasicRibbon = True
        UseBasicRibbonHandler = True
        UseBasicConfigurations = True
    End Sub

    Public ReadOnly Property Guid As Guid Implements IModule.Guid
        Get
            Return New Guid("0F2A2AF5-A733-4639-9AF0-E031C48B67E5")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IModule.Name
        Get
            Return "Modelview Validation"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IModule.Description
        Get
            Return "Predefined Modelview Validation"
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
    ''' This default workspace identifier differs from the one the validation button opens.
    ''' </summary>
    Public ReadOnly Property DefaultWorkspaceGuid As Guid Implements IModelViewModule.DefaultWorkspaceGuid
        Get
            Return New Guid("9B075041-C62E-497A-8C37-F7541094BB21")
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
    ''' Created on first read with one entry named after the module, then cached, so every later
    ''' read returns the same object.
    ''' </summary>
    Public ReadOnly Property Configuration As ModuleConfiguration Implements IWithModuleConfiguration.Configuration
        Get
            If _configuration Is Nothing Then
                _configuration = New ModuleConfiguration
                _configuration.Add("Modelview Validation")
            End If
            Return _configuration
        End Get
    End Property

    ''' <summary>
    ''' Calls the base first, so anything it adds precedes this group in _ribbonGroups.
    ''' </summary>
    Protected Overrides Sub BasicAdditionalCreateRibbonGroups()
        MyBase.BasicAdditionalCreateRibbonGroups()

        Dim rg As New Ribbon.RibbonGroup("gRibbon_ModelviewValidation", "Modelview Validation") ' key, caption

        Dim rb As New Ribbon.RibbonButton("btn_ModelviewValidation", String.Empty, Ribbon.RibbonButtonSize.Large, False, My.Resources.validate)
        rb.ToolTipText = "Validate IFC Requirement"
        rb.Enabled = True
        rg.Tools.Add(rb)
        Me._ribbonGroups.Add(rg)
    End Sub

    ''' <summary>
    ''' Returns True only for the validation button key; any other key leaves handled False, so the
    ''' click is reported as not handled here.
    ''' </summary>
    Protected Overrides Function BasicAdditionalHandleRibbonToolClick(key As String) As Boolean
        Dim handled As Boolean = False
        Select Case key
            Case "btn_ModelviewValidation" ' this must be same as your button in the BasicAdditionalCreateRibbonGroups                
                ' This is not the DefaultWorkspaceGuid value, so the button opens a different
                ' workspace from the module's default.
                Dim guid As Guid = New Guid("D064B480-0332-4BB7-8A57-09DF59D8D31E") ' workspace to open
                Me._modelPlayer.OpenWorkspace(guid) ' open window on the player
                handled = True
        End Select
        Return handled
    End Function
End Class
