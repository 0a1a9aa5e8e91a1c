' A Windows Forms user control that runs a series of checks over a Simplebim model and shows the
' results in a grid bound to an UltraDataSource. The constructor that takes a SingleModelPlayer
' captures the player's model and active model view. It also resolves, through resource strings,
' the classifications and semantic identities kept in fields. RefreshRowClassifications is the
' main pass: it resets per-refresh state, may apply a fills template, optionally classifies
' flagged rows, and runs the checks against dsResults. It then updates the status icon and row
' formatting. ClearModel drops the model references and sets _suspendUpdates, so later refreshes
' return at once.
Imports System.ComponentModel
Imports System.ComponentModel.DescriptionAttribute
Imports Belritro.Simplebim
Imports Infragistics.Win.UltraWinGrid
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.Libraries.DC
Imports Belritro.Simplebim.Developer.Core.Runtime
Imports Belritro.Simplebim.Developer.Core.Modules.IFC4Layers


Partial Public Class ControlSimplebimForIDAICEQuickView
    Inherits System.Windows.Forms.UserControl

#Region "Constructors"

    ''' <summary>
    ''' Builds only the layout; no model fields are set and _initializing stays True.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeLayout()
    End Sub

    ''' <summary>
    ''' The player's Model goes through CType, so a model that is not a Model throws
    ''' InvalidCastException here, before any field lookups run.
    ''' </summary>
    Public Sub New(ByVal modelPlayer As Developer.Desktop.Players.SingleModelPlayer)
        MyBase.New()
        Me.InitializeLayout()

        Me._modelPlayer = modelPlayer
        _dataModel = CType(Me._modelPlayer.Model, Model)
        _modelView = Me._modelPlayer.ActiveModelView.ModelView
        ' Cleared only after the model and view references are in place.
        _initializing = False
        ' The storey classification is fetched from the cube by the inheritance-hierarchy key for
        ' building storeys.
        _storeyClassification = _dataModel.Cube.Classifications(Developer.Core.Libraries.IFC4.Classifications.GetInheritanceHierarchyKey("IsIFC4$IfcBuildingStorey"))
        ' The three semantic classifications are resolved by resource-string names against this
        ' model.
        _classification = Classifications.GetClassificationIdentity(ResourceStrings.StringLookup.GetString(13742), _dataModel)
        _layerClassification = Classifications.GetClassificationIdentity(ResourceStrings.StringLookup.GetString(13766), _dataModel)
        _fallbackClassification = Classifications.GetClassificationIdentity(ResourceStrings.StringLookup.GetString(13792), _dataModel)
        ' Each identity is read from the cube's Identities indexer using a resource-string key.
        _semanticIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13818))
        _spaceIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13866))
        _columnIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13894))
        _slabIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13924))
        _beamIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13956))
        _levelIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(13984))
        _heightIdentity = _dataModel.Cube.Identities(ResourceStrings.StringLookup.GetString(14012))
    End Sub

#End Region

