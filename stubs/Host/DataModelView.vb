' Stand-in for the host's SDK: model views over the data cube. Classifications are kept on the
' model's rows and columns, so a reloaded view keeps them.

Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry

Namespace Belritro.Simplebim.Developer.Core.DataCube.DataModelView

    Public Class ModelView
        Public ReadOnly Property Model As Model
        Public ReadOnly Property InScopeTables As New KeyedList(Of TableView)
        Public ReadOnly Property FilteredInTables As New KeyedList(Of TableView)

        ''' <summary>
        ''' (Re)builds the view: every table of the model in scope and filtered in, with all its
        ''' rows and columns.
        ''' </summary>
        Public Sub Load(model As Model)
            _Model = model
            InScopeTables.Clear()
            FilteredInTables.Clear()
            For Each table In model.Tables
                InScopeTables.Add(New TableView(table))
            Next
            FilteredInTables.AddRange(InScopeTables)
        End Sub
    End Class

    Public Class TableView
        Implements IKeyedItem

        Friend Sub New(table As Table)
            ModelTable = table
            RowClassifications = New RowClassificationCollection(Me)
            For Each column In table.Columns
                InScopeColumns.Add(New ColumnView(column))
            Next
            For Each row In table.Rows
                InScopeRows.Add(New RowView(Me, row))
            Next
            FilteredInColumns.AddRange(InScopeColumns)
            FilteredInRows.AddRange(InScopeRows)
        End Sub

        Public ReadOnly Property ModelTable As Table
        Public ReadOnly Property InScopeRows As New RowViewCollection
        Public ReadOnly Property FilteredInRows As New RowViewCollection
        Public ReadOnly Property InScopeColumns As New KeyedList(Of ColumnView)
        Public ReadOnly Property FilteredInColumns As New KeyedList(Of ColumnView)
        Public ReadOnly Property RowClassifications As RowClassificationCollection
        Public ReadOnly Property ColumnClassifications As New ColumnClassificationCollection

        Public Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return ModelTable.Matches(key)
        End Function
    End Class

    Public Class ColumnView
        Implements IKeyedItem

        Friend Sub New(column As ColumnBase)
            ModelColumn = column
        End Sub

        Public ReadOnly Property ModelColumn As ColumnBase

        Public ReadOnly Property Key As String
            Get
                Return ModelColumn.Key
            End Get
        End Property

        Public Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return ModelColumn.Matches(key)
        End Function
    End Class

    Public Class RowView
        Friend Sub New(table As TableView, row As Row)
            Me.Table = table
            Me.Row = row
        End Sub

        Public ReadOnly Property Table As TableView
        Public ReadOnly Property Row As Row

        Public ReadOnly Property ModelRow As Row
            Get
                Return Row
            End Get
        End Property

        Public ReadOnly Property HasReferenceGeometry As Boolean
            Get
                Return Row.Geometry IsNot Nothing
            End Get
        End Property

        Public Function TryGetAppearance3DTransparency(ByRef transparency As Transparency) As Boolean
            If Row.Geometry Is Nothing Then Return False
            transparency = New Transparency(Row.Geometry.Transparency)
            Return True
        End Function
    End Class

    Public Class RowViewCollection
        Inherits List(Of RowView)

        Public Sub New()
        End Sub

        Public Sub New(rows As IEnumerable(Of RowView))
            MyBase.New(rows)
        End Sub
    End Class

    ''' <summary>
    ''' A table view's row classifications, kept on the model's rows.
    ''' </summary>
    Public Class RowClassificationCollection
        Private ReadOnly _table As TableView

        Friend Sub New(table As TableView)
            _table = table
        End Sub

        Public Sub Add(classification As ClassificationBase, rows As IEnumerable(Of RowView))
            For Each row In rows
                row.ModelRow.Classifications.Add(classification.Key)
            Next
        End Sub

        Public Function HasClassification(classification As ClassificationBase, row As RowView) As Boolean
            Return row.ModelRow.Classifications.Contains(classification.Key)
        End Function

        Public Function ClassifiedInScopeRows(classification As ClassificationBase) As RowViewCollection
            Return New RowViewCollection(_table.InScopeRows.Where(Function(r) HasClassification(classification, r)))
        End Function

        Public Function HasClassifiedInScopeRows(classification As ClassificationBase) As Boolean
            Return _table.InScopeRows.Exists(Function(r) HasClassification(classification, r))
        End Function
    End Class

    ''' <summary>
    ''' A table view's column classifications, kept on the model's columns.
    ''' </summary>
    Public Class ColumnClassificationCollection
        Public Sub Add(classification As ClassificationBase, column As ColumnView)
            column.ModelColumn.Classifications.Add(classification.Key)
        End Sub
    End Class

    Public Class RowViewClassificationEventArgs
        Inherits EventArgs
    End Class

    Public Class ColumnViewClassificationEventArgs
        Inherits EventArgs
    End Class

End Namespace
