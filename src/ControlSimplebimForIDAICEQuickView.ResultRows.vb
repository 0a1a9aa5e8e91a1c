' Adds result rows to an UltraDataSource and formats the grid that shows them. Each added row gets
' a RowContext with its row views and messages, stored in the shared _rowContexts keyed by that
' data row. FormatGridRows walks the grid rows. Rows whose list index is in _excludedRowIndexes
' get a bold grey header style with their lines and bitmap cells hidden. Every other row is
' auto-sized.
#Region "Imports"
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource

Imports Infragistics.Win

#End Region

Partial Public Class ControlSimplebimForIDAICEQuickView
    Inherits System.Windows.Forms.UserControl

#Region "Private m-variables"
#End Region

#Region "Methods (Private)"
    Private Sub AddQuickViewRow(ByRef dataSource As UltraDataSource, _
             ByVal actionType As String, _
             ByVal solutionText As String, _
             ByVal originalText As String, _
             ByVal bitmap As Bitmap, _
             ByVal bitmapTO As Bitmap, _
             ByVal ViewCase As Boolean, _
             ByVal rowViews As RowViewCollection,
             ByVal messages As List(Of String) _
         )

        ' The new row is appended at the end of the data source, so its position there follows the
        ' order of the calls.
        Dim dataRow As UltraDataRow = dataSource.Rows.Add()

        dataRow.Item(MyConstants.BITMAP_COL_NAME) = bitmap
        dataRow.Item(MyConstants.ACTION_TYPE_COL_NAME) = actionType
        dataRow.Item(MyConstants.SOLUTION_COL_NAME) = solutionText
        dataRow.Item(MyConstants.COMMENTS_COL_NAME) = originalText


        ' The context is keyed by the data row itself, so later code can find the views and
        ' messages from the row alone.
        Dim context As New RowContext(rowViews, messages)
        _rowContexts.Add(dataRow, context)


    End Sub
    Private Sub FormatGridRows()

        Dim rowEnumerator As Infragistics.Win.UltraWinGrid.RowEnumerator = ugResults.Rows.GetEnumerator()
        While rowEnumerator.MoveNext
            Dim r As UltraGridRow = rowEnumerator.Current
            ' ListIndex is the row's position in the bound list, so it matches the data source row
            ' order.
            If _excludedRowIndexes.Contains(r.ListIndex) = False Then r.PerformAutoSize() : Continue While


            With r.Appearance
                .BackColor = Color.LightGray
                .FontData.Bold = DefaultableBoolean.True
                .FontData.SizeInPoints = 10
                .TextVAlign = Infragistics.Win.VAlign.Middle

            End With
            With r
                .Cells(MyResultsConstants.RESULTS_LINES_COL_NAME).Hidden = True
                .Cells(MyResultsConstants.RESULTS_BITMAP_COL_NAME).Hidden = True

                ' A fixed height is used instead of PerformAutoSize because the hidden cells would
                ' not count toward the row's size.
                .Height = 25

            End With

        End While

    End Sub

#End Region

#Region "Nested types"
    ''' <summary>
    ''' Thumbnail is not set by the constructor and stays Nothing until SetThumbnail is called.
    ''' </summary>
    Friend Class RowContext
        Friend RowViews As RowViewCollection
        Friend Messages As List(Of String)
        Friend Thumbnail As Bitmap

        Public Sub New(ByVal views As RowViewCollection, ByVal messageList As List(Of String))
            RowViews = views
            Messages = messageList
        End Sub

        Friend Sub SetThumbnail(ByVal image As Bitmap)
            Thumbnail = image
        End Sub
    End Class
#End Region
End Class
