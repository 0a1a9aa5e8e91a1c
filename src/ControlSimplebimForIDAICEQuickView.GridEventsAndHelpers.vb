' Helpers and event handlers for the quick-view control. They collect the rows that
' GetClassifiedRows returns for a table view and split them by string value or by boolean flag.
' They also drive the results grid's hover tooltips, cell-click selection and cell-button image
' capture, export to PDF, and add a calculated transparency column to the model. Results-grid rows
' are tied to model data through _rowContexts, keyed by each grid row's underlying UltraDataRow;
' the tooltip, selection, capture and export paths all read or write that map. Two hover fields
' let the tooltip be rebuilt only when the pointer reaches a new cell.
#Region "Imports"

Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.Columns
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.DataCube.Query
Imports Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolTip

#End Region

Partial Public Class ControlSimplebimForIDAICEQuickView
    Inherits UserControl

#Region "Fields"

    ''' <summary>
    ''' Row and column under the pointer at the last mouse move. Comparing against them lets
    ''' OnGridMouseMove skip work while the pointer stays in one cell.
    ''' </summary>
    Private _lastHoveredRow As UltraGridRow
    Private _lastHoveredColumn As UltraGridColumn

#End Region


#Region "Control Events"

#Region "Data Grid"

    ''' <summary>
    ''' Which classification a row is tested against depends on _isRefreshPending: _classification
    ''' while a refresh is pending, _fallbackClassification otherwise. A row with neither
    ''' classification in its case returns False.
    ''' </summary>
    Private Function PassesFilter(row As RowView) As Boolean

        If Me._isRefreshPending Then

            If row.Table.RowClassifications.HasClassification(Me._classification, row) Then
                Return True
            End If

        Else

            If row.Table.RowClassifications.HasClassification(Me._fallbackClassification, row) Then
                Return True
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True at the first row whose "NotCorrectlyMeasured" value is read as a boolean and is
    ''' True. A table without that column, or an empty row collection, gives False.
    ''' </summary>
    Private Function HasCheckedRows(table As TableView, rows As RowViewCollection) As Boolean

        Dim booleanValue As BooleanValue = Nothing
        ' The column is looked up on the underlying model table, so it is found even when the view
        ' does not show it.
        Dim column As ColumnBase = table.ModelTable.Columns("NotCorrectlyMeasured")

        If column Is Nothing Then
            Return False
        End If

        For Each row As RowView In rows

            ' A row whose cell cannot be read as a boolean counts as unchecked.
            If row.ModelRow.Helper.TryGetBooleanValue(column, booleanValue) AndAlso booleanValue.Value Then
                Return True
            End If

        Next
        Return False

    End Function
#End Region

#Region "Combo Fieldlist"

    ''' <summary>
    ''' Builds prefix followed by each entry and a separator. For example, prefix "X: " with ["b",
    ''' "a"] gives "X: a / b / ", with the separator also after the last entry. A Nothing or empty
    ''' list gives an empty string without the prefix.
    ''' </summary>
    Private Function JoinSortedValues(prefix As String, fieldList As List(Of String)) As String

        Dim sValueAdd As String = String.Empty

        If fieldList IsNot Nothing AndAlso fieldList.Count > 0 Then

            ' List.Sort sorts the caller's list in place, so the caller sees it reordered
            ' afterwards.
            fieldList.Sort()
            sValueAdd = prefix
            Dim separator As String = " / "

            For Each fieldEntry As String In fieldList
                sValueAdd += fieldEntry & separator
            Next

        End If


        Return sValueAdd

    End Function

#End Region

