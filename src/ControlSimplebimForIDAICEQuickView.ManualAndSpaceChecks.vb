' Builds the quick-view result rows on an UltraDataSource for the manual checks and the automatic
' space checks. InitializeManualCheckBox adds a heading row, sets up a check editor and then adds
' four manual-check rows. CheckAutoSpaces reads the in-scope space rows and appends one row each
' for space presence, reference geometry, names and overlaps, in that order. Each check picks its
' result text and icons from its outcome, and the non-OK outcomes call SetStatus with Warning or
' Error. If there are no spaces, only the first row is added; if the overlap column is absent, the
' overlap row is left out.
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Infragistics.Win.UltraWinDataSource


Partial Class ControlSimplebimForIDAICEQuickView
    Inherits UserControl

    ''' <summary>
    ''' Adds the manual-checking heading row, creates the storey check editor and adds four manual
    ''' rows. Each manual row passes the help icon, no second image, False and Nothing for both
    ''' collections, unlike the automatic rows, which pass True and a row collection.
    ''' </summary>
    Private Sub InitializeManualCheckBox(ByVal m As UltraDataSource)

        AddRow(m, My.Resources.MANUAL_CHECKING)
        Me._checkBoxBuildingStoreys = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        ' The editor's properties are set between BeginInit and EndInit, so under the
        ' ISupportInitialize pattern they are applied as one batch.
        CType(Me._checkBoxBuildingStoreys, System.ComponentModel.ISupportInitialize).BeginInit()

        Me._checkBoxBuildingStoreys.Location = New Point(758, 56 + 64)
        Me._checkBoxBuildingStoreys.Name = "_checkBoxBuildingStoreys"
        Me._checkBoxBuildingStoreys.Size = New Size(120, 20)
        Me._checkBoxBuildingStoreys.TabIndex = 9
        Me._checkBoxBuildingStoreys.Text = String.Empty
        CType(Me._checkBoxBuildingStoreys, System.ComponentModel.ISupportInitialize).EndInit()

        AddQuickViewRow(m, My.Resources.REQUIREMENT_MANUAL_BSTOREY,
                           My.Resources.RESULT_MANUAL_BSTOREY,
                           My.Resources.INFO_MANUAL_BSTOREY, My.Resources.help_s, Nothing, False, Nothing, Nothing)

        AddQuickViewRow(m, My.Resources.REQUIREMENT_MANUAL_ONESTOREYHIGH,
                           My.Resources.RESULT_MANUAL_ONESTOREYHIGH,
                           My.Resources.INFO_MANUAL_ONESTOREYHIGH, My.Resources.help_s, Nothing, False, Nothing, Nothing)

        AddQuickViewRow(m, My.Resources.REQUIREMENT_MANUAL_MISSINGSPACES,
                           My.Resources.RESULT_MANUAL_MISSINGSPACES,
                           My.Resources.INFO_MANUAL_MISSINGSPACES, My.Resources.help_s, Nothing, False, Nothing, Nothing)

        AddQuickViewRow(m, My.Resources.REQUIREMENT_MANUAL_OBJECTMISSUSE,
                           My.Resources.RESULT_MANUAL_OBJECTMISSUSE,
                           My.Resources.INFO_MANUAL_OBJECTMISSUSE, My.Resources.help_s, Nothing, False, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Appends the space rows in a fixed order: presence, geometry, names, overlaps. The comment
    ''' tags below (Auto 1, 3, 2, 4) do not follow that order, so a new check must be placed by
    ''' where its row should appear.
    ''' </summary>
    Private Sub CheckAutoSpaces(ByVal m As UltraDataSource)

        ' The empty collection created here is replaced by the GetClassifiedRows result before it
        ' is used.
        Dim iLabelledElements As New RowViewCollection
        Dim spaceTable As Table = _dataModel.Tables(ResourceStrings.StringLookup.GetString(13894))
        ' The view is looked up by the model table's key; its filtered-in columns feed the names
        ' check further down.
        Dim tSpaces As TableView = _modelView.InScopeTables(spaceTable.Key)
        iLabelledElements = GetClassifiedRows(tSpaces)

        AddRow(m, My.Resources.OBJECT_TYPE_SPACES)

        ' Auto 1 - Spaces
        If iLabelledElements.Count > 0 Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESFOUND,
                                 My.Resources.RESULT_AUTO_SPACESFOUND_OK,
                                 My.Resources.INFO_AUTO_SPACESFOUND, My.Resources.ok_s, My.Resources.space_32, True, iLabelledElements, Nothing)
        Else
            ' With zero classified spaces, the error row is added, the status is set to Error and
            ' the method returns, so no geometry, names or overlap rows appear.
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESFOUND,
                                 My.Resources.RESULT_AUTO_SPACESFOUND_ERROR,
                                 My.Resources.INFO_AUTO_SPACESFOUND, My.Resources.stop_s, My.Resources.model_clean_32, True, iLabelledElements, Nothing)
            SetStatus(LoadPhase.Error)
            Return
        End If

        ' Auto 3 - Space Geometry
        Dim HasReferenceGeometry As Boolean = False
        Dim HasNoReferenceGeometry As Boolean = False
        ' Two flags are kept so that mixed input can be told apart. For example, three spaces
        ' where two have reference geometry and one has none set both flags, which leads to the
        ' warning branch.
        For Each irowview As RowView In iLabelledElements
            If irowview.HasReferenceGeometry Then
                HasReferenceGeometry = True
            Else
                HasNoReferenceGeometry = True
            End If
        Next

        ' The OK row is used only when every classified space has reference geometry; a single
        ' space without it gives the warning row.
        If HasReferenceGeometry AndAlso Not HasNoReferenceGeometry Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACEGEOMETRY,
                                     My.Resources.RESULT_AUTO_SPACEGEOMETRY_OK,
                                     My.Resources.INFO_AUTO_SPACEGEOMETRY, My.Resources.ok_s, My.Resources.model_clean_32, True, iLabelledElements, Nothing)
        ElseIf HasNoReferenceGeometry Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACEGEOMETRY,
                                     My.Resources.RESULT_AUTO_SPACEGEOMETRY_ERROR,
                                     My.Resources.INFO_AUTO_SPACEGEOMETRY, My.Resources.warn_s, My.Resources.model_clean_32, True, iLabelledElements, Nothing)
            SetStatus(LoadPhase.Warning)
        Else
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACEGEOMETRY,
                                     My.Resources.RESULT_AUTO_SPACEGEOMETRY_ERROR2,
                                     My.Resources.INFO_AUTO_SPACEGEOMETRY, My.Resources.stop_s, My.Resources.model_clean_32, True, iLabelledElements, Nothing)
            SetStatus(LoadPhase.Error)
        End If

        ' Auto 2 - Spaces names
        Dim namesFiltered As Boolean = False
        Dim singleName As Boolean = False
        Dim NameCheck As Boolean = False
        Dim NamesCount As New RowViewCollection
        Dim filteredNamesResults As New List(Of String)

        ' CollectValues fills the collected name list, NameCheck and NamesCount. When it returns
        ' True the names count as filtered, and exactly one collected value marks the single-name
        ' case.
        If CollectValues(tSpaces, tSpaces.FilteredInColumns(ResourceStrings.StringLookup.GetString(14210)), filteredNamesResults, NameCheck, NamesCount) Then
            namesFiltered = True
            If filteredNamesResults.Count = 1 Then
                singleName = True
            End If
        End If

        ' namesText stays empty when nothing was collected. Otherwise it is a looked-up prefix
        ' plus VALUES_FROM_MODEL followed by the values joined with a looked-up separator, so A,
        ' B, C gives prefix, A, separator, B, separator, C.
        Dim namesText As String = String.Empty
        If filteredNamesResults.Count > 0 Then
            namesText = ResourceStrings.StringLookup.GetString(14246) & My.Resources.VALUES_FROM_MODEL
            Dim firstName As Boolean = True
            For Each spaceName As String In filteredNamesResults
                If firstName Then
                    namesText &= spaceName
                    firstName = False
                Else
                    namesText = namesText & ResourceStrings.StringLookup.GetString(14252) & spaceName
                End If
            Next
        End If

        ' Order of precedence: NameCheck wins and attaches NamesCount instead of all spaces, then
        ' the single-name case, then OK. Unfiltered names always give a warning. Only the OK row
        ' leaves the status untouched.
        If namesFiltered Then
            If NameCheck Then
                AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESNAMES,
                                     My.Resources.RESULT_AUTO_SPACESNAMES_ERROR2 & namesText,
                                     My.Resources.INFO_AUTO_SPACESNAMES,
                                     My.Resources.warn_s, My.Resources.wall_edit_32, True, NamesCount, filteredNamesResults)
                SetStatus(LoadPhase.Warning)
            ElseIf singleName Then
                AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESNAMES,
                                     My.Resources.RESULT_AUTO_SPACESNAMES_ERROR3 & namesText,
                                     My.Resources.INFO_AUTO_SPACESNAMES,
                                     My.Resources.warn_s, My.Resources.wall_edit_32, True, iLabelledElements, filteredNamesResults)
                SetStatus(LoadPhase.Warning)
            Else
                AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESNAMES,
                                     My.Resources.RESULT_AUTO_SPACESNAMES_OK & namesText,
                                     My.Resources.INFO_AUTO_SPACESNAMES,
                                     My.Resources.ok_s, My.Resources.wall_edit_32, True, iLabelledElements, filteredNamesResults)
            End If
        Else
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SPACESNAMES,
                                 My.Resources.RESULT_AUTO_SPACESNAMES_ERROR & namesText,
                                 My.Resources.INFO_AUTO_SPACESNAMES,
                                 My.Resources.warn_s, My.Resources.wall_edit_32, True, iLabelledElements, filteredNamesResults)
            SetStatus(LoadPhase.Warning)
        End If

        ' Auto 4 - Overlaps between Spaces
        Dim spaceColumn As ColumnBase = Nothing
        Dim myResultOverlapsVolRows As New RowViewCollection
        ' The overlap column is optional: it is read only if the table contains it, and without it
        ' the method returns before any overlap row is added.
        If spaceTable.Columns.Contains(ResourceStrings.StringLookup.GetString(14260)) Then
            spaceColumn = spaceTable.Columns(ResourceStrings.StringLookup.GetString(14260))
        End If
        ' Unlike the first column, this second column is not checked with Contains here; the loop
        ' tests it for Nothing before reading it.
        Dim SECOND_COLUMN_LABELLING_COLUMN_Base As ColumnBase = spaceTable.Columns(ResourceStrings.StringLookup.GetString(14054))

        If spaceColumn Is Nothing Then
            Return
        End If

        Dim HasOverlaps As Boolean = False
        ' A space is listed as overlapping when its first boolean reads True and the second column
        ' is missing, unreadable or False. If the second column reads True, the space is not
        ' listed, and a first value that is unreadable or False never lists it.
        For Each irowElement As RowView In iLabelledElements
            Dim ColumnValue As BooleanValue = Nothing
            If irowElement.ModelRow.Helper.TryGetBooleanValue(spaceColumn, ColumnValue) Then
                If ColumnValue.Value Then
                    Dim ColumnValueOverlaps As BooleanValue = Nothing
                    If SECOND_COLUMN_LABELLING_COLUMN_Base IsNot Nothing AndAlso irowElement.ModelRow.Helper.TryGetBooleanValue(SECOND_COLUMN_LABELLING_COLUMN_Base, ColumnValueOverlaps) Then
                        If Not ColumnValueOverlaps.Value Then
                            HasOverlaps = True
                            myResultOverlapsVolRows.Add(irowElement)
                        End If
                    Else
                        HasOverlaps = True
                        myResultOverlapsVolRows.Add(irowElement)
                    End If
                End If
            End If
        Next

        ' The warning row carries only the listed spaces, while the OK row carries all classified
        ' spaces.
        If HasOverlaps Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_OVERLAPSPACES,
                                My.Resources.RESULT_AUTO_OVERLAPSPACES_ERROR,
                                My.Resources.INFO_AUTO_OVERLAPSPACES, My.Resources.warn_s, My.Resources.window_32, True, myResultOverlapsVolRows, Nothing)
            SetStatus(LoadPhase.Warning)
        Else
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_OVERLAPSPACES,
                                My.Resources.RESULT_AUTO_OVERLAPSPACES_OK,
                                My.Resources.INFO_AUTO_OVERLAPSPACES, My.Resources.ok_s, My.Resources.model_clean_32, True, iLabelledElements, Nothing)
        End If

    End Sub

End Class
