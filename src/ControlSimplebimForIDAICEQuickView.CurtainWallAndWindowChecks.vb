' Checks curtain walls and windows in the in-scope model view against quick-view requirements and
' writes the results into an UltraDataSource. Each check method adds a header row through AddRow
' and then one result row per requirement through AddQuickViewRow. Each result row carries an ok
' or warn icon and the row views behind the result, and SetStatus(LoadPhase.Warning) is called
' each time a warn row is added. Tables, columns and references are found by names from
' ResourceStrings.StringLookup, and model tables are matched to their in-scope TableView by Key.
' Neither check method reads anything the other one produces.
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Core.DataCube.Query
Imports Infragistics.Win.UltraWinDataSource

Partial Public Class ControlSimplebimForIDAICEQuickView
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Adds up to two requirement rows for curtain walls: one for the external flag and one for
  ''' transparency. It adds nothing at all, not even the header, when the curtain wall view table
  ''' has no classified rows.
  ''' </summary>
  Private Sub CheckCurtainWallRequirements(ByVal dataSource As Infragistics.Win.UltraWinDataSource.UltraDataSource)

    Dim rowViews As RowViewCollection

    rowViews = New RowViewCollection

    Dim curtainWallTable As Belritro.Simplebim.Developer.Core.DataCube.DataModel.Table
    curtainWallTable = Me._dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(14012))

    ' Item is looked up by the model table's Key, so the table name only has to match the data
    ' model and not the view.
    Dim viewTable As TableView = Me._modelView.InScopeTables.Item(curtainWallTable.Key)

    rowViews = GetClassifiedRows(viewTable)

    If Not HasClassifiedRows(viewTable) Then
      Exit Sub
    End If

    ' The header is added only after the empty check, so a model without curtain walls leaves no
    ' empty section behind.
    Call Me.AddRow(dataSource, My.Resources.OBJECT_TYPE_CURTAIN_WALLS)

    Dim externalSet As Boolean = False

    Dim externalValid As Boolean = False

    Dim externalMissing As Boolean = False

    Dim externalRowViews As RowViewCollection = New RowViewCollection

    Dim internalRowViews As RowViewCollection = New RowViewCollection

    Dim errorRowViews As RowViewCollection = New RowViewCollection

    ' Only the externalSet and externalValid results of this call are read below, together with
    ' externalRowViews and errorRowViews. The other outputs are filled but never used here.
    Call Me.PartitionRowsByFlag(viewTable, viewTable.FilteredInColumns.Item(ResourceStrings.StringLookup.GetString(14428)), externalSet, externalValid, externalMissing, externalRowViews, internalRowViews, errorRowViews)

    ' Picks one of four results. Set and valid is ok and lists externalRowViews. Set but not valid
    ' gives ERROR3. Valid but not set gives ERROR2. Neither gives ERROR. Every failing case lists
    ' errorRowViews.
    If externalSet OrElse externalValid Then
      If externalSet Then
        If externalValid Then
          Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL, My.Resources.RESULT_AUTO_CURTAINWALLSEXTERNAL_OK, My.Resources.INFO_AUTO_CURTAINWALLSEXTERNAL, My.Resources.ok_s, My.Resources.wall_edit_32, True, externalRowViews, Nothing)
        Else
          Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL, My.Resources.RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR3, My.Resources.INFO_AUTO_CURTAINWALLSEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, errorRowViews, Nothing)
          Call Me.SetStatus(LoadPhase.Warning)
        End If
      Else
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL, My.Resources.RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR2, My.Resources.INFO_AUTO_CURTAINWALLSEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, errorRowViews, Nothing)
        Call Me.SetStatus(LoadPhase.Warning)
      End If
    Else
      Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL, My.Resources.RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR, My.Resources.INFO_AUTO_CURTAINWALLSEXTERNAL, My.Resources.warn_s, My.Resources.wall_edit_32, True, errorRowViews, Nothing)
      Call Me.SetStatus(LoadPhase.Warning)
    End If

    Dim propertyTable As Belritro.Simplebim.Developer.Core.DataCube.DataModel.Table = Nothing

    Dim propertyViewTable As TableView = Nothing

    ' The transparency property table comes from _modelView.Model, while the curtain wall table
    ' comes from _dataModel. Both are mapped to the view through InScopeTables by Key.
    propertyTable = Me._modelView.Model.Tables.Item(ResourceStrings.StringLookup.GetString(14954))

    propertyViewTable = Me._modelView.InScopeTables.Item(propertyTable.Key)

    Dim column As ColumnBase

    column = propertyTable.Columns.Item(ResourceStrings.StringLookup.GetString(14984))

    ' rowViews is reused here and now holds the classified rows of the property view table, not
    ' the curtain wall table.
    rowViews = GetClassifiedRows(propertyViewTable)

    Dim curtainWallsAreTransparent As Boolean = False

    Dim transparencyEvaluated As Boolean = False

    Dim transparentRowViews As RowViewCollection = New RowViewCollection

    ' A missing transparency column skips the loop and produces the NOT_EVALUATED warning row.
    If column IsNot Nothing Then
      For Each curtainWallRowView As RowView In rowViews
        Dim booleanIsTransparent As BooleanValue = Nothing

        ' Rows without a readable boolean are ignored. A row counts as evaluated only when
        ' TryGetBooleanValue succeeds, whether the value is true or false.
        If curtainWallRowView.ModelRow.Helper.TryGetBooleanValue(column, booleanIsTransparent) Then
          If booleanIsTransparent.Value Then
            curtainWallsAreTransparent = True
            transparencyEvaluated = True
            transparentRowViews.Add(curtainWallRowView)
          Else
            transparencyEvaluated = True
          End If
        End If
      Next

      ' One transparent row is enough for an ok result. For example, with values true, false and
      ' unreadable, the result is ok and lists only the first row. With false, false and
      ' unreadable, it is ERROR. With three unreadable values, it is ERROR2.
      If transparencyEvaluated Then
        If curtainWallsAreTransparent Then
          Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.RESULT_AUTO_CURTAINWALLSTRANSPARENT_OK, My.Resources.INFO_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.ok_s, My.Resources.model_clean_32, True, transparentRowViews, Nothing)
        Else
          ' The failing cases list every row in rowViews, because there is no transparent row to
          ' point at.
          Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR, My.Resources.INFO_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.warn_s, My.Resources.window_32, True, rowViews, Nothing)
          Call Me.SetStatus(LoadPhase.Warning)
        End If
      Else
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR2, My.Resources.INFO_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.warn_s, My.Resources.window_32, True, rowViews, Nothing)
        Call Me.SetStatus(LoadPhase.Warning)
      End If
    Else
      Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT_NOT_EVALUATED, My.Resources.INFO_AUTO_CURTAINWALLSTRANSPARENT, My.Resources.warn_s, My.Resources.window_32, True, rowViews, Nothing)
      Call Me.SetStatus(LoadPhase.Warning)
    End If

  End Sub

  ''' <summary>
  ''' Runs four window checks in order: windows found, construction type, standalone and placement.
  ''' Unlike the curtain wall check, the header row is always added, even when no windows exist.
  ''' </summary>
  Private Sub CheckWindowRequirements(ByVal dataSource As Infragistics.Win.UltraWinDataSource.UltraDataSource)

    Dim windowsAreNotStandalone As Boolean = False

    Dim windowsAreMisplaced As Boolean = False

    Dim windowRowViews As RowViewCollection

    windowRowViews = New RowViewCollection

    Call Me.AddRow(dataSource, My.Resources.OBJECT_TYPE_WINDOWS)

    Dim windowTable As Belritro.Simplebim.Developer.Core.DataCube.DataModel.Table
    windowTable = Me._dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(13924))

    Dim viewTable As TableView = Me._modelView.InScopeTables.Item(windowTable.Key)

    Dim column As ColumnBase

    ' Either column may be Nothing. In that case the standalone or placement check adds no row at
    ' all, not even a warning.
    column = windowTable.Columns.Item(ResourceStrings.StringLookup.GetString(15082))

    Dim placementColumn As ColumnBase

    placementColumn = windowTable.Columns.Item(ResourceStrings.StringLookup.GetString(15126))

    windowRowViews = GetClassifiedRows(viewTable)

    ' With no classified windows, only the not-found warning is added and the method returns
    ' before the other three checks.
    If windowRowViews.Count > 0 Then
      Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSFOUND, My.Resources.RESULT_AUTO_WINDOWSFOUND_OK, My.Resources.INFO_AUTO_WINDOWSFOUND, My.Resources.ok_s, My.Resources.window_32, True, windowRowViews, Nothing)
    Else
      Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSFOUND, My.Resources.RESULT_AUTO_WINDOWSFOUND_ERROR, My.Resources.INFO_AUTO_WINDOWSFOUND, My.Resources.warn_s, My.Resources.model_clean_32, True, windowRowViews, Nothing)
      Call Me.SetStatus(LoadPhase.Warning)
      Exit Sub
    End If

    Dim constTypesFound As Boolean = False

    Dim constTypeHasOneValue As Boolean = False

    Dim constTypeHasErrors As Boolean = False

    Dim consTypeViews As RowViewCollection = New RowViewCollection

    Dim consTypes As List(Of String) = New List(Of String)

    ' CollectValues reports whether values were found, and fills consTypes, constTypeHasErrors and
    ' consTypeViews. A single collected value is flagged separately because it triggers its own
    ' result.
    If Me.CollectValues(viewTable, viewTable.FilteredInColumns.Item(ResourceStrings.StringLookup.GetString(14348)), consTypes, constTypeHasErrors, consTypeViews) Then
      constTypesFound = True
      If consTypes.Count = 1 Then
        constTypeHasOneValue = True
      End If
    End If

    Dim constTypesText As String

    constTypesText = String.Empty

    ' Builds the text appended to every construction type result. For example, the values A and B
    ' give the 14246 prefix, then VALUES_FROM_MODEL, then A, the 14252 separator and B. With no
    ' values the text stays empty.
    If consTypes.Count > 0 Then
      constTypesText = ResourceStrings.StringLookup.GetString(14246) & My.Resources.VALUES_FROM_MODEL

      Dim isFirst As Boolean = True

      For Each consTypeValue As String In consTypes
        If isFirst Then
          constTypesText &= consTypeValue
          isFirst = False
        Else
          constTypesText = constTypesText & ResourceStrings.StringLookup.GetString(14252) & consTypeValue
        End If
      Next
    End If

    ' Errors take priority over the single-value case. Only the error row lists consTypeViews,
    ' while the other rows list every window. When values are found with no errors and a count
    ' other than one, the result is ok.
    If constTypesFound Then
      If constTypeHasErrors Then
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSCONSTYPE, My.Resources.RESULT_AUTO_WINDOWSCONSTYPE_ERROR2 & constTypesText, My.Resources.INFO_AUTO_WINDOWSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, consTypeViews, consTypes)
        Call Me.SetStatus(LoadPhase.Warning)
      ElseIf constTypeHasOneValue Then
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSCONSTYPE, My.Resources.RESULT_AUTO_WINDOWSCONSTYPE_ERROR3 & constTypesText, My.Resources.INFO_AUTO_WINDOWSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, windowRowViews, consTypes)
        Call Me.SetStatus(LoadPhase.Warning)
      Else
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSCONSTYPE, My.Resources.RESULT_AUTO_WINDOWSCONSTYPE_OK & constTypesText, My.Resources.INFO_AUTO_WINDOWSCONSTYPE, My.Resources.ok_s, My.Resources.wall_edit_32, True, windowRowViews, consTypes)
      End If
    Else
      ' Reached when CollectValues returns False. constTypesText is still appended, so any values
      ' it placed in consTypes appear in the message.
      Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSCONSTYPE, My.Resources.RESULT_AUTO_WINDOWSCONSTYPE_ERROR & constTypesText, My.Resources.INFO_AUTO_WINDOWSCONSTYPE, My.Resources.warn_s, My.Resources.wall_edit_32, True, windowRowViews, consTypes)
      Call Me.SetStatus(LoadPhase.Warning)
    End If

    Dim standAloneErrorRowViews As RowViewCollection = New RowViewCollection

    ' A window is checked for being standalone only when its boolean flag reads true. Windows with
    ' a false or unreadable flag never fail this check.
    If column IsNot Nothing Then
      For Each windowRowView As RowView In windowRowViews
        Dim booleanIsSet As BooleanValue = Nothing

        If windowRowView.ModelRow.Helper.TryGetBooleanValue(column, booleanIsSet) Then
          If booleanIsSet.Value Then
            Dim referencedRows As RowCollection = Nothing

            ' Follows the named reference from the window row. A window whose reference cannot be
            ' read is not counted as an error.
            If windowRowView.ModelRow.Helper.TryGetReferencedRows(ResourceStrings.StringLookup.GetString(15176), referencedRows) Then
              For Each referencedRow As Row In referencedRows
                ' A referenced row passes only if its table's identities contain the curtain wall
                ' table name used in CheckCurtainWallRequirements. Any other referenced table
                ' marks the window as not standalone.
                If Not DirectCast(referencedRow.Table.Identities, ItemIdentityCollection).Contains(ResourceStrings.StringLookup.GetString(14012)) Then
                  windowsAreNotStandalone = True
                  standAloneErrorRowViews.Add(windowRowView)
                End If
              Next
            End If
          End If
        End If
      Next

      ' The ok row lists all windows, while the warning row lists only the windows that failed.
      If windowsAreNotStandalone Then
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSTANDALONE, My.Resources.RESULT_AUTO_WINDOWSTANDALONE_ERROR, My.Resources.INFO_AUTO_WINDOWSTANDALONE, My.Resources.warn_s, My.Resources.model_clean_32, True, standAloneErrorRowViews, Nothing)
        Call Me.SetStatus(LoadPhase.Warning)
      Else
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWSTANDALONE, My.Resources.RESULT_AUTO_WINDOWSTANDALONE_OK, My.Resources.INFO_AUTO_WINDOWSTANDALONE, My.Resources.ok_s, My.Resources.window_32, True, windowRowViews, Nothing)
      End If
    End If

    Dim placementErrorRowViews As RowViewCollection = New RowViewCollection

    If placementColumn IsNot Nothing Then
      For Each windowRowView As RowView In windowRowViews
        Dim booleanIsPlaced As BooleanValue = Nothing

        ' Only a readable false counts as misplaced. Windows with no readable placement value
        ' pass, so this check reports ok when no window has the value.
        If windowRowView.ModelRow.Helper.TryGetBooleanValue(placementColumn, booleanIsPlaced) AndAlso Not booleanIsPlaced.Value Then
          windowsAreMisplaced = True
          placementErrorRowViews.Add(windowRowView)
        End If
      Next

      ' As with the standalone check, the warning lists only the misplaced windows, and the ok row
      ' lists all classified windows.
      If windowsAreMisplaced Then
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWPLACEMENT, My.Resources.RESULT_AUTO_WINDOWPLACEMENT_ERROR, My.Resources.INFO_AUTO_WINDOWPLACEMENT, My.Resources.warn_s, My.Resources.model_clean_32, True, placementErrorRowViews, Nothing)
        Call Me.SetStatus(LoadPhase.Warning)
      Else
        Call Me.AddQuickViewRow(dataSource, My.Resources.REQUIREMENT_AUTO_WINDOWPLACEMENT, My.Resources.RESULT_AUTO_WINDOWPLACEMENT_OK, My.Resources.INFO_AUTO_WINDOWPLACEMENT, My.Resources.ok_s, My.Resources.window_32, True, windowRowViews, Nothing)
      End If
    End If

  End Sub
End Class