#Region "Split Container"

    ''' <summary>
    ''' Adds each distinct string value of the column to summaryFieldList in first-seen order. Rows
    ''' with no readable string go to emptyRows. summaryFieldList and emptyRows must already exist.
    ''' The flag is only ever set to True, so the caller sets its starting value.
    ''' </summary>
    Private Function CollectValues(table As TableView, columnView As ColumnView, ByRef summaryFieldList As List(Of String),
                    ByRef containsEmptyFieldEntry As Boolean, ByRef emptyRows As RowViewCollection) As Boolean

        Dim tempRows As RowViewCollection = Nothing

        If columnView Is Nothing Then
            Return False
        End If
        ' The return value tests the list's final count, so entries the caller put in before the
        ' call also make it True.
        tempRows = GetClassifiedRows(table)
        Dim dataField As String

        For Each row As RowView In tempRows

            dataField = String.Empty

            ' A row counts as empty only when TryGetString fails. A stored empty string is added
            ' as a value of its own.
            If row.ModelRow.Helper.TryGetString(columnView.ModelColumn, dataField) Then
                If (Not summaryFieldList.Contains(dataField)) Then
                    summaryFieldList.Add(dataField)
                End If


            Else
                emptyRows.Add(row)

                containsEmptyFieldEntry = True
            End If

        Next

        If summaryFieldList.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Works like CollectValues, and additionally groups rows into dict by value. Grouping happens
    ''' only when both dict and scopeValues are supplied, and only for values listed in scopeValues.
    ''' Rows with other values still reach summaryFieldList but no bucket.
    ''' </summary>
    Private Function GroupRowsByValue(table As TableView, columnView As ColumnView, ByRef summaryFieldList As List(Of String),
                    ByRef containsEmptyFieldEntry As Boolean, ByRef emptyRows As RowViewCollection, scopeValues As List(Of String), ByRef dict As Dictionary(Of String, RowViewCollection)) As Boolean


        If columnView Is Nothing Then Return False
        Dim tempRows As RowViewCollection = GetClassifiedRows(table)


        Dim foundDict As Boolean = False

        ' When either is Nothing, the method still fills summaryFieldList and emptyRows and only
        ' skips grouping.
        If Not dict Is Nothing AndAlso Not scopeValues Is Nothing Then
            foundDict = True
        End If

        For Each row As RowView In tempRows
            Dim dataField As String = String.Empty

            If row.ModelRow.Helper.TryGetString(columnView.ModelColumn, dataField) Then
                If (Not summaryFieldList.Contains(dataField)) Then
                    summaryFieldList.Add(dataField)
                End If

                If foundDict Then
                    If scopeValues.Contains(dataField) Then
                        ' The first row with a value creates that value's collection, and later
                        ' rows append to it. Each key maps to every in-scope row holding that
                        ' value, in row order.
                        If dict.ContainsKey(dataField) Then
                            dict.Item(dataField).Add(row)
                        Else
                            Dim rows As New RowViewCollection
                            rows.Add(row)
                            dict.Add(dataField, rows)
                        End If
                    End If
                End If
            Else
                emptyRows.Add(row)

                containsEmptyFieldEntry = True
            End If

        Next

        If summaryFieldList.Count > 0 Then
            Return True
        End If

        Return False

    End Function


#End Region

