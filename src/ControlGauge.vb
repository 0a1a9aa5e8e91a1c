' Shows on a radial gauge what percentage of a numeric column's total the currently selected rows
' make up. Dropping a decimal, integer or measure column onto the gauge stores that column's
' identity and its table's identity, then computes the total once. After that, each row-selection
' change from the model player sums the same column over the selected rows and sets the gauge to
' that sum divided by the total, times 100. Cells are read through one helper that turns decimal,
' integer and measure cells into Double.
Imports Belritro.Simplebim.Developer.Desktop
Imports Belritro.Simplebim.Developer.Core
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Desktop.Players
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel

Public Class ControlGauge

    ''' <summary>
    ''' Its RowViewSelectionChanged event is what moves the gauge.
    ''' </summary>
    Private WithEvents _modelPlayer As SingleModelPlayer
    Private _model As DataModel.Model

    Private WithEvents _modelview As DataModelView.ModelView

    Private _isUpdating As Boolean = True

    ''' <summary>
    ''' Set when the control has been detached from the model
    ''' </summary>
    Friend _suspended As Boolean = False

    ''' <summary>
    ''' Denominator of the gauge percentage, set to zero and rebuilt on each CalculateTotalValue
    ''' call.
    ''' </summary>
    Private _totalValue As Double

    ''' <summary>
    ''' Identity of the dropped column; its Key finds the matching column in each table. Until a
    ''' drop it is Nothing, and the selection handler then leaves the gauge unchanged.
    ''' </summary>
    Private _measure As IdentityBase
    ''' <summary>
    ''' Identity of the dropped column's table, used to limit both the total and the selected sum to
    ''' that table.
    ''' </summary>
    Private _root As IdentityBase

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal modelPlayer As SingleModelPlayer)

        InitializeComponent()

        'RegisterEventHandlers
        _modelPlayer = modelPlayer
        _model = modelPlayer.ActiveModel
        _modelview = _modelPlayer.ActiveModelView.ModelView

        _isUpdating = False

    End Sub

    Friend Sub ValidateSuspended()
        If _suspended Then

        End If
        Return
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing unhooks their handlers, so later selection changes
    ''' no longer reach this control.
    ''' </summary>
    Friend Sub DetachFromModel()

        _modelPlayer = Nothing
        _model = Nothing
        _modelview = Nothing


        _suspended = True
    End Sub


    Private Sub _modelPlayer_RowViewSelectionChanged(sender As SingleModelPlayer, e As RowViewSelectionChangedEventArgs) Handles _modelPlayer.RowViewSelectionChanged
        ' Wraps the event's selection so it can be counted and iterated as row views.
        Dim rowViews As DataModelView.RowViewCollection = New DataModelView.RowViewCollection(e.Selection)
        Dim selectedValue As Double = 0
        If Not _measure Is Nothing Then
            Dim table As Table = Nothing
            If Not _root Is Nothing Then
                table = _model.Tables.Item(_root)
            End If

            If rowViews.Count > 0 AndAlso Not _measure Is Nothing Then
                For Each rowView As DataModelView.RowView In rowViews
                    Dim column As ColumnBase = Nothing

                    ' When the root table was found, rows of other tables are skipped; when it was
                    ' not, rows of every table count.
                    If table Is Nothing OrElse rowView.ModelRow.Table Is table Then
                        Dim outputValue As Double = 0
                        column = rowView.Table.ModelTable.Columns.Item(_measure.Key)

                        If column IsNot Nothing Then

                            ' Cells that are empty or not numeric add nothing to the sum.
                            If TryGetDoubleValue(column, rowView.ModelRow, outputValue) Then
                                selectedValue += outputValue
                            End If
                        End If
                    End If

                Next

                ' Example: total 200, selected rows holding 30 and 20 give 50 / 200 * 100 = 25.
                UltraRadialGauge.Value = (selectedValue / _totalValue * 100)


            End If

        End If

    End Sub

