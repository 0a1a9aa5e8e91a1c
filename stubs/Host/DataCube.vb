' Stand-in for the host's SDK: the data cube (model, tables, columns, rows, cells, identities and
' classifications), kept in memory.

Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.Columns
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.DataCube.Query
Imports Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry

Namespace Belritro.Simplebim.Developer.Core

    ''' <summary>
    ''' An item that a KeyedList finds by a key.
    ''' </summary>
    Public Interface IKeyedItem
        Function Matches(key As String) As Boolean
    End Interface

    ''' <summary>
    ''' A list whose items are found by key or identity; a missing one gives Nothing.
    ''' </summary>
    Public Class KeyedList(Of T As IKeyedItem)
        Inherits List(Of T)

        Default Public Overloads ReadOnly Property Item(key As String) As T
            Get
                Return Find(Function(x) x.Matches(key))
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(identity As IdentityBase) As T
            Get
                Return Item(identity.Key)
            End Get
        End Property

        Public Overloads Function Contains(key As String) As Boolean
            Return Exists(Function(x) x.Matches(key))
        End Function
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube

    ''' <summary>
    ''' The model's identities, classifications and identification sources.
    ''' </summary>
    Public Class Cube
        Public ReadOnly Property Identities As New IdentityCollection
        Public ReadOnly Property Classifications As New KeyedList(Of ClassificationBase)
        Public ReadOnly Property IdentificationSources As New Dictionary(Of String, IdentificationSource)
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.Identification

    Public MustInherit Class IdentityBase
        Implements IKeyedItem

        Protected Sub New(key As String, name As String)
            Me.Key = key
            Me.Name = name
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Metadata As New MetadataCollection

        Public Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return Me.Key = key
        End Function
    End Class

    Public Class SemanticIdentity
        Inherits IdentityBase

        Public Sub New(key As String, group As String, name As String, source As IdentificationSource)
            MyBase.New(key, name)
            Me.Group = group
            Me.Source = source
        End Sub

        Public ReadOnly Property Group As String
        Public ReadOnly Property Source As IdentificationSource
    End Class

    Public MustInherit Class ClassificationBase
        Inherits IdentityBase

        Protected Sub New(key As String, name As String)
            MyBase.New(key, name)
        End Sub
    End Class

    Public Class SemanticClassification
        Inherits ClassificationBase

        Public Sub New(key As String, name As String)
            MyBase.New(key, name)
        End Sub
    End Class

    Public Class IdentificationSource
        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    ''' <summary>
    ''' Metadata items by key; the host reads a message's items from it.
    ''' </summary>
    Public Class MetadataCollection
        Inherits Dictionary(Of String, String)

        Public Sub SetItem(key As String, value As String)
            Me(key) = value
        End Sub
    End Class

    ''' <summary>
    ''' The cube's identities by key.
    ''' </summary>
    Public Class IdentityCollection
        Inherits KeyedList(Of SemanticIdentity)

        Public Overloads Function Add(key As String, group As String, name As String, source As IdentificationSource) As SemanticIdentity
            Dim identity As New SemanticIdentity(key, group, name, source)
            Add(identity)
            Return identity
        End Function

        ''' <summary>
        ''' The identity with this key, added when there is none yet.
        ''' </summary>
        Friend Function Ensure(key As String, name As String) As SemanticIdentity
            Return If(Item(key), Add(key, Nothing, name, Nothing))
        End Function
    End Class

    ''' <summary>
    ''' The identities of a table or column: its source identity first.
    ''' </summary>
    Public Class ItemIdentityCollection
        Inherits KeyedList(Of IdentityBase)

        Public Sub New(source As IdentityBase)
            SourceIdentity = source
            Add(source)
        End Sub

        Public ReadOnly Property SourceIdentity As IdentityBase
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.DataModel

    Public Enum LogicalType
        [False]
        [True]
        Unknown
    End Enum

    Public Class Model
        Public Sub New(name As String)
            Me.Name = name
            Tables = New TableCollection(Me)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Tables As TableCollection
        Public ReadOnly Property Cube As New Cube
        Public ReadOnly Property Units As New Global.Belritro.Simplebim.Developer.Core.Units.ModelUnits
        Public ReadOnly Property IsSuspendedEvents As Boolean

        ''' <summary>
        ''' The stand-in raises no model events; it keeps only the suspended state.
        ''' </summary>
        Public Sub SuspendEvents(notifyOnResume As Boolean)
            _IsSuspendedEvents = True
        End Sub

        Public Sub ResumeEvents()
            _IsSuspendedEvents = False
        End Sub
    End Class

    Public Class TableCollection
        Inherits KeyedList(Of Table)

        Private ReadOnly _model As Model

        Friend Sub New(model As Model)
            _model = model
        End Sub

        ''' <summary>
        ''' Adds a table whose source identity, registered in the cube, has the table's key.
        ''' </summary>
        Public Overloads Function Add(key As String, name As String) As Table
            Dim table As New Table(_model, _model.Cube.Identities.Ensure(key, name), name)
            Add(table)
            Return table
        End Function
    End Class

    ''' <summary>
    ''' A table or column: its identities, source identity first, and the keys of the
    ''' classifications it carries. It is found by its key.
    ''' </summary>
    Public MustInherit Class ModelItem
        Implements IKeyedItem

        Protected Sub New(identity As IdentityBase)
            Identities = New ItemIdentityCollection(identity)
        End Sub

        Public ReadOnly Property Identities As ItemIdentityCollection
        Public ReadOnly Property Classifications As New HashSet(Of String)

        Public ReadOnly Property Key As String
            Get
                Return Identities.SourceIdentity.Key
            End Get
        End Property

        Public Overridable Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return Me.Key = key
        End Function
    End Class

    Public Class Table
        Inherits ModelItem

        Friend Sub New(model As Model, identity As IdentityBase, name As String)
            MyBase.New(identity)
            Me.Model = model
            Me.Name = name
            Columns = New ColumnCollection(Me)
            Rows = New TableRowCollection(Me)
        End Sub

        Public ReadOnly Property Model As Model
        Public ReadOnly Property Name As String
        Public ReadOnly Property Columns As ColumnCollection
        Public ReadOnly Property Rows As TableRowCollection

        ''' <summary>
        ''' A table is also found by its name.
        ''' </summary>
        Public Overrides Function Matches(key As String) As Boolean
            Return MyBase.Matches(key) OrElse Name = key
        End Function
    End Class

    Public Class ColumnCollection
        Inherits KeyedList(Of ColumnBase)

        Private ReadOnly _table As Table

        Friend Sub New(table As Table)
            _table = table
        End Sub

        Public Overloads Function Add(key As String, type As ColumnType) As ColumnBase
            Return Add(_table.Model.Cube.Identities.Ensure(key, key), type)
        End Function

        Public Overloads Function Add(identity As IdentityBase, type As ColumnType) As ColumnBase
            Dim column As New ColumnBase(_table, identity, type)
            Add(column)
            Return column
        End Function
    End Class

    Public Class ColumnBase
        Inherits ModelItem

        Friend Sub New(table As Table, identity As IdentityBase, type As ColumnType)
            MyBase.New(identity)
            Me.Table = table
            ColumnType = type
        End Sub

        Public ReadOnly Property Table As Table
        Public ReadOnly Property ColumnType As ColumnType

        ''' <summary>
        ''' True when any row of the table has a cell under this column.
        ''' </summary>
        Public ReadOnly Property HasValues As Boolean
            Get
                Return Table.Rows.Exists(Function(r) r.Cells.Contains(Key))
            End Get
        End Property
    End Class

    Public Class TableRowCollection
        Inherits List(Of Row)

        Private ReadOnly _table As Table

        Friend Sub New(table As Table)
            _table = table
        End Sub

        Public Overloads Function Add() As Row
            Dim row As New Row(_table)
            Add(row)
            Return row
        End Function
    End Class

    Public Class Row
        Friend Sub New(table As Table)
            Me.Table = table
            Cells = New CellCollection(Me)
            Helper = New RowHelper(Me)
        End Sub

        Public ReadOnly Property Table As Table
        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Helper As RowHelper
        ''' <summary>Keys of the classifications the row carries; model views read them.</summary>
        Public ReadOnly Property Classifications As New HashSet(Of String)
        ''' <summary>The row's reference geometry, Nothing when it has none.</summary>
        Public Property Geometry As RowGeometry
    End Class

    Public Class Cell
        Implements IKeyedItem

        Friend Sub New(column As ColumnBase, value As Object)
            Me.Column = column
            Me.Value = value
        End Sub

        Public ReadOnly Property Column As ColumnBase
        Public ReadOnly Property Value As Object

        Public Function Matches(key As String) As Boolean Implements IKeyedItem.Matches
            Return Column.Key = key
        End Function
    End Class

    ''' <summary>
    ''' A row's cells by column key; the column must be in the row's table.
    ''' </summary>
    Public Class CellCollection
        Inherits KeyedList(Of Cell)

        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        ''' <summary>
        ''' Sets the value under the column, replacing an earlier one. Plain values become cell
        ''' values, a row or rows a reference; any other value is kept as given.
        ''' </summary>
        Public Overloads Sub Add(columnKey As String, value As Object)
            Select Case True
                Case TypeOf value Is Boolean
                    value = New BooleanValue(CBool(value))
                Case TypeOf value Is Double, TypeOf value Is Single
                    value = New DoubleValue(CDbl(value))
                Case TypeOf value Is Integer, TypeOf value Is Long, TypeOf value Is Short
                    value = New IntegerValue(CLng(value))
                Case TypeOf value Is String
                    value = New StringValue(CStr(value))
                Case TypeOf value Is Row
                    value = New RowCollection({DirectCast(value, Row)})
                Case TypeOf value Is IEnumerable(Of Row)
                    value = New RowCollection(DirectCast(value, IEnumerable(Of Row)))
            End Select
            RemoveAll(Function(c) c.Matches(columnKey))
            Add(New Cell(_row.Table.Columns(columnKey), value))
        End Sub
    End Class

    ''' <summary>
    ''' Reads a row's cells by column or by column key; each call answers False where there is no
    ''' value of the asked type.
    ''' </summary>
    Public Class RowHelper
        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Public Function TryGetBooleanValue(column As Object, ByRef value As BooleanValue) As Boolean
            Return TryGet(column, value)
        End Function

        Public Function TryGetDoubleValue(column As Object, ByRef value As DoubleValue) As Boolean
            Return TryGet(column, value)
        End Function

        Public Function TryGetIntegerValue(column As Object, ByRef value As IntegerValue) As Boolean
            Return TryGet(column, value)
        End Function

        Public Function TryGetMeasureValue(column As Object, ByRef value As MeasureValue) As Boolean
            Return TryGet(column, value)
        End Function

        Public Function TryGetString(column As Object, ByRef value As String) As Boolean
            Dim cellValue As StringValue = Nothing
            If Not TryGet(column, cellValue) Then Return False
            value = cellValue.Value
            Return True
        End Function

        Public Function TryGetReferencedRows(column As Object, ByRef rows As RowCollection) As Boolean
            Return TryGet(column, rows)
        End Function

        Public Function TryGetReferencedRow(column As Object, ByRef row As Row) As Boolean
            Dim rows As RowCollection = Nothing
            If Not TryGet(column, rows) OrElse rows.Count = 0 Then Return False
            row = rows(0)
            Return True
        End Function

        Private Function TryGet(Of T As Class)(column As Object, ByRef value As T) As Boolean
            Dim cell = _row.Cells(If(TypeOf column Is ColumnBase, DirectCast(column, ColumnBase).Key, CStr(column)))
            value = If(cell Is Nothing, Nothing, TryCast(cell.Value, T))
            Return value IsNot Nothing
        End Function
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.DataModel.Columns

    Public Enum ColumnType
        [Boolean]
        [Decimal]
        [Integer]
        Measure
        [String]
        Reference
        VariationColumn
    End Enum

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.DataModel.CellValues

    ''' <summary>
    ''' A typed cell value; two values are equal when type and value are.
    ''' </summary>
    Public MustInherit Class CellValue(Of T)
        Protected Sub New(value As T)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As T

        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj IsNot Nothing AndAlso obj.GetType() Is Me.GetType() AndAlso
                EqualityComparer(Of T).Default.Equals(Value, DirectCast(obj, CellValue(Of T)).Value)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return EqualityComparer(Of T).Default.GetHashCode(Value)
        End Function
    End Class

    Public Class BooleanValue
        Inherits CellValue(Of Boolean)

        Public Sub New(value As Boolean)
            MyBase.New(value)
        End Sub
    End Class

    Public Class DoubleValue
        Inherits CellValue(Of Double)

        Public Sub New(value As Double)
            MyBase.New(value)
        End Sub
    End Class

    Public Class IntegerValue
        Inherits CellValue(Of Long)

        Public Sub New(value As Long)
            MyBase.New(value)
        End Sub
    End Class

    Public Class MeasureValue
        Inherits CellValue(Of Double)

        Public Sub New(value As Double)
            MyBase.New(value)
        End Sub
    End Class

    Public Class StringValue
        Inherits CellValue(Of String)

        Public Sub New(value As String)
            MyBase.New(value)
        End Sub
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.Query

    ''' <summary>
    ''' Rows a cell refers to.
    ''' </summary>
    Public Class RowCollection
        Inherits List(Of Row)

        Public Sub New(rows As IEnumerable(Of Row))
            MyBase.New(rows)
        End Sub
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry

    Public Class Transparency
        Public Sub New(value As Double)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As Double
    End Class

    ''' <summary>
    ''' A row's reference geometry: its plan rectangle and the transparency of its 3D appearance.
    ''' </summary>
    Public Class RowGeometry
        Public Sub New(bounds As RectangleF, transparency As Double)
            Me.Bounds = bounds
            Me.Transparency = transparency
        End Sub

        Public ReadOnly Property Bounds As RectangleF
        Public ReadOnly Property Transparency As Double
    End Class

End Namespace

Namespace Belritro.Simplebim.Developer.Core.Libraries.DC

    Public Module Classifications
        ''' <summary>
        ''' The model's classification with this name as key, created when there is none yet.
        ''' </summary>
        Public Function GetClassificationIdentity(name As String, model As Model) As SemanticClassification
            Dim classification = TryCast(model.Cube.Classifications(name), SemanticClassification)
            If classification Is Nothing Then
                classification = New SemanticClassification(name, name)
                model.Cube.Classifications.Add(classification)
            End If
            Return classification
        End Function
    End Module

End Namespace

Namespace Belritro.Simplebim.Developer.Core.Libraries.IFC4

    Public Module Classifications
        ''' <summary>
        ''' The key of the classification of an IFC4 entity.
        ''' </summary>
        Public Function GetInheritanceHierarchyKey(entity As String) As String
            Return "IFC4." & entity
        End Function
    End Module

End Namespace

Namespace Belritro.Simplebim.Developer.Core.Modules.IFC4Layers

    ''' <summary>
    ''' The host's fills template. Its logic is the host's own and is not reproduced: applying it
    ''' leaves the view as it is.
    ''' </summary>
    Public Class StandaloneFillsTemplate
        Public Sub Apply(modelView As DataCube.DataModelView.ModelView)
        End Sub
    End Class

End Namespace
