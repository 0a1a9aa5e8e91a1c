' Runs quick-view checks on doors, building bodies and slabs. Each check adds a header row with
' AddRow and result rows with AddQuickViewRow to the given UltraDataSource. Each check finds its
' table in _dataModel by a looked-up name and takes the in-scope view from _modelView.
' GetClassifiedRows then narrows that view to classified rows, preferring _classification and
' falling back to _fallbackClassification. A failed check calls SetStatus, which moves the shared
' _currentStatus up toward Stop and changes the main title. UpdateStatusIcon and GetStatusImage
' turn that status into an image.
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Infragistics.Win.UltraWinDataSource

Partial Public Class ControlSimplebimForIDAICEQuickView
    Inherits UserControl

#Region "declarations"

#End Region

#Region "checks"

    ''' <summary>
    ''' Reports two results: whether any classified doors exist, and whether any flagged door
    ''' references a row from a table without a given identity. The second result is added only when
    ''' doors exist and the flag column is present.
    ''' </summary>
    Private Sub CheckDoors(ByVal m As UltraDataSource)

        Dim foundRows = False

        Dim inScopeRows = New DataModelView.RowViewCollection

        AddRow(m, My.Resources.OBJECT_TYPE_DOORS)

        'get tables
        Dim _tableDoors As DataModel.Table = _dataModel.Tables(ResourceStrings.StringLookup.GetString(13956))

        'DOORS
        Dim _tableDoorsView As DataModelView.TableView = _modelView.InScopeTables(_tableDoors.Key)

        ' This column is tested for Nothing only after the first result row is written, so a
        ' missing column still leaves the doors-found result in place.
        Dim doorFlagColumn As DataModel.ColumnBase = _tableDoors.Columns(ResourceStrings.StringLookup.GetString(15082))

        inScopeRows = GetClassifiedRows(_tableDoorsView)

        If inScopeRows.Count > 0 Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_DOORSFOUND, My.Resources.RESULT_AUTO_DOORSFOUND_OK, My.Resources.INFO_AUTO_DOORSFOUND, My.Resources.ok_s, My.Resources.door_32, True, inScopeRows, Nothing)

        Else

            ' With no doors, the warning result is shown and the overall status is raised, and the
            ' stand-alone check is skipped entirely.
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_DOORSFOUND, My.Resources.RESULT_AUTO_DOORSFOUND_ERROR, My.Resources.INFO_AUTO_DOORSFOUND, My.Resources.warn_s, My.Resources.model_clean_32, True, inScopeRows, Nothing)

            SetStatus(LoadPhase.Warning)

            Exit Sub

        End If

        Dim requirementOK = New DataModelView.RowViewCollection

        If doorFlagColumn Is Nothing Then

            Exit Sub

        End If

        For Each doorRowView In inScopeRows

            Dim flagValue As DataModel.CellValues.BooleanValue = Nothing

            ' Only doors whose flag cell reads as a boolean True are inspected; cells that cannot
            ' be read or hold False count as not flagged.
            If doorRowView.ModelRow.Helper.TryGetBooleanValue(doorFlagColumn, flagValue) AndAlso flagValue.Value Then

                Dim referencedRows As Query.RowCollection = Nothing

                ' Here the reference is fetched by column name, whereas
                ' ContainsIdentityInReferences resolves the column object before fetching the
                ' referenced rows.
                If doorRowView.ModelRow.Helper.TryGetReferencedRows(ResourceStrings.StringLookup.GetString(15176), referencedRows) Then

                    For Each referencedRow As DataModel.Row In referencedRows

                        ' A referenced row whose table lacks the identity marks the door. A door
                        ' with two such references is added to requirementOK twice, once per
                        ' reference.
                        If Not referencedRow.Table.Identities.Contains(ResourceStrings.StringLookup.GetString(14012)) Then

                            foundRows = True

                            requirementOK.Add(doorRowView)

                        End If

                    Next

                End If

            End If

        Next

        ' foundRows means at least one door was marked. The warning lists only those doors, while
        ' the OK result lists every in-scope door.
        If foundRows Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_DOORSTANDALONE, My.Resources.RESULT_AUTO_DOORSTANDALONE_ERROR, My.Resources.INFO_AUTO_DOORSTANDALONE, My.Resources.warn_s, My.Resources.model_clean_32, True, requirementOK, Nothing)

            SetStatus(LoadPhase.Warning)

        Else

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_DOORSTANDALONE, My.Resources.RESULT_AUTO_DOORSTANDALONE_OK, My.Resources.INFO_AUTO_DOORSTANDALONE, My.Resources.ok_s, My.Resources.door_32, True, inScopeRows, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Unlike CheckDoors, an empty table gives no early exit, and a failed result only shows an
    ''' info icon without touching the overall status.
    ''' </summary>
    Private Sub CheckBuildingBodies(ByVal m As UltraDataSource)

        Dim foundRows = False

        Dim inScopeRows = New DataModelView.RowViewCollection

        AddRow(m, My.Resources.BUILDING_BODIES)

        'get tables
        Dim _tableBuildings As DataModel.Table = _dataModel.Tables(ResourceStrings.StringLookup.GetString(13894))

        'BUILDINGS
        Dim _tableBldgsView As DataModelView.TableView = _modelView.InScopeTables(_tableBuildings.Key)

        Dim bodyColumn As DataModel.ColumnBase = _tableBuildings.Columns(ResourceStrings.StringLookup.GetString(14054))

        inScopeRows = GetClassifiedRows(_tableBldgsView)

        Dim requirementOK = New DataModelView.RowViewCollection

        ' Without this column the header row stands alone with no result row under it.
        If bodyColumn Is Nothing Then

            Exit Sub

        End If

        For Each buildingRowView In inScopeRows

            Dim bodyValue As DataModel.CellValues.BooleanValue = Nothing

            If buildingRowView.ModelRow.Helper.TryGetBooleanValue(bodyColumn, bodyValue) AndAlso bodyValue.Value Then

                foundRows = True

                requirementOK.Add(buildingRowView)

            End If

        Next

        ' Success lists only the buildings flagged True, while failure lists all classified
        ' buildings so they can be inspected.
        If foundRows Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_BUILDINGBODY, My.Resources.RESULT_AUTO_BUILDINGBODY_OK, My.Resources.INFO_AUTO_BUILDINGBODY, My.Resources.ok_s, My.Resources.door_32, True, requirementOK, Nothing)

        Else

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_BUILDINGBODY, My.Resources.RESULT_AUTO_BUILDINGBODY_ERROR, My.Resources.INFO_AUTO_BUILDINGBODY, My.Resources.info_s, My.Resources.model_clean_32, True, inScopeRows, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Walks the reference column depth first and returns True as soon as any directly or
    ''' indirectly referenced row belongs to a table carrying _semanticIdentity. A row whose table
    ''' lacks the reference column ends that branch with False.
    ''' </summary>
    Private Function ContainsIdentityInReferences(ByVal m As DataModel.Row) As Boolean

        Dim referencedRows As Query.RowCollection = Nothing

        Dim referenceColumn As DataModel.ColumnBase = Nothing

        If Not m.Table.Columns.Contains(ResourceStrings.StringLookup.GetString(15176)) Then

            Return False

        End If

        referenceColumn = m.Table.Columns(ResourceStrings.StringLookup.GetString(15176))

        If m.Helper.TryGetReferencedRows(referenceColumn, referencedRows) Then

            For Each referencedRow As DataModel.Row In referencedRows

                If referencedRow.Table.Identities.Contains(_semanticIdentity.Key) Then

                    Return True

                End If

                ' Recursing into the referenced row follows chains of references to any depth
                ' before moving to the next sibling.
                If ContainsIdentityInReferences(referencedRow) Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' Gives two results: whether classified slabs exist, then a type check. The type check passes
    ''' only when grouping succeeds, the required type is present, no rows are mixed and more than
    ''' one type exists.
    ''' </summary>
    Private Sub CheckSlabs(ByVal m As UltraDataSource)

        Dim inScopeRows = New DataModelView.RowViewCollection

        AddRow(m, My.Resources.OBJECT_TYPE_SLABS)

        'get tables
        Dim _tableSlabs As DataModel.Table = _dataModel.Tables(ResourceStrings.StringLookup.GetString(13984))

        'slabs
        Dim _tableSlabsView As DataModelView.TableView = _modelView.InScopeTables(_tableSlabs.Key)

        inScopeRows = GetClassifiedRows(_tableSlabsView)

        ' HasClassifiedRows repeats the lookup made by GetClassifiedRows just above, so both use
        ' the same classification or fallback.
        If Not HasClassifiedRows(_tableSlabsView) Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABSFOUND, My.Resources.RESULT_AUTO_SLABSFOUND_ERROR, My.Resources.INFO_AUTO_SLABSFOUND, My.Resources.warn_s, My.Resources.model_clean_32, True, inScopeRows, Nothing)

            SetStatus(LoadPhase.Warning)

            Exit Sub

        End If

        AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABSFOUND, My.Resources.RESULT_AUTO_SLABSFOUND_OK, My.Resources.INFO_AUTO_SLABSFOUND, My.Resources.ok_s, My.Resources.slab_32, True, inScopeRows, Nothing)

        Dim typesGrouped = False

        Dim singleType = False

        Dim mixedTypes = False

        Dim slabTypeColumn As DataModel.ColumnBase = Nothing

        Dim slabTypeColumnView As DataModelView.ColumnView = Nothing

        Dim requiredTypeFound = False

        ' The type column may be absent, or present but out of scope. In either case grouping is
        ' skipped and typesGrouped stays False.
        slabTypeColumn = _tableSlabs.Columns(ResourceStrings.StringLookup.GetString(15428))

        If slabTypeColumn IsNot Nothing Then

            slabTypeColumnView = _tableSlabsView.InScopeColumns(slabTypeColumn.Key)

        End If

        Dim slabTypes As New List(Of String)

        Dim mixedRows As New DataModelView.RowViewCollection

        Dim rowsByType As New Dictionary(Of String, DataModelView.RowViewCollection)

        Dim excludedValues As New List(Of String)

        excludedValues.Add(ResourceStrings.StringLookup.GetString(15482))

        ' GroupRowsByValue fills slabTypes, mixedTypes, mixedRows and rowsByType through its
        ' arguments, and its Boolean result decides typesGrouped.
        If slabTypeColumn IsNot Nothing AndAlso slabTypeColumnView IsNot Nothing AndAlso GroupRowsByValue(_tableSlabsView, slabTypeColumnView, slabTypes, mixedTypes, mixedRows, excludedValues, rowsByType) Then

            typesGrouped = True

            If slabTypes.Count = 1 Then

                singleType = True

            End If

            If slabTypes.Contains(ResourceStrings.StringLookup.GetString(15494)) Then

                requiredTypeFound = True

            End If

        End If

        ' The branches are tested in order, so the first failing condition wins. For example,
        ' types {required} give ERROR3 because a single type fails even when it is the required
        ' one, while types {required, other} with no mixed rows give OK.
        If Not typesGrouped Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABTYPE, My.Resources.RESULT_AUTO_SLABTYPE_ERROR, My.Resources.INFO_AUTO_SLABTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, inScopeRows, slabTypes)

            SetStatus(LoadPhase.Warning)

        ElseIf Not requiredTypeFound Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABTYPE, My.Resources.RESULT_AUTO_SLABTYPE_ERROR, My.Resources.INFO_AUTO_SLABTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, inScopeRows, slabTypes)

            SetStatus(LoadPhase.Warning)

        ElseIf mixedTypes Then

            ' Only the mixed rows are listed for this result, not every slab.
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABTYPE, My.Resources.RESULT_AUTO_SLABTYPE_ERROR2, My.Resources.INFO_AUTO_SLABTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, mixedRows, slabTypes)

            SetStatus(LoadPhase.Warning)

        ElseIf singleType Then

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABTYPE, My.Resources.RESULT_AUTO_SLABTYPE_ERROR3, My.Resources.INFO_AUTO_SLABTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, inScopeRows, slabTypes)

            SetStatus(LoadPhase.Warning)

        Else

            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_SLABTYPE, My.Resources.RESULT_AUTO_SLABTYPE_OK, My.Resources.INFO_AUTO_SLABTYPE, My.Resources.ok_s, My.Resources.wall_edit_32, True, inScopeRows, slabTypes)

        End If

    End Sub

#End Region

#Region "Status"

    ''' <summary>
    ''' Status only rises: Warning cannot replace Stop, Stop always applies, and any other value,
    ''' such as OK, matches no case and changes nothing.
    ''' </summary>
    Private Sub SetStatus(ByVal m As LoadPhase)

        Select Case m

            Case LoadPhase.Warning

                If _currentStatus = LoadPhase.Stop Then

                    Exit Sub

                End If

                _currentStatus = m

                _mainTitle.Text = My.Resources.MAIN_TITLE_WARNING

            Case LoadPhase.Stop

                'go stop
                _currentStatus = m

                _mainTitle.Text = My.Resources.MAIN_TITLE_STOP

        End Select

    End Sub

    ''' <summary>
    ''' Sets the icon from the status built up by SetStatus. A status that matches no case leaves
    ''' the current image as it is.
    ''' </summary>
    Private Sub UpdateStatusIcon()

        Select Case _currentStatus

            Case LoadPhase.Warning

                _statusIcon.Image = My.Resources.data_warn

                Exit Sub

            Case LoadPhase.Stop

                _statusIcon.Image = My.Resources.data_stop

                Exit Sub

            Case LoadPhase.OK

                _statusIcon.Image = My.Resources.data_ok

                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Uses the same mapping as UpdateStatusIcon but returns the image to the caller, giving
    ''' Nothing for a status that matches no case.
    ''' </summary>
    Private Function GetStatusImage() As Bitmap

        Select Case _currentStatus

            Case LoadPhase.OK

                GetStatusImage = My.Resources.data_ok

            Case LoadPhase.Stop

                GetStatusImage = My.Resources.data_stop

            Case LoadPhase.Warning

                GetStatusImage = My.Resources.data_warn

            Case Else

                GetStatusImage = Nothing

        End Select

    End Function

#End Region

#Region "filters"

    Private Function HasClassifiedRows(ByVal m As DataModelView.TableView) As Boolean

        Return GetClassifiedRows(m).Count > 0

    End Function

    ''' <summary>
    ''' Prefers the rows tagged with _classification. Only when those are empty does it return the
    ''' rows of _fallbackClassification, which may be empty too. The two sets are never merged.
    ''' </summary>
    Private Function GetClassifiedRows(ByVal m As DataModelView.TableView) _
        As DataModelView.RowViewCollection

        Dim result As New DataModelView.RowViewCollection

        result = m.RowClassifications.ClassifiedInScopeRows(_classification)

        If result.Count > 0 Then

            GetClassifiedRows = result

        Else

            GetClassifiedRows = m.RowClassifications.ClassifiedInScopeRows(_fallbackClassification)

        End If

    End Function

#End Region

End Class