#Region "Fields"

    Friend WithEvents _statusIcon As PictureBox
    Friend WithEvents _mainTitle As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ugResults As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents ugbuttonWritePDF As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ugPDFWriter As Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter
    Friend WithEvents dsResults As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents UpdateButton As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraToolTipManagerValidation As Infragistics.Win.UltraWinToolTip.UltraToolTipManager

    Private WithEvents _modelPlayer As Developer.Desktop.Players.SingleModelPlayer

    Private _dataModel As Model

    Private WithEvents _modelView As ModelView

    ''' <summary>
    ''' Starts True; only the constructor that takes a player sets it to False.
    ''' </summary>
    Private _initializing As Boolean = True
    ''' <summary>
    ''' While True, RefreshRowClassifications returns immediately; ClearModel sets it.
    ''' </summary>
    Friend _suspendUpdates As Boolean = False
    Private _currentStatus As LoadPhase

    Private _storeyClassification As ClassificationBase
    Private _semanticIdentity As SemanticIdentity
    Private _spaceIdentity As SemanticIdentity
    Private _columnIdentity As SemanticIdentity
    Private _slabIdentity As SemanticIdentity
    Private _beamIdentity As SemanticIdentity
    Private _levelIdentity As SemanticIdentity
    Private _heightIdentity As SemanticIdentity

    Private _classification As SemanticClassification
    Private _layerClassification As SemanticClassification
    Private _fallbackClassification As SemanticClassification

    ''' <summary>
    ''' Set on each refresh from HasClassifiedRows.
    ''' </summary>
    Private _isRefreshPending As Boolean
    ''' <summary>
    ''' Both collections are recreated at the start of every refresh, so nothing carries over
    ''' between passes.
    ''' </summary>
    Private _excludedRowIndexes As List(Of Integer)
    Private _rowContexts As Dictionary(Of Infragistics.Win.UltraWinDataSource.UltraDataRow, RowContext)

    Friend WithEvents _checkBoxBuildingStoreys As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents _checkBoxAutomatic As Infragistics.Win.UltraWinEditors.UltraCheckEditor
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' When added is True, rows flagged in the source table also receive two classifications before
    ''' the checks run.
    ''' </summary>
    Friend Sub RefreshRowClassifications(ByVal added As Boolean)
        Dim isSuspendedEvents As Boolean
        If _suspendUpdates Then
            Return
        End If
        _excludedRowIndexes = New List(Of Integer)
        _rowContexts = New Dictionary(Of Infragistics.Win.UltraWinDataSource.UltraDataRow, RowContext)
        Dim tableView As TableView
        BuildTransparencyColumn(_modelView)

        ' The fills template is applied only when HasColumnValues reports no values yet.
        If Not HasColumnValues() Then
            Dim templateFillsLayers As New StandaloneFillsTemplate

            'variable to save the current state of events suspension
            'once templateFillsLayers is applied the previous state of the model will be restored
            '(resumed or kept suspended)
            If _modelView.Model.IsSuspendedEvents Then
                isSuspendedEvents = True
            Else
                isSuspendedEvents = False
                _modelView.Model.SuspendEvents(False)
            End If
            templateFillsLayers.Apply(_modelView)
            If Not isSuspendedEvents Then
                'restores previous state of model events
                _modelView.Model.ResumeEvents()
            End If
        End If

        ' tableView is assigned only in this branch.
        If added Then
            Dim rowViews As New RowViewCollection
            Dim sourceTable As Table = _dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(13894))
            tableView = _modelView.InScopeTables(sourceTable.Key)
            Dim column As ColumnBase
            column = sourceTable.Columns(ResourceStrings.StringLookup.GetString(14054))
            ' The result of GetClassifiedRows replaces the empty collection created above.
            rowViews = GetClassifiedRows(tableView)
            Dim selectedRows As New RowViewCollection

            ' If the flag column is missing, no rows are selected and no classifications are
            ' added.
            If column IsNot Nothing Then
                For Each rowView As RowView In rowViews
                    Dim cellValue As CellValues.BooleanValue = Nothing
                    ' Rows with no boolean value in the column are skipped, and only True values
                    ' are selected; for rows holding True, False and no value, one row is
                    ' selected.
                    If Not CType(rowView.Row, Row).Helper.TryGetBooleanValue(column, cellValue) Then
                        Continue For
                    End If
                    If cellValue.Value Then
                        selectedRows.Add(rowView)
                    End If
                Next
            End If

            ' The same selected set receives both the layer classification and the main
            ' classification; both additions are skipped when the set is empty.
            If selectedRows.Count > 0 Then
                tableView.RowClassifications.Add(_layerClassification, selectedRows)
            End If
            If selectedRows.Count > 0 Then
                tableView.RowClassifications.Add(_classification, selectedRows)
            End If
        End If

        ' Status and title are reset to OK after the defaults are filled, so every pass starts its
        ' checks from that state.
        FillColumnDefaults()
        _currentStatus = LoadPhase.Ok
        _mainTitle.Text = My.Resources.MAIN_TITLE_OK

        If HasClassifiedRows() Then
            _isRefreshPending = True
        Else
            _isRefreshPending = False
        End If

        ' The checks run in this fixed order against dsResults, and the status icon and grid
        ' formatting are applied only after all of them.
        CheckAutoSpaces(dsResults)
        CheckBuildingBodies(dsResults)
        CheckWallsAndReport(dsResults)
        CheckCurtainWallRequirements(dsResults)
        CheckWindowRequirements(dsResults)
        CheckDoors(dsResults)
        CheckSlabs(dsResults)
        InitializeManualCheckBox(dsResults)
        UpdateStatusIcon()
        FormatGridRows()
    End Sub

    ''' <summary>
    ''' After this call the control holds no model, and every later RefreshRowClassifications
    ''' returns early.
    ''' </summary>
    Friend Sub ClearModel()
        Me._modelPlayer = Nothing
        _dataModel = Nothing
        _modelView = Nothing
        _suspendUpdates = True
    End Sub

#End Region

    ''' <summary>
    ''' The button's caption is replaced with a resource string once RefreshGrid returns.
    ''' </summary>
    Private Sub OnUpdateButtonClick(sender As Object, e As EventArgs) Handles UpdateButton.Click
        RefreshGrid()
        UpdateButton.Text = ResourceStrings.StringLookup.GetString(14156)
    End Sub

End Class
