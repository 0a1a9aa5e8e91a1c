' Stand-in for the commercial control library's grid-to-report exporter.
Imports Infragistics.Documents.Reports.Report
Imports Infragistics.Documents.Reports.Report.Section

Namespace Infragistics.Win.UltraWinGrid.DocumentExport

    Public Enum AutoSize
        SizeOfColumnsAndContent
    End Enum

    Public Class ExportStartedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Section As ISection

        Public Sub New(section As ISection)
            Me.Section = section
        End Sub
    End Class

    Public Class HeaderRowExportingEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class RowExportingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property GridRow As UltraGridRow

        Public Sub New(gridRow As UltraGridRow)
            Me.GridRow = gridRow
        End Sub
    End Class

    Public Class CellExportingEventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>
    ''' Writes a grid into a new section of a report: the header's captions, then each row's visible
    ''' cell texts, one table row each. Every row, and the header, can be cancelled in its event.
    ''' </summary>
    Public Class UltraGridDocumentExporter
        Inherits Component

        Public Property TargetPaperOrientation As PageOrientation
        Public Property TargetPaperSize As PageSize = PageSizes.A4
        ''' <summary>
        ''' AutoSize and ImageTransparentMapColor are only stored and Export never reads them,
        ''' whereas the library's exporter sizes the exported columns by AutoSize.
        ''' </summary>
        Public Property AutoSize As AutoSize
        Public Property ImageTransparentMapColor As Color
        Public Event ExportStarted(sender As Object, e As ExportStartedEventArgs)
        Public Event HeaderRowExporting(sender As Object, e As HeaderRowExportingEventArgs)
        Public Event RowExporting(sender As Object, e As RowExportingEventArgs)
        Public Event CellExporting(sender As Object, e As CellExportingEventArgs)

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Function Export(grid As UltraGrid, report As Report) As ISection
            Dim section As ISection = report.AddSection()
            section.PageSize = TargetPaperSize
            section.PageOrientation = TargetPaperOrientation
            RaiseEvent ExportStarted(Me, New ExportStartedEventArgs(section))
            Dim columns As List(Of UltraGridColumn) = grid.DisplayColumns()
            Dim header As New HeaderRowExportingEventArgs
            RaiseEvent HeaderRowExporting(Me, header)
            If Not header.Cancel Then AddTextRow(section, columns.Select(Function(c) c.Header.Caption))
            For Each row As UltraGridRow In grid.Rows
                Dim rowExporting As New RowExportingEventArgs(row)
                RaiseEvent RowExporting(Me, rowExporting)
                If rowExporting.Cancel Then Continue For
                Dim texts As New List(Of String)
                For Each cell As UltraGridCell In columns.Select(Function(c) row.Cells(c.Key)).Where(Function(c) Not c.Hidden)
                    Dim cellExporting As New CellExportingEventArgs
                    RaiseEvent CellExporting(Me, cellExporting)
                    If Not cellExporting.Cancel Then texts.Add(cell.Text)
                Next
                AddTextRow(section, texts)
            Next
            Return section
        End Function

        Private Shared Sub AddTextRow(section As ISection, texts As IEnumerable(Of String))
            Dim row As Documents.Reports.Report.Table.ITableRow = section.AddTable().AddRow()
            For Each text As String In texts
                row.AddCell().AddText().AddContent(text)
            Next
        End Sub
    End Class

End Namespace
