' Wraps one data-cube cell, which may be absent, and reads it as a number or as text. Only
' measure, double and integer values are read. Both getters test those types in the same order and
' fall back to 0 or "N/A" for anything else.
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel

Public Class Value

    ''' <summary>
    ''' May be Nothing; every member checks for that before touching the cell.
    ''' </summary>
    Private cell As DataModel.Cell

    Public Sub New(cell As DataModel.Cell)
        Me.cell = cell
    End Sub

    Public Function IsEmpty() As Boolean
        If cell Is Nothing Then Return True
        Return False
    End Function

    Public Function GetDoubleValue() As Double
        ' Returning Nothing from a Double function gives 0, so an absent cell and an unsupported
        ' value type both yield 0. Only IsEmpty tells them apart from a stored zero.
        If cell Is Nothing Then Return Nothing
        If TypeOf cell.Value Is CellValues.MeasureValue Then
            Return DirectCast(cell.Value, CellValues.MeasureValue).Value
        End If
        If TypeOf cell.Value Is CellValues.DoubleValue Then
            Return DirectCast(cell.Value, CellValues.DoubleValue).Value
        End If
        If TypeOf cell.Value Is CellValues.IntegerValue Then
            Return DirectCast(cell.Value, CellValues.IntegerValue).Value
        End If
        Return 0
    End Function

    Public Function GetValueAsString() As String
        If cell Is Nothing Then Return "N/A"

        If TypeOf cell.Value Is CellValues.MeasureValue Then
            ' ToString formats with the current culture, so the decimal separator depends on the
            ' machine's settings.
            Return DirectCast(cell.Value, CellValues.MeasureValue).Value.ToString
        End If

        If TypeOf cell.Value Is CellValues.DoubleValue Then
            Return DirectCast(cell.Value, CellValues.DoubleValue).Value.ToString
        End If

        If TypeOf cell.Value Is CellValues.IntegerValue Then
            Return DirectCast(cell.Value, CellValues.IntegerValue).Value.ToString
        End If

        Return "N/A"
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is Value Then Return False
        Dim other = DirectCast(obj, Value)
        ' Two empty wrappers are equal. Otherwise both cells must exist, share a column key and
        ' hold values whose Equals agrees.
        If Me.cell Is Nothing AndAlso other.cell Is Nothing Then Return True
        If Not Me.cell Is Nothing Then
            If Not other.cell Is Nothing Then
                If Me.cell.Column.Key = other.cell.Column.Key Then
                    If Me.cell.Value.Equals(other.cell.Value) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

End Class
