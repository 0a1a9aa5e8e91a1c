' Turns the rows of an issue grid into a PDF report, building every page by hand instead of using
' the grid exporter's default layout. ExportToPdf stores the caller's title, status image, player
' and thumbnail map in fields, asks for a target file, and calls the exporter. The exporter then
' raises ExportStarted once and RowExporting for each row while Export runs. Those handlers read
' the stored fields and keep adding to the current section and table, so the fields must be set
' before Export is called. Each row handler cancels the default output, so only the content built
' here reaches the report.
Imports Belritro.Simplebim.Developer.Core.Application
Imports Belritro.Simplebim.Desktop.Common
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Desktop.Players
Imports Infragistics.Documents.Reports.Graphics
Imports Infragistics.Documents.Reports.Report
Imports Infragistics.Documents.Reports.Report.Section
Imports Infragistics.Documents.Reports.Report.Table
Imports Infragistics.Documents.Reports.Report.Text
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.DocumentExport

Public Class PDFWriter

  Private WithEvents _report As Infragistics.Documents.Reports.Report.Report

  Private _section As ISection

  Private _table As ITable

  Private WithEvents _ugPDFWriter As UltraGridDocumentExporter

  Private _singleplayer As SingleModelPlayer

  Private _reportTitle As String

  ''' <summary>
  ''' Maps each grid data row to its row context; a detail row gets a thumbnail image only when its
  ''' context is found here and has a non-null Thumbnail.
  ''' </summary>
  Private _dictThumbnails As Dictionary(Of UltraDataRow, ControlSimplebimForIDAICEQuickView.RowContext)

  ''' <summary>
  ''' Set by each group heading row, and read by the detail rows that follow it until the next
  ''' heading.
  ''' </summary>
  Private _reportMapping As Boolean

  ''' <summary>
  ''' Status image drawn in the first cell of the cover table, next to the report title.
  ''' </summary>
  Private _tableImage As Bitmap

  Public Sub New()
    _report = New Infragistics.Documents.Reports.Report.Report
    _reportMapping = False
  End Sub

  ''' <summary>
  ''' The event handlers read the fields assigned here, so they must be filled before the exporter
  ''' runs. Nothing is written if the user cancels the dialog.
  ''' </summary>
  Friend Sub ExportToPdf(ByVal title As String, statusImage As Bitmap, ByVal exporter As UltraGridDocumentExporter, ByVal grid As UltraGrid, ByVal player As SingleModelPlayer, ByVal dictThumbnails As Dictionary(Of UltraDataRow, ControlSimplebimForIDAICEQuickView.RowContext))

    _ugPDFWriter = exporter

    _singleplayer = player
    _reportTitle = title
    _dictThumbnails = dictThumbnails
    '----------------
    _tableImage = statusImage
    '----------------
    _report = New Infragistics.Documents.Reports.Report.Report()

    Dim _saveDialog As New SaveFileDialog
    ' esto lo puse para que en la barra aparezca el tipo de archivo a escribir
    _saveDialog.AddExtension = True
    _saveDialog.Title = My.Resources.PdfSaveDialogTitle
    _saveDialog.DefaultExt = My.Resources.PdfExtension
    _saveDialog.Filter = My.Resources.PDFFilesFilter

    If _saveDialog.ShowDialog() = DialogResult.OK Then
      Try
        ' Paper and sizing settings must be in place before Export, because the exporter lays out
        ' the section while it raises the row events.
        _ugPDFWriter.TargetPaperOrientation = PageOrientation.Portrait
        _ugPDFWriter.TargetPaperSize = PageSizes.A4
        _ugPDFWriter.AutoSize = AutoSize.SizeOfColumnsAndContent
        ' White pixels in images exported from the grid are treated as transparent.
        _ugPDFWriter.ImageTransparentMapColor = System.Drawing.Color.White

        ' Export raises ExportStarted and then RowExporting for each row, synchronously, before it
        ' returns the section.
        Dim section As ISection = _ugPDFWriter.Export(grid, _report)
        ' The returned section is forced again to A4 portrait, to match the exporter settings.
        section.PageSize = PageSizes.A4
        section.PageOrientation = PageOrientation.Portrait

        ' Publishing writes all groups, rules and tables added by the handlers to the chosen file.
        _report.Publish(_saveDialog.FileName, FileFormat.PDF)
        ' Opens the finished PDF with whatever program the system associates with the file.
        Process.Start(_saveDialog.FileName)

      Catch
        ' Any exception from export, publishing or opening the file ends here, and only a warning
        ' is shown.
        ReportWarning(My.Resources.lpPdfError)

      End Try
    End If
  End Sub

  ''' <summary>
  ''' Drops the references held for one export. The table image and the mapping flag are not reset
  ''' here, and ExportToPdf assigns every field it needs again.
  ''' </summary>
  Friend Sub ClearState()
    _report = Nothing
    _section = Nothing
    _table = Nothing
    _ugPDFWriter = Nothing
    _singleplayer = Nothing
    _reportTitle = Nothing
    _dictThumbnails = Nothing
  End Sub

#Region "Events"

  Private Sub _ugPDFWriter_CellExporting(ByVal sender As Object,
                                         ByVal e As Infragistics.Win.UltraWinGrid.DocumentExport.CellExportingEventArgs) _
          Handles _ugPDFWriter.CellExporting
  End Sub

  Private Sub _ugPDFWriter_ExportStarted(ByVal sender As Object,
                                         ByVal e As Infragistics.Win.UltraWinGrid.DocumentExport.ExportStartedEventArgs) _
          Handles _ugPDFWriter.ExportStarted
    ' Keeps the exporter's section so the row handler can add page breaks and tables to it.
    _section = e.Section

    '-------------------------
    Dim _portada As IGroup = _section.AddGroup()
    ' Cover block with a light gray background holding the main title and the model name.
    _portada.Background = New Background(Brushes.LightGray)

    Dim _title As IText = _portada.AddText
    _title.Paddings.All = 10
    _title.Alignment = TextAlignment.Center
    Dim _titleFont As New Font("Segoe UI", 28, FontStyle.Bold)
    _title.Style = New Text.Style(_titleFont, Brushes.SteelBlue)
    _title.AddContent(My.Resources.ReportTitle)
    _title.AddLineBreak()

    '-------------------------
    _title = _portada.AddText
    _title.Paddings.All = 10
    _title.Alignment = TextAlignment.Center
    Dim _font As New Font("Segoe UI", 18, FontStyle.Italic)
    _title.Style = New Text.Style(_font, Brushes.Black)
    Dim _modelName As String = String.Empty
    ' Requires a player with an active model; the model name is shown after the resource label.
    _modelName = _singleplayer.ActiveModel.Name
    _title.AddContent(My.Resources.ModelNameLabel & _modelName)
    '-------------------------
    Dim _rule As IRule = _section.AddRule()
    _rule.Pen = New Pen(New Color(System.Drawing.Color.Black))
    _rule.Pen.Width = 3
    _rule.Margins.Top = 20
    _rule.Margins.Bottom = 20

    ' Two-cell row: the status image in a 48-wide cell, then the report title text.
    _table = _section.AddTable()
    'Transparencias
    Dim _row = _table.AddRow
    Dim _cell As ITableCell = _row.AddCell
    Dim _image As New Infragistics.Documents.Reports.Graphics.Image(_tableImage)
    _image.Preferences.Compressor = ImageCompressors.Flate
    Dim _iimage As IImage = _cell.AddImage(_image)
    Dim _white As New Color(System.Drawing.Color.White)
    ' White in the status image is made transparent so the image blends with the page.
    _iimage.SetTransparentColor(_white.ToHex)
    _cell.Width = New FixedWidth(48)
    _cell.Alignment.Horizontal = Alignment.Center
    _cell.Alignment.Vertical = Alignment.Middle

    Dim _title2 As IText
    _title2 = _row.AddCell.AddText
    Dim _font3 As New Font("Segoe UI", 14, FontStyle.Italic)
    _title2.Alignment.Horizontal = Alignment.Left
    _title2.Alignment.Vertical = Alignment.Middle
    _title2.Paddings.All = 10
    _title2.Style = New Text.Style(_font3, Brushes.Black)
    _title2.AddContent(_reportTitle)

    Dim _rule2 As IRule = _section.AddRule()
    _rule2.Pen = New Pen(New Color(System.Drawing.Color.Black))
    _rule2.Pen.Width = 3
    _rule2.Margins.Top = 20
    _rule2.Margins.Bottom = 20

    ' Second table, which holds only the model view snapshot.
    _table = _section.AddTable()

    ' Asks the player to copy its current view to the clipboard, and then reads the clipboard
    ' right away.
    Dim _message As New MetadataCollection()
    _message.SetItem("CopyViewToClipboard", String.Empty)
    _singleplayer.SendMessage(_message)

    Dim _dados As IDataObject = Clipboard.GetDataObject()
    ' The snapshot is added only if the clipboard holds a bitmap at this point; otherwise the
    ' table stays empty.
    If _dados.GetDataPresent(GetType(Bitmap)) Then
      Dim _exportImage As Bitmap = _dados.GetData(GetType(Bitmap))

      Dim _snapshotCell As ITableCell = _table.AddRow.AddCell
      _snapshotCell.Alignment = New ContentAlignment(Infragistics.Documents.Reports.Report.Alignment.Center,
                                                     Infragistics.Documents.Reports.Report.Alignment.Middle)
      Dim _snapshot As New Infragistics.Documents.Reports.Graphics.Image(_exportImage)
      _image.Preferences.Compressor = ImageCompressors.Flate
      Dim _snapshotImage As IImage = _snapshotCell.AddImage(_snapshot)
      _snapshotImage.SetTransparentColor(_white.ToHex)
      _snapshotImage.Margins.Top = 20
      _snapshotImage.Borders.All = New Border(Pens.LightGray)
      _snapshotImage.KeepRatio = True
      ' Scaled to 60 percent of the available width, with its aspect ratio kept.
      _snapshotImage.Width = New RelativeWidth(60)
    End If

    ' Empty table where detail rows go until the first group heading starts a new page.
    _table = _section.AddTable()
    ' Page numbering is set on the exporter's section, so it covers the cover page and every later
    ' page.
    ApplyPageNumbering(e.Section)

  End Sub

  Private Sub _ugPDFWriter_HeaderRowExporting(ByVal sender As Object, ByVal e As HeaderRowExportingEventArgs) _
          Handles _ugPDFWriter.HeaderRowExporting
    ' Column headers are never printed, since each row writes its own labelled layout.
    e.Cancel = True
  End Sub

  Private Sub _ugPDFWriter_RowExporting(ByVal sender As Object, ByVal e As RowExportingEventArgs) _
          Handles _ugPDFWriter.RowExporting
    Dim _uGridRow As UltraGridRow = e.GridRow
    Dim _uGridCellIcono As UltraGridCell = _uGridRow.Cells(MyConstants.BITMAP_COL_NAME)
    Dim _uGridCellParamName As UltraGridCell = _uGridRow.Cells(MyConstants.ACTION_TYPE_COL_NAME)
    Dim _uGridCellParamType As UltraGridCell = _uGridRow.Cells(MyConstants.SOLUTION_COL_NAME)
    Dim _uGridCellAttributeName As UltraGridCell = _uGridRow.Cells(MyConstants.COMMENTS_COL_NAME)

    ' A row with an empty solution value is a group heading. It starts a new page and a new table,
    ' and later detail rows are added to that table.
    If DirectCast(_uGridCellParamType.Value, String) = String.Empty Then

      _section.AddPageBreak()
      _table = _section.AddTable()

      Dim _rowTitle As ITableRow = _table.AddRow
      _rowTitle.Margins.Bottom = 10
      Dim _headingText As IText
      _headingText = _rowTitle.AddCell.AddText

      Dim _fuente As New Font("Segoe UI", 14, FontStyle.Bold)
      _headingText.Style = New Text.Style(_fuente, Brushes.Black)
      _headingText.Alignment.Horizontal = Infragistics.Documents.Reports.Report.Alignment.Left
      _headingText.Alignment.Vertical = Infragistics.Documents.Reports.Report.Alignment.Middle

      ' A heading whose action type text starts with "proveedor", in any letter case, switches the
      ' rows below it to mapping mode.
      If _uGridCellParamName.Text.ToLower().StartsWith("proveedor") Then
        _reportMapping = True
      Else
        _reportMapping = False
      End If

      _headingText.AddContent(_uGridCellParamName.Text)

    Else

      ' Detail row layout is an icon and caption row, a comment row, and an optional thumbnail
      ' row. KeepWithNext keeps the caption on the same page as its comment.
      Dim _rowEncabezado As ITableRow = _table.AddRow
      _rowEncabezado.KeepWithNext = True
      Dim _iconCell As ITableCell = _rowEncabezado.AddCell
      _iconCell.Width = New FixedWidth(20)
      ' The 20 by 20 cell fits the 16 by 16 icon plus 2 of padding on each side (16 + 2 + 2 = 20).
      _iconCell.Height = New FixedHeight(20)
      _iconCell.Alignment.Horizontal = Infragistics.Documents.Reports.Report.Alignment.Center
      _iconCell.Alignment.Vertical = Infragistics.Documents.Reports.Report.Alignment.Middle

      Dim _image As New Infragistics.Documents.Reports.Graphics.Image(
        CType(_uGridCellIcono.Value, System.Drawing.Image))
      _image.Preferences.Compressor = ImageCompressors.Flate
      Dim _iimage As IImage = _iconCell.AddImage(_image)
      _iimage.Height = New FixedHeight(16)
      _iimage.Width = New FixedWidth(16)
      _iimage.Paddings.All = 2
      Dim col As New [Color](System.Drawing.Color.White)
      _iimage.SetTransparentColor(col.ToHex)

      Dim _encabezado As IText
      _encabezado = _rowEncabezado.AddCell.AddText

      Dim _font As New Font("Segoe UI", 12, FontStyle.Italic)

      _encabezado.Style = New Text.Style(_font, Brushes.Black)
      _encabezado.Alignment.Horizontal = Infragistics.Documents.Reports.Report.Alignment.Left
      _encabezado.Alignment.Vertical = Infragistics.Documents.Reports.Report.Alignment.Middle
      _encabezado.Paddings.Top = 4
      _encabezado.Paddings.Left = 6

      ' In mapping mode the caption shows the action type text instead of the solution text.
      If Not _reportMapping Then
        _encabezado.AddContent(_uGridCellParamType.Text)
      Else
        _encabezado.AddContent(_uGridCellParamName.Text)
      End If

      Dim _rowRubro As ITableRow = _table.AddRow
      _rowRubro.Margins.Top = 10
      _rowRubro.Margins.Bottom = 10

      ' The comments column is shown as justified text in a light yellow box.
      Dim _commentCell As ITableCell = _rowRubro.AddCell
      _commentCell.Background = New Background(Brushes.LightYellow)
      Dim _rubro As IText
      _rubro = _commentCell.AddText

      Dim _fuent As New Font("Segoe UI", 10)
      _rubro.Style = New Text.Style(_fuent, Brushes.Black)
      _rubro.Alignment = TextAlignment.Justify
      _rubro.Paddings.All = 10

      _rubro.AddContent(_uGridCellAttributeName.Text)
      '-------------------------------------------------------------------------

      Dim _dataRow As UltraDataRow = DirectCast(e.GridRow.ListObject, UltraDataRow)

      ' The grid row's list object is the data row key. Rows without an entry, or with a null
      ' thumbnail, get no image row.
      If _dictThumbnails.ContainsKey(_dataRow) Then
        If _dictThumbnails(_dataRow).Thumbnail IsNot Nothing Then
          ' The comment row is kept on the same page as the thumbnail that follows it.
          _rowRubro.KeepWithNext = True

          Dim _imageCell As ITableCell = _table.AddRow.AddCell
          _imageCell.Alignment = New ContentAlignment(Infragistics.Documents.Reports.Report.Alignment.Center,
                                                      Infragistics.Documents.Reports.Report.Alignment.Middle)
          Dim _thumbnailImage As IImage = _imageCell.AddImage(
            New Infragistics.Documents.Reports.Graphics.Image(_dictThumbnails(_dataRow).Thumbnail))
          _thumbnailImage.Borders.All = New Border(Pens.LightGray)
          _thumbnailImage.KeepRatio = True
          ' Thumbnail is half the available width, with its aspect ratio kept.
          _thumbnailImage.Width = New RelativeWidth(50)
        End If
      End If

    End If

    ' Cancelling stops the exporter's own rendering of the row, so only the content built above
    ' appears.
    e.Cancel = True

  End Sub

  Private Sub ApplyPageNumbering(ByVal section As ISection)
    '******************************************************************************
    'SECCION DE ENUMERACIJON DE PAGINAS
    section.PageNumbering.Template = "Página <Report Page> de <Report Count>"
    ' The first page is numbered as well, including the cover.
    section.PageNumbering.SkipFirst = False
    section.PageNumbering.Alignment =
      New Infragistics.Documents.Reports.Report.PageNumberAlignment(
        Infragistics.Documents.Reports.Report.Alignment.Center, Infragistics.Documents.Reports.Report.Alignment.Bottom)
    Dim _arialFont = New Font("Arial", 8.25F)
    Dim _foreColor As Brush = Brushes.DarkGray
    section.PageNumbering.Style = New Infragistics.Documents.Reports.Report.Text.Style(_arialFont, _foreColor)
    section.PageNumbering.Format = PageNumberFormat.None
    ' The bottom margin leaves room for the footer: 8.25 + 5 = 13.25.
    section.PageMargins.Bottom = _arialFont.Size + 5
    '******************************************************************************
  End Sub

#End Region

End Class