#Region "Grid"

    ''' <summary>
    ''' Splits the classified rows into three caller-supplied collections by the column's boolean
    ''' value. A row that cannot be read as a boolean goes to emptyRows. Each found flag is set only
    ''' when at least one row lands in its collection and is never reset to False here.
    ''' </summary>
    Private Sub PartitionRowsByFlag(table As TableView, columnView As ColumnView, ByRef foundTrueEntry As Boolean,
                                        ByRef foundFalseEntry As Boolean, ByRef foundEmptyEntry As Boolean,
                                        ByRef trueRows As RowViewCollection, ByRef falseRows As RowViewCollection,
                                        ByRef emptyRows As RowViewCollection)

        ' With no column view, the collections and flags are left exactly as passed in.
        If columnView Is Nothing Then Return

        Dim tr As RowViewCollection = GetClassifiedRows(table)

        For Each row As RowView In tr

            Dim booleanValue As BooleanValue = Nothing
            If row.ModelRow.Helper.TryGetBooleanValue(columnView.ModelColumn, booleanValue) Then

                If booleanValue.Value Then
                    trueRows.Add(row)
                    foundTrueEntry = True
                Else
                    falseRows.Add(row)
                    foundFalseEntry = True
                End If

            Else
                emptyRows.Add(row)
                foundEmptyEntry = True

            End If
        Next
    End Sub

    Private Sub RefreshGrid()

        ' While _suspendUpdates is set, nothing is cleared, so the grid keeps its current rows.
        If _suspendUpdates Then
            Exit Sub
        End If


        ' The data source is emptied before the classifications are refreshed.
        dsResults.Rows.Clear()
        RefreshRowClassifications(True)
    End Sub
#End Region

#End Region

#Region "Control Events"

    Private Sub OnColumnClassificationChanged(sender As ModelView, e As ColumnViewClassificationEventArgs)


    End Sub

    Private Sub OnModelViewChanged(sender As ModelView, e As EventArgs)


    End Sub

    Private Sub OnRowClassificationChanged(sender As ModelView, e As RowViewClassificationEventArgs)
    End Sub

#End Region

#Region "PDF Creation"


    Private Sub OnExportPdfClick(sender As Object, e As EventArgs) Handles ugbuttonWritePDF.Click
        Dim pdfwriter As New PDFWriter
        ' The PDF writer receives the grid, the model player and _rowContexts, so it can use the
        ' same row-to-model links as the grid. Its state is cleared right after the export.
        pdfwriter.ExportToPdf(_mainTitle.Text, GetStatusImage(), ugPDFWriter, ugResults, _modelPlayer, _rowContexts)
        pdfwriter.ClearState()
    End Sub

#End Region

#Region "UG Results Mouse Enter"

    Private Sub OnGridMouseMove(sender As Object, e As MouseEventArgs) Handles ugResults.MouseMove


        'The grid sets the ToolTip
        Dim uiElement As UIElement = ugResults.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))

        ' The pointer is outside any layout element.
        If uiElement Is Nothing Then Exit Sub

        Dim row As UltraGridRow = CType(uiElement.GetContext(GetType(UltraGridRow)), UltraGridRow)

        ' On entering a different row, or leaving all rows, the remembered column is reset and any
        ' open tooltip is hidden. Hovering the same column in the new row then still counts as a
        ' new cell.
        If _lastHoveredRow IsNot row Then
            _lastHoveredRow = row
            _lastHoveredColumn = Nothing
            UltraToolTipManagerValidation.HideToolTip()
        End If

        If row Is Nothing Then Exit Sub

        Dim column As UltraGridColumn = CType(uiElement.GetContext(GetType(UltraGridColumn)), UltraGridColumn)

        'It is the same cell so don't reload the image.
        If _lastHoveredColumn Is column Then Exit Sub

        _lastHoveredColumn = column

        If column Is Nothing Then Exit Sub

        ' Only the bitmap column shows a tooltip. Moving onto any other column hides one that is
        ' open.
        If column.Key <> MyResultsConstants.RESULTS_BITMAP_COL_NAME Then
            UltraToolTipManagerValidation.HideToolTip()
            Exit Sub
        End If

        ' The context is looked up by the grid row's data source row, so sorting or grouping the
        ' grid keeps each thumbnail with its row; a row without a context or thumbnail shows no
        ' tooltip.
        If Not _rowContexts.ContainsKey(CType(row.ListObject, UltraDataRow)) Then Exit Sub

        Dim context As RowContext = Nothing
        context = _rowContexts(CType(row.ListObject, UltraDataRow))

        If context.Thumbnail Is Nothing Then Exit Sub

        ' The tooltip carries no title or image of its own. The thumbnail is embedded in the
        ' formatted text instead.
        Dim toolTipInfo As UltraToolTipInfo = New UltraToolTipInfo(String.Empty, ToolTipImage.None, ResourceStrings.StringLookup.GetString(15542), DefaultableBoolean.[True])

        toolTipInfo.ToolTipTextStyle = ToolTipTextStyle.Formatted

        ' The thumbnail is scaled to a height of 200 pixels with its width kept in proportion. A
        ' 400×200 image gives a ratio of 2 and so is shown at 400×200, while a 100×200 image is
        ' shown at 100×200.
        Dim ratio As Double = context.Thumbnail.Width / context.Thumbnail.Height

        ' The encoded PNG is placed between two looked-up strings, which form the formatted markup
        ' around the image data.
        toolTipInfo.ToolTipTextFormatted = ResourceStrings.StringLookup.GetString(15562) & EncodeImageData(New Bitmap(context.Thumbnail, New Size(CInt(ratio * 200), 200))) & ResourceStrings.StringLookup.GetString(15588)

        UltraToolTipManagerValidation.SetUltraToolTip(ugResults, toolTipInfo)
        UltraToolTipManagerValidation.ShowToolTip(ugResults)

    End Sub


    ''' <summary>
    ''' The bitmap as base64-encoded PNG data, the form in which the formatted tool tip text
    ''' carries an image.
    ''' </summary>
    Private Function EncodeImageData(image As Bitmap) As String
        ' The stream is disposed when the function returns. ToArray copies the bytes out first, so
        ' the string does not depend on the stream.
        Using stream As New System.IO.MemoryStream
            image.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            Return Convert.ToBase64String(stream.ToArray())
        End Using
    End Function

#End Region

#Region "Main Grid Clicked"

    Private Sub OnCellClickSelectRows(sender As Object, e As ClickCellEventArgs) Handles ugResults.ClickCell

        ' A row with a context selects its row views in the model player. A context whose RowViews
        ' is Nothing leaves the current selection as it is. A row without a context clears the
        ' selection with an empty collection.
        If Me._rowContexts.ContainsKey(CType(e.Cell.Row.ListObject, UltraDataRow)) Then

            If Me._rowContexts(CType(e.Cell.Row.ListObject, UltraDataRow)).RowViews IsNot Nothing Then
                _modelPlayer.SetRowViewSelection(Me._rowContexts(CType(e.Cell.Row.ListObject, UltraDataRow)).RowViews)
            End If

        Else
            _modelPlayer.SetRowViewSelection(New RowViewCollection)
        End If


    End Sub

#End Region


#Region "Sending Identifiers to SimplebimEditor"


    Private Sub CaptureCellImage(sender As Object, e As CellEventArgs) Handles ugResults.ClickCellButton

        ' Only the button of the bitmap column is handled. Buttons in other columns do nothing.
        Select Case e.Cell.Column.Key
            Case MyResultsConstants.RESULTS_BITMAP_COL_NAME

                Dim message As New MetadataCollection

                ' The message holds a single "VWImage" item with an empty value. Its key alone is
                ' what is sent.
                message.SetItem("VWImage", String.Empty)

                _modelPlayer.SendMessage(message)

                ' The clipboard is read after the message is sent; if it holds no bitmap, the
                ' row keeps its previous thumbnail. A row without a context keeps none.
                Dim iData As IDataObject = Clipboard.GetDataObject()

                If iData.GetDataPresent(GetType(Bitmap)) AndAlso Me._rowContexts.ContainsKey(CType(e.Cell.Row.ListObject, UltraDataRow)) Then

                    Dim map As Bitmap = CType(iData.GetData(GetType(Bitmap)), Bitmap)
                    Me._rowContexts(CType(e.Cell.Row.ListObject, UltraDataRow)).Thumbnail = map
                End If
        End Select


    End Sub

#End Region
#Region "Add Reference Geometry to Model"

    ''' <summary>
    ''' Makes sure the "Columns" table has an "AppearanceTransparency" column. When the column is
    ''' missing and the cube has an "IDA" identification source, a new identity and column are
    ''' created. The column is filled once, from each row's 3D transparency.
    ''' </summary>
    Private Sub BuildTransparencyColumn(m As ModelView)

        With m
            ' Add calculated transparency property
            Dim transparencyColumn As ColumnView = Nothing

            Dim tableView As TableView = m.InScopeTables("Columns")

            If tableView Is Nothing Then Exit Sub

            transparencyColumn = tableView.InScopeColumns("AppearanceTransparency")

            If transparencyColumn Is Nothing Then

                Dim identificationSource As IdentificationSource = Nothing

                ' Without the "IDA" source no column is created, and the method returns at the
                ' check below.
                If _dataModel.Cube.IdentificationSources.TryGetValue("IDA", identificationSource) Then

                    Dim precalculatedTransparencyProperty As SemanticIdentity = _dataModel.Cube.Identities.Add("AppearanceTransparency", "IDA", "Semitransparent", identificationSource)
                    precalculatedTransparencyProperty.Metadata.SetItem("en", "Semi-transparent flag")

                    tableView.ModelTable.Columns.Add(precalculatedTransparencyProperty, ColumnType.VariationColumn)

                    ' After the reload, the table view and column are looked up again from m, so
                    ' the new column is found in the reloaded scope.
                    _modelPlayer.ReloadActiveModelView(False, True)

                    tableView = m.InScopeTables("Columns")

                    transparencyColumn = tableView.InScopeColumns(precalculatedTransparencyProperty)

                End If

            End If

            If tableView Is Nothing Then Exit Sub

            ' A column that already holds values is left alone, so repeated calls write nothing
            ' after the first fill.
            If transparencyColumn Is Nothing OrElse transparencyColumn.ModelColumn.HasValues Then Exit Sub

            For Each row As RowView In tableView.InScopeRows
                ' Rows without reference geometry, or whose transparency cannot be read, get no
                ' cell in this column.
                If row.HasReferenceGeometry Then
                    Dim transparency As Transparency = Nothing
                    If row.TryGetAppearance3DTransparency(transparency) AndAlso transparencyColumn IsNot Nothing Then
                        ' Any transparency below 1.0 marks the row True. For example, 0.5 gives
                        ' True and 1.0 gives False.
                        If transparency.Value < 1.0 Then

                            row.ModelRow.Cells.Add(transparencyColumn.Key, True)

                        Else

                            row.ModelRow.Cells.Add(transparencyColumn.Key, False)

                        End If
                    End If
                End If


            Next

        End With

    End Sub