#Region "total value for gauge"

    Private Sub CalculateTotalValue()

        'Loop through all tables to find the measure
        'if a table is selected it's own table:
        Dim table As DataModelView.TableView = Nothing
        ' With a root in scope, every row of that table's model is summed, filtered or not;
        ' otherwise the else branch sums only filtered-in rows of filtered-in tables.
        If Not (_root Is Nothing) Then
            table = _modelview.InScopeTables.Item(_root)
        End If

        _totalValue = 0

        If Not (table Is Nothing) Then
            Dim column As DataModel.ColumnBase = Nothing

            column = table.ModelTable.Columns.Item(_measure.Key)
            If Not (column Is Nothing) Then

                For Each row As Row In table.ModelTable.Rows
                    Dim outputValue As Double = 0

                    If TryGetDoubleValue(column, row, outputValue) Then
                        _totalValue = _totalValue + outputValue
                    End If
                Next


            End If

        Else

            For Each child As DataModelView.TableView In _modelview.FilteredInTables
                For Each rowItem As DataModelView.RowView In child.FilteredInRows

                    Dim secondColumn As ColumnBase = Nothing
                    ' Tables without a column for the measure key give Nothing here and are passed
                    ' over.
                    secondColumn = rowItem.Table.ModelTable.Columns.Item(_measure.Key)
                    If secondColumn IsNot Nothing Then
                        Dim outputValue As Double = 0
                        If TryGetDoubleValue(secondColumn, rowItem.ModelRow, outputValue) Then
                            _totalValue = _totalValue + outputValue
                        End If
                    End If

                Next
            Next

        End If

    End Sub
#End Region


#Region "trying to retrieve values "
    ''' <summary>
    ''' Sets value and returns True only when the helper reads a cell of the column's own type; any
    ''' other column type, or a failed read, returns False and leaves value as it was.
    ''' </summary>
    Private Function TryGetDoubleValue(column As ColumnBase, row As Row, ByRef value As Double) As Boolean

        Select Case column.ColumnType
            Case DataModel.Columns.ColumnType.Decimal
                Dim outputValue As DoubleValue = Nothing
                If row.Helper.TryGetDoubleValue(column.Key, outputValue) Then

                    value = outputValue.Value

                    Return True
                End If
                Exit Select
            Case DataModel.Columns.ColumnType.Integer
                Dim outputValue As DataModel.CellValues.IntegerValue = Nothing
                If row.Helper.TryGetIntegerValue(column.Key, outputValue) Then
                    value = outputValue.Value
                    Return True
                End If
                Exit Select
            Case DataModel.Columns.ColumnType.Measure
                Dim outputValue As MeasureValue = Nothing
                If row.Helper.TryGetMeasureValue(column.Key, outputValue) Then

                    value = outputValue.Value
                    Return True
                End If
                Exit Select
            Case Else
                Exit Select
        End Select

        Return False
    End Function
#End Region

#Region "drag drop from column (not from modellist)"
    Private Sub Gauge_DragEnter(sender As Object, e As DragEventArgs) Handles UltraRadialGauge.DragEnter
        ' Every drag over the gauge is shown as linkable; the drop handler decides what is kept.
        e.Effect = DragDropEffects.Link
        Return
    End Sub

    Private Sub Gauge_DragDrop(sender As Object, e As DragEventArgs) Handles UltraRadialGauge.DragDrop

        Dim wrapper As DragDropWrapper = SingleModelPlayer.GetDragDropWrapper(e.Data)

        If wrapper.HasColumn Then
            ' Drops of non-numeric columns are ignored, keeping the previous measure and total.
            If wrapper.Column.ColumnType = DataModel.Columns.ColumnType.Decimal OrElse
            wrapper.Column.ColumnType = DataModel.Columns.ColumnType.Integer OrElse
            wrapper.Column.ColumnType = DataModel.Columns.ColumnType.Measure Then

                _measure = wrapper.Column.Identities.SourceIdentity

                _root = wrapper.Column.Table.Identities.SourceIdentity
                ' The total is computed only here, so the gauge shows the new measure from the
                ' next selection change on.
                CalculateTotalValue()
            End If

        End If
    End Sub

#End Region

End Class
