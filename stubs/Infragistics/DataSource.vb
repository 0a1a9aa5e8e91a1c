' Stand-in for the commercial control library's in-memory data source.

Namespace Infragistics.Win.UltraWinDataSource

    ''' <summary>Rows of values under the columns of one band.</summary>
    Public Class UltraDataSource
        Inherits Component
        Implements ISupportInitialize

        ''' <summary>
        ''' There is one band and no way to add child bands, unlike the library's data source, which
        ''' can nest child bands under each row.
        ''' </summary>
        Public ReadOnly Property Band As New UltraDataBand
        Public Property AllowAdd As Boolean = True
        Public Property AllowDelete As Boolean = True

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public ReadOnly Property Rows As UltraDataRowsCollection
            Get
                Return Band.Rows
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraDataBand
        Public ReadOnly Property Columns As New UltraDataColumnsCollection
        Public ReadOnly Property Rows As UltraDataRowsCollection

        Public Sub New()
            Rows = New UltraDataRowsCollection(Me)
        End Sub
    End Class

    Public Class UltraDataColumn
        Public ReadOnly Property Key As String
        Public Property DataType As Type = GetType(String)

        Public Sub New(key As String)
            Me.Key = key
        End Sub
    End Class

    Public Class UltraDataColumnsCollection
        Inherits KeyedColumns(Of UltraDataColumn)

        Protected Overrides Function GetKeyForItem(item As UltraDataColumn) As String
            Return item.Key
        End Function
    End Class

    ''' <summary>One row: a value per column key, and its position in the rows.</summary>
    Public Class UltraDataRow
        Private ReadOnly _band As UltraDataBand
        Private ReadOnly _values As New Dictionary(Of String, Object)
        Public ReadOnly Property Index As Integer

        Friend Sub New(band As UltraDataBand, index As Integer)
            _band = band
            Me.Index = index
        End Sub

        ''' <summary>The value under a column key; a key that no column has throws.</summary>
        Default Public Property Item(key As String) As Object
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(_band.Columns(key).Key, value)
                Return value
            End Get
            Set(value As Object)
                _values(_band.Columns(key).Key) = value
            End Set
        End Property
    End Class

    ''' <summary>The band's rows; Changed tells a bound grid of an added row, or Nothing when cleared.</summary>
    Public Class UltraDataRowsCollection
        Private ReadOnly _band As UltraDataBand
        Private ReadOnly _rows As New List(Of UltraDataRow)
        Friend Event Changed(row As UltraDataRow)

        Friend Sub New(band As UltraDataBand)
            _band = band
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As UltraDataRow
            Get
                Return _rows(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public Function Add() As UltraDataRow
            Dim row As New UltraDataRow(_band, _rows.Count)
            _rows.Add(row)
            RaiseEvent Changed(row)
            Return row
        End Function

        Public Sub Clear()
            _rows.Clear()
            RaiseEvent Changed(Nothing)
        End Sub
    End Class

End Namespace
