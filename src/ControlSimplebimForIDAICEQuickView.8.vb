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
    ''' <summary>
    ''' Adds one result row, then stores its views and message list in _rowContexts keyed by
    ''' that row object. bitmapTO and ViewCase are not read here.
    ''' </summary>
    Private Sub AddQuickViewRow(ByRef ultraDataSourceComment As UltraDataSource, _
             ByVal actionType As String, _
             ByVal solutionText As String, _
             ByVal originalText As String, _
             ByVal bitmap As Bitmap, _
             ByVal bitmapTO As Bitmap, _
             ByVal ViewCase As Boolean, _
             ByVal comment_ As RowViewCollection,
             ByVal cid As List(Of String) _
         )

        Dim ultraRowCommentaries As UltraDataRow = ultraDataSourceComment.Rows.Add()

        ultraRowCommentaries.Item(MyConstants.BITMAP_COL_NAME) = bitmap
        ultraRowCommentaries.Item(MyConstants.ACTION_TYPE_COL_NAME) = actionType
        ultraRowCommentaries.Item(MyConstants.SOLUTION_COL_NAME) = solutionText
        ultraRowCommentaries.Item(MyConstants.COMMENTS_COL_NAME) = originalText


        Dim cid_comment As New RowContext(comment_, cid)
        ' Dictionary.Add throws on a duplicate key. The key is always the row just created
        ' above, so it is new.
        _rowContexts.Add(ultraRowCommentaries, cid_comment)


    End Sub
    ''' <summary>
    ''' Only rows whose ListIndex is in _excludedRowIndexes get header styling. Every other row
    ''' is auto-sized and skipped.
    ''' </summary>
    Private Sub FormatGridRows()

        Dim rowEnumorator As Infragistics.Win.UltraWinGrid.RowEnumerator = ugResults.Rows.GetEnumerator()
        While rowEnumorator.MoveNext
            Dim r As UltraGridRow = rowEnumorator.Current
            If _excludedRowIndexes.Contains(r.ListIndex) = False Then r.PerformAutoSize() : Continue While


            With r.Appearance
                .BackColor = Color.LightGray
                .FontData.Bold = DefaultableBoolean.True
                .FontData.SizeInPoints = 10
                .TextVAlign = Infragistics.Win.VAlign.Middle

            End With
            With r
                ' Header rows hide the lines and bitmap cells so only their text shows.
                .Cells(MyResultsConstants.RESULTS_LINES_COL_NAME).Hidden = True
                .Cells(MyResultsConstants.RESULTS_BITMAP_COL_NAME).Hidden = True

                .Height = 25

            End With

        End While

    End Sub

#End Region

#Region "Nested types"
    ''' <summary>
    ''' Per-row data for the grid: the row's views and messages, plus a thumbnail set later
    ''' through SetThumbnail.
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

Public Class BelritroProgressBar
    Inherits System.Windows.Forms.ProgressBar
#Region "Methods"

    ''' <summary>
    ''' Setting Value repaints the percentage at once rather than waiting for the next paint.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As Integer)

            MyBase.Value = value
            PaintText()
        End Set
    End Property

#End Region

#Region "Private Methods"
    Private Sub PaintText()

        ' Centres the text, for example width 200 and text 60 wide gives 100 - 30 = 70.
        ' Integer division truncates odd halves.
        Using graphics As Graphics = CreateGraphics(), font As New Font("Arial", 18, FontStyle.Bold)
            Dim textHDis As Integer = ((Me.Width \ 2) - (CInt(graphics.MeasureString(Me.Value.ToString() + "%", font).Width) \ 2))
            Dim textVDis As Integer = ((Me.Height \ 2) - (CInt(graphics.MeasureString(Me.Value.ToString() + "%", font).Height) \ 2))
            graphics.DrawString(Me.Value.ToString() + "%", font, System.Drawing.Brushes.Black, New PointF(textHDis, textVDis))
        End Using
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' After base handling, messages 15 and 133 draw the percentage again so the bar's own
    ''' painting does not cover it. Message 20 returns with no further handling.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        Select Case m.Msg
            Case 15
                PaintText()
            Case 20
                Return
            Case 133
                PaintText()
        End Select
    End Sub


#End Region

End Class