#End Region


#Region "Filtering"

    ''' <summary>
    ''' True only when the "VisualObjects" reference can be read and yields at least one row. A
    ''' failed read or an empty collection gives False.
    ''' </summary>
    Private Function HasReferencedRows(row As RowView) As Boolean
        Dim ref As RowCollection = Nothing
        If row.ModelRow.Helper.TryGetReferencedRows("VisualObjects", ref) Then
            If ref.Count > 0 Then

                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Checks whether a table, found by a looked-up name, exists and has a column, also found by a
    ''' looked-up name. A missing table gives False without checking the column.
    ''' </summary>
    Private Function TableHasColumn() As Boolean
        Dim table As Table = Nothing
        table = _dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(13894))

        If table Is Nothing Then
            Return False
        End If

        If table.Columns(ResourceStrings.StringLookup.GetString(15856)) IsNot Nothing Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Like TableHasColumn, but always checks for the "NotCorrectlyMeasured" column.
    ''' </summary>
    Private Function HasDefaultColumn() As Boolean
        Dim table As Table = Nothing
        table = _dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(13866))

        If table Is Nothing Then
            Return False
        End If

        If table.Columns("NotCorrectlyMeasured") IsNot Nothing Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The column must exist and already hold values. An existing but empty column gives False.
    ''' </summary>
    Private Function HasColumnValues() As Boolean
        Dim table As Table = Nothing
        table = _dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(13924))

        If table Is Nothing Then
            Return False
        End If

        Dim column As ColumnBase = Nothing
        column = table.Columns(ResourceStrings.StringLookup.GetString(15082))

        If column IsNot Nothing AndAlso column.HasValues Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Adds a True cell for the looked-up column to every row of the looked-up table. When the
    ''' column is absent, nothing is written.
    ''' </summary>
    Private Sub FillColumnDefaults()
        Dim table As Table = Nothing
        Dim column As ColumnBase = Nothing

        table = _dataModel.Tables.Item(ResourceStrings.StringLookup.GetString(15332))
        column = table.Columns(ResourceStrings.StringLookup.GetString(15880))

        If column IsNot Nothing Then
            For Each row As Row In table.Rows
                row.Cells.Add(column.Key, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first in-scope table that has classified in-scope rows under _classification.
    ''' No such table, or no tables at all, gives False.
    ''' </summary>
    Private Function HasClassifiedRows() As Boolean
        For Each tableView As TableView In _modelView.InScopeTables
            If tableView.RowClassifications.HasClassifiedInScopeRows(_classification) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Function CountRows(table As TableView) As Integer
        Return GetClassifiedRows(table).Count
    End Function

    ''' <summary>
    ''' Adds one row to the data source, setting one column to value and another to an empty string.
    ''' The new row's index is recorded in _excludedRowIndexes.
    ''' </summary>
    Private Sub AddRow(ByRef dataSource As UltraDataSource, value As String)
        Dim dataRow As UltraDataRow = dataSource.Rows.Add()
        dataRow(ResourceStrings.StringLookup.GetString(13162)) = value
        dataRow(ResourceStrings.StringLookup.GetString(13180)) = String.Empty

        _excludedRowIndexes.Add(dataRow.Index)
    End Sub

#End Region

End Class
