' Runs a fixed sequence of checks on the in-scope view of one data model table and writes one
' result row per check into the given UltraDataSource. The classified rows of that table feed
' every later check: a value check through CollectValues, a three-way split through
' PartitionRowsByFlag, and a walk through referenced rows. Each check may lower the load status
' through SetStatus, and a Stopped outcome ends the method early so that no later check is
' reported. The shared _dataModel and _modelView fields must be populated before this is called.
Imports Infragistics.Win.UltraWinDataSource
Imports Belritro.Simplebim.Developer.Core.DataCube.Query
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Partial Public Class ControlSimplebimForIDAICEQuickView
    Inherits System.Windows.Forms.UserControl

#Region "private variables"
#End Region

#Region "Walls"

    ''' <summary>
    ''' After a header row, m receives quick-view rows in this order: rows found, construction
    ''' values, the external flag, then composite. Each row also carries a row collection, which is
    ''' the full classified set unless a check has a narrower set to show.
    ''' </summary>
    Private Sub CheckWallsAndReport(ByVal m As UltraDataSource)

        Dim wallRows As RowViewCollection = New RowViewCollection()

        AddRow(m, My.Resources.OBJECT_TYPE_WALLS)

        ' Both lookups index by key, so the table must exist in _dataModel and be in scope in
        ' _modelView; neither lookup is guarded here.
        Dim wallTable As Table = _dataModel.Tables(ResourceStrings.StringLookup.GetString(13866))
        Dim wallView As TableView = _modelView.InScopeTables(wallTable.Key)

        wallRows = GetClassifiedRows(wallView)

        ' Count is never negative, so this is the empty case. With nothing to check, a Stopped
        ' result is reported and every later check is skipped.
        If wallRows.Count <= 0 Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSFOUND, My.Resources.RESULT_AUTO_WALLSFOUND_ERROR, My.Resources.INFO_AUTO_WALLSFOUND, My.Resources.stop_s, My.Resources.model_clean_32, True, wallRows, Nothing)
            SetStatus(LoadPhase.Stopped)
            Exit Sub
        End If

        AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSFOUND, My.Resources.RESULT_AUTO_WALLSFOUND_OK, My.Resources.INFO_AUTO_WALLSFOUND, My.Resources.ok_s, My.Resources.wall_32, True, wallRows, Nothing)

        ' Construction types
        Dim constructionFound As Boolean = False
        ' Both flags stay False unless CollectValues changes them. The branch chosen below depends
        ' only on these flags and constructionFound.
        Dim singleConstruction As Boolean = False
        Dim differentConstructions As Boolean = False
        Dim constructionRows As RowViewCollection = New RowViewCollection()
        Dim constructionNames As New List(Of String)
        Dim constructionText As String

        ' constructionFound is set only when CollectValues returns True. It may still
        ' have filled constructionNames, and those names are shown in any case.
        If CollectValues(wallView, wallView.FilteredInColumns(ResourceStrings.StringLookup.GetString(14348)), constructionNames, differentConstructions, constructionRows) Then
            constructionFound = True
            If constructionNames.Count = 1 Then
                singleConstruction = True
            End If
        End If

        constructionText = String.Empty

        ' With the names A and B, the text becomes the two prefix strings, then A, then the
        ' separator string, then B. With no names it stays empty, so the result texts below get no
        ' suffix.
        If constructionNames.Count > 0 Then
            constructionText = ResourceStrings.StringLookup.GetString(14246) & My.Resources.VALUES_FROM_MODEL
            Dim isFirst As Boolean = True
            For Each constructionName As String In constructionNames
                If isFirst Then
                    constructionText &= constructionName
                    isFirst = False
                Else
                    constructionText = constructionText & ResourceStrings.StringLookup.GetString(14252) & constructionName
                End If
            Next
        End If

        ' The branches are tested in order, so a differing result outranks a single value. Only
        ' the differing branch passes constructionRows instead of every wall row. A found result
        ' with several names and differentConstructions False reaches the OK branch.
        If Not constructionFound Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSCONSTYPE, My.Resources.RESULT_AUTO_WALLSCONSTYPE_ERROR & constructionText, My.Resources.INFO_AUTO_WALLSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, wallRows, constructionNames)
            SetStatus(LoadPhase.Warning)
        ElseIf differentConstructions Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSCONSTYPE, My.Resources.RESULT_AUTO_WALLSCONSTYPE_ERROR2 & constructionText, My.Resources.INFO_AUTO_WALLSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, constructionRows, constructionNames)
            SetStatus(LoadPhase.Warning)
        ElseIf singleConstruction Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSCONSTYPE, My.Resources.RESULT_AUTO_WALLSCONSTYPE_ERROR3 & constructionText, My.Resources.INFO_AUTO_WALLSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, wallRows, constructionNames)
            SetStatus(LoadPhase.Warning)
        Else
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLSCONSTYPE, My.Resources.RESULT_AUTO_WALLSCONSTYPE_OK & constructionText, My.Resources.INFO_AUTO_WALLSCONSTYPE, My.Resources.ok_s, My.Resources.wall_edit_32, True, wallRows, constructionNames)
        End If

        ' External walls
        Dim externalFound As Boolean = False
        Dim internalFound As Boolean = False
        Dim undefinedFound As Boolean = False
        Dim externalRows As RowViewCollection = New RowViewCollection()
        Dim internalRows As RowViewCollection = New RowViewCollection()
        Dim undefinedRows As RowViewCollection = New RowViewCollection()

        ' The three found flags stay False unless this call changes them. Only externalFound and
        ' internalFound pick the result below.
        PartitionRowsByFlag(wallView, wallView.FilteredInColumns(ResourceStrings.StringLookup.GetString(14428)), externalFound, internalFound, undefinedFound, externalRows, internalRows, undefinedRows)

        ' If both flags are set the result is OK, even when undefined rows also exist.
        ' undefinedRows is shown only in the final branch, where neither flag is set.
        If externalFound And internalFound Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLEXTERNAL, My.Resources.RESULT_AUTO_WALLEXTERNAL_OK, My.Resources.INFO_AUTO_WALLEXTERNAL, My.Resources.ok_s, My.Resources.wall_edit_32, True, wallRows, Nothing)
        ElseIf externalFound Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLEXTERNAL, My.Resources.RESULT_AUTO_WALLEXTERNAL_ERROR3, My.Resources.INFO_AUTO_WALLEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, wallRows, Nothing)
            SetStatus(LoadPhase.Warning)
        ElseIf internalFound Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLEXTERNAL, My.Resources.RESULT_AUTO_WALLEXTERNAL_ERROR2, My.Resources.INFO_AUTO_WALLEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, wallRows, Nothing)
            SetStatus(LoadPhase.Warning)
        Else
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLEXTERNAL, My.Resources.RESULT_AUTO_WALLEXTERNAL_ERROR, My.Resources.INFO_AUTO_WALLEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, undefinedRows, Nothing)
            SetStatus(LoadPhase.Warning)
        End If

        ' Composite walls
        Dim compositeFound As Boolean = False
        Dim compositeRows As RowViewCollection = New RowViewCollection()
        Dim layerName As String
        Dim layerRows As RowCollection

        ' A wall counts as composite when a chain of lookups matches. It goes from the wall's
        ' referenced row, to that row's referenced rows, to an item whose string matches, to its
        ' referenced rows from a given table, and finally to a single reference into another given
        ' table.
        For Each wallRow As RowView In wallRows
            Dim materialRow As Row = Nothing
            ' A wall that lacks either first reference is skipped, so it is treated as not
            ' composite rather than as an error.
            If Not wallRow.ModelRow.Helper.TryGetReferencedRow(ResourceStrings.StringLookup.GetString(14466), materialRow) Then
                Continue For
            End If

            Dim materialRows As RowCollection = Nothing
            If Not materialRow.Helper.TryGetReferencedRows(ResourceStrings.StringLookup.GetString(14530), materialRows) Then
                Continue For
            End If

            For Each materialItem As Row In materialRows
                layerName = String.Empty
                If materialItem.Helper.TryGetString(ResourceStrings.StringLookup.GetString(14624), layerName) Then
                    ' Only items whose string value, in upper case, equals the looked-up string
                    ' are followed further.
                    If layerName.ToUpper() = ResourceStrings.StringLookup.GetString(14722) Then
                        layerRows = Nothing
                        If materialItem.Helper.TryGetReferencedRows(ResourceStrings.StringLookup.GetString(14734), layerRows) Then
                            For Each layerRow As Row In layerRows
                                ' The table names are compared in upper case on both sides, so
                                ' letter case in the model does not affect the match.
                                If layerRow.Table.Name.ToUpper() = ResourceStrings.StringLookup.GetString(14794).ToUpper() Then
                                    Dim referencedRow As Row = Nothing
                                    If layerRow.Helper.TryGetReferencedRow(ResourceStrings.StringLookup.GetString(14838), referencedRow) Then
                                        If referencedRow.Table.Name.ToUpper() = ResourceStrings.StringLookup.GetString(14906).ToUpper() Then
                                            compositeFound = True
                                            compositeRows.Add(wallRow)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        Next

        ' One matching wall is enough to stop the run. Only the matched rows are attached, so the
        ' result points at the offending walls.
        If compositeFound Then
            AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLCOMPOSITE, My.Resources.RESULT_AUTO_WALLCOMPOSITE_ERROR, My.Resources.INFO_AUTO_WALLCOMPOSITE, My.Resources.stop_s, My.Resources.model_clean_32, True, compositeRows, Nothing)
            SetStatus(LoadPhase.Stopped)
            Exit Sub
        End If

        ' This is reached only when no wall matched the chain, so every classified row is attached
        ' to the OK result.
        AddQuickViewRow(m, My.Resources.REQUIREMENT_AUTO_WALLCOMPOSITE, My.Resources.RESULT_AUTO_WALLCOMPOSITE_OK, My.Resources.INFO_AUTO_WALLCOMPOSITE, My.Resources.ok_s, My.Resources.model_clean_32, True, wallRows, Nothing)

    End Sub

#End Region

End Class
