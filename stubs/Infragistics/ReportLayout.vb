' Stand-in for the commercial report library: lays a section's content out top to bottom on PDF pages.
Imports Infragistics.Documents.Reports.Graphics
Imports Infragistics.Documents.Reports.Report.Section
Imports Infragistics.Documents.Reports.Report.Table
Imports Infragistics.Documents.Reports.Report.Text
Imports Infragistics.Win.Layout
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Pdf

Namespace Infragistics.Documents.Reports.Report

    ''' <summary>A piece of a section's flow, measured for a width and drawn in a box of that width.</summary>
    Friend MustInherit Class Block
        Implements IElement

        Public ReadOnly Property Margins As New Insets Implements IElement.Margins
        Public ReadOnly Property Paddings As New Insets Implements IElement.Paddings
        Public Property Background As Background Implements IElement.Background
        Public ReadOnly Property Borders As New Borders Implements IElement.Borders

        ''' <summary>The content's height for the width inside the margins and paddings.</summary>
        Protected MustOverride Function ContentHeight(g As XGraphics, width As Double) As Double

        Protected MustOverride Sub DrawContent(g As XGraphics, box As XRect)

        ''' <summary>The width the block takes of the width available; all of it, but for images.</summary>
        Friend Overridable Function OuterWidth(available As Double) As Double
            Return available
        End Function

        Friend Function Measure(g As XGraphics, width As Double) As Double
            Return Margins.Top + Margins.Bottom + Paddings.Top + Paddings.Bottom + ContentHeight(g, width - Margins.Left - Margins.Right - Paddings.Left - Paddings.Right)
        End Function

        Friend Sub Draw(g As XGraphics, x As Double, y As Double, width As Double, height As Double)
            Dim box As XRect = Inside(New XRect(x, y, width, height), Margins)
            If Background IsNot Nothing Then g.DrawRectangle(Background.Brush.ToXBrush(), box)
            DrawContent(g, Inside(box, Paddings))
            If Borders.All IsNot Nothing Then g.DrawRectangle(Borders.All.Pen.ToXPen(), box)
        End Sub

        Private Shared Function Inside(box As XRect, insets As Insets) As XRect
            Return New XRect(box.X + insets.Left, box.Y + insets.Top, Math.Max(0, box.Width - insets.Left - insets.Right), Math.Max(0, box.Height - insets.Top - insets.Bottom))
        End Function
    End Class

    Friend Class PageBreak
        Inherits Block

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Return 0
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
        End Sub
    End Class

    ''' <summary>A group or a table cell: its content stacked, placed by Alignment in the box.</summary>
    Friend Class Box
        Inherits Block
        Implements IGroup, ITableCell

        Private ReadOnly _content As New List(Of Block)
        Public Property Width As Width Implements ITableCell.Width
        Public Property Height As Height Implements ITableCell.Height
        Public Property Alignment As New ContentAlignment Implements ITableCell.Alignment

        Public Function AddText() As IText Implements IGroup.AddText, ITableCell.AddText
            Dim text As New TextBlock
            _content.Add(text)
            Return text
        End Function

        Public Function AddImage(image As Graphics.Image) As IImage Implements ITableCell.AddImage
            Dim block As New ImageBlock(image)
            _content.Add(block)
            Return block
        End Function

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Return Math.Max(If(Height?.Points, 0), _content.Sum(Function(b) b.Measure(g, width)))
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
            Dim y As Double = box.Y + (box.Height - _content.Sum(Function(b) b.Measure(g, box.Width))) * Alignment.Vertical.Share
            For Each block As Block In _content
                Dim width As Double = block.OuterWidth(box.Width)
                Dim height As Double = block.Measure(g, box.Width)
                block.Draw(g, box.X + (box.Width - width) * Alignment.Horizontal.Share, y, width, height)
                y += height
            Next
        End Sub
    End Class

    ''' <summary>Text in one style, wrapped at word ends.</summary>
    Friend Class TextBlock
        Inherits Block
        Implements IText

        Private ReadOnly _content As New System.Text.StringBuilder
        Public Property Alignment As New TextAlignment Implements IText.Alignment
        Public Property Style As New Style(New Font("Arial", 10), Brushes.Black) Implements IText.Style

        Public Sub AddContent(text As String) Implements IText.AddContent
            _content.Append(text)
        End Sub

        Public Sub AddLineBreak() Implements IText.AddLineBreak
            _content.Append(vbLf)
        End Sub

        ''' <summary>The lines that fit the width, each marked if it ends a paragraph.</summary>
        Private Function Lines(g As XGraphics, font As XFont, width As Double) As List(Of (Text As String, Last As Boolean))
            Dim result As New List(Of (Text As String, Last As Boolean))
            For Each paragraph As String In _content.ToString().Split(CChar(vbLf))
                Dim line As String = String.Empty
                For Each word As String In paragraph.Split(" "c)
                    Dim longer As String = If(line.Length = 0, word, line & " " & word)
                    If line.Length > 0 AndAlso g.MeasureString(longer, font).Width > width Then
                        result.Add((line, False))
                        longer = word
                    End If
                    line = longer
                Next
                result.Add((line, True))
            Next
            Return result
        End Function

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Dim font As XFont = Style.Font.ToXFont()
            Return Lines(g, font, width).Count * font.GetHeight()
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
            Dim font As XFont = Style.Font.ToXFont()
            Dim brush As XBrush = Style.Brush.ToXBrush()
            Dim y As Double = box.Y
            For Each line In Lines(g, font, box.Width)
                Dim words As String() = line.Text.Split(" "c)
                If Alignment.Justified AndAlso Not line.Last AndAlso words.Length > 1 Then
                    Dim gap As Double = (box.Width - words.Sum(Function(w) g.MeasureString(w, font).Width)) / (words.Length - 1)
                    Dim x As Double = box.X
                    For Each word As String In words
                        g.DrawString(word, font, brush, x, y, XStringFormats.TopLeft)
                        x += g.MeasureString(word, font).Width + gap
                    Next
                Else
                    Dim free As Double = box.Width - g.MeasureString(line.Text, font).Width
                    g.DrawString(line.Text, font, brush, box.X + free * Alignment.Horizontal.Share, y, XStringFormats.TopLeft)
                End If
                y += font.GetHeight()
            Next
        End Sub
    End Class

    ''' <summary>An image sized by Width and Height (one alone keeps the ratio), at most as wide as the space.</summary>
    Friend Class ImageBlock
        Inherits Block
        Implements IImage

        Private ReadOnly _image As Graphics.Image
        Private _transparent As System.Drawing.Color?
        Public Property Width As Width Implements IImage.Width
        Public Property Height As Height Implements IImage.Height
        Public Property KeepRatio As Boolean Implements IImage.KeepRatio

        Public Sub New(image As Graphics.Image)
            _image = image
        End Sub

        Public Sub SetTransparentColor(hex As String) Implements IImage.SetTransparentColor
            _transparent = System.Drawing.ColorTranslator.FromHtml("#" & hex)
        End Sub

        Private Function Size(available As Double) As XSize
            Dim natural As System.Drawing.Size = _image.Bitmap.Size
            Dim w As Double = If(Width?.Resolve(available), Double.NaN)
            Dim h As Double = If(Height?.Points, Double.NaN)
            If Double.IsNaN(w) AndAlso Double.IsNaN(h) Then w = natural.Width
            If Double.IsNaN(h) Then h = w * natural.Height / natural.Width
            If Double.IsNaN(w) Then w = h * natural.Width / natural.Height
            If KeepRatio Then
                Dim scale As Double = Math.Min(w / natural.Width, h / natural.Height)
                w = natural.Width * scale
                h = natural.Height * scale
            End If
            Dim fit As Double = Math.Min(1, available / w)
            Return New XSize(w * fit, h * fit)
        End Function

        Friend Overrides Function OuterWidth(available As Double) As Double
            Dim around As Double = Margins.Left + Margins.Right + Paddings.Left + Paddings.Right
            Return Size(available - around).Width + around
        End Function

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Return Size(width).Height
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
            g.DrawImage(_image.ToXImage(_transparent), box)
        End Sub
    End Class

    Friend Class RuleBlock
        Inherits Block
        Implements IRule

        Public Property Pen As New Pen(New Color(System.Drawing.Color.Black)) Implements IRule.Pen

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Return Pen.Width
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
            g.DrawLine(Pen.ToXPen(), box.Left, box.Top + Pen.Width / 2, box.Right, box.Top + Pen.Width / 2)
        End Sub
    End Class

    Friend Class TableBlock
        Implements ITable

        Friend ReadOnly Rows As New List(Of RowBlock)

        Public Function AddRow() As ITableRow Implements ITable.AddRow
            Rows.Add(New RowBlock)
            Return Rows.Last()
        End Function
    End Class

    ''' <summary>Cells side by side, as high as the highest.</summary>
    Friend Class RowBlock
        Inherits Block
        Implements ITableRow

        Private ReadOnly _cells As New List(Of Box)
        Public Property KeepWithNext As Boolean Implements ITableRow.KeepWithNext

        Public Function AddCell() As ITableCell Implements ITableRow.AddCell
            _cells.Add(New Box)
            Return _cells.Last()
        End Function

        ''' <summary>Cells with a Width get it; the others share the rest.</summary>
        Private Function CellWidths(width As Double) As List(Of Double)
            Dim given As Double = _cells.Where(Function(c) c.Width IsNot Nothing).Sum(Function(c) c.Width.Resolve(width))
            Dim share As Double = (width - given) / Math.Max(1, _cells.Where(Function(c) c.Width Is Nothing).Count())
            Return _cells.Select(Function(c) If(c.Width?.Resolve(width), share)).ToList()
        End Function

        Protected Overrides Function ContentHeight(g As XGraphics, width As Double) As Double
            Dim widths As List(Of Double) = CellWidths(width)
            Return _cells.Select(Function(c, i) c.Measure(g, widths(i))).DefaultIfEmpty(0).Max()
        End Function

        Protected Overrides Sub DrawContent(g As XGraphics, box As XRect)
            Dim x As Double = box.X
            Dim widths As List(Of Double) = CellWidths(box.Width)
            For i As Integer = 0 To _cells.Count - 1
                _cells(i).Draw(g, x, box.Y, widths(i), box.Height)
                x += widths(i)
            Next
        End Sub
    End Class

    ''' <summary>A section: its content flows down pages of its size, a new page where the next piece does not fit.</summary>
    Friend Class ReportSection
        Implements ISection

        Private ReadOnly _content As New List(Of Object)
        Public Property PageSize As PageSize = PageSizes.A4 Implements ISection.PageSize
        Public Property PageOrientation As PageOrientation Implements ISection.PageOrientation
        Public ReadOnly Property PageMargins As New Insets With {.All = 36} Implements ISection.PageMargins
        Public ReadOnly Property PageNumbering As New PageNumbering Implements ISection.PageNumbering

        Private Function Add(Of T)(item As T) As T
            _content.Add(item)
            Return item
        End Function

        Public Function AddGroup() As IGroup Implements ISection.AddGroup
            Return Add(New Box)
        End Function

        Public Function AddRule() As IRule Implements ISection.AddRule
            Return Add(New RuleBlock)
        End Function

        Public Function AddTable() As ITable Implements ISection.AddTable
            Return Add(New TableBlock)
        End Function

        Public Sub AddPageBreak() Implements ISection.AddPageBreak
            Add(New PageBreak)
        End Sub

        Private ReadOnly Property PaperSize As XSize
            Get
                Return If(PageOrientation = PageOrientation.Landscape, New XSize(PageSize.Height, PageSize.Width), New XSize(PageSize.Width, PageSize.Height))
            End Get
        End Property

        ''' <summary>Adds the section's pages to the document, drawn; a row kept with the next moves to a new page with it.</summary>
        Friend Function Render(document As PdfDocument) As List(Of XGraphics)
            Dim pages As New List(Of XGraphics)
            Dim flow As List(Of Block) = _content.SelectMany(Function(item) If(TypeOf item Is TableBlock, CType(item, TableBlock).Rows.Cast(Of Block)(), {CType(item, Block)})).ToList()
            Dim width As Double = PaperSize.Width - PageMargins.Left - PageMargins.Right
            Dim bottom As Double = PaperSize.Height - PageMargins.Bottom
            Dim g As XGraphics = Nothing
            Dim y As Double
            Dim newPage = Sub()
                              Dim page As PdfPage = document.AddPage()
                              page.Width = PaperSize.Width
                              page.Height = PaperSize.Height
                              g = XGraphics.FromPdfPage(page)
                              pages.Add(g)
                              y = PageMargins.Top
                          End Sub
            newPage()
            For i As Integer = 0 To flow.Count - 1
                If TypeOf flow(i) Is PageBreak Then
                    If y > PageMargins.Top Then newPage()
                    Continue For
                End If
                Dim height As Double = flow(i).Measure(g, width)
                Dim needed As Double = height
                Dim j As Integer = i
                While TryCast(flow(j), RowBlock)?.KeepWithNext AndAlso j + 1 < flow.Count AndAlso TypeOf flow(j + 1) IsNot PageBreak
                    j += 1
                    needed += flow(j).Measure(g, width)
                End While
                If y + needed > bottom AndAlso y > PageMargins.Top Then newPage()
                flow(i).Draw(g, PageMargins.Left, y, width, height)
                y += height
            Next
            Return pages
        End Function

        ''' <summary>Draws the page number in the bottom margin of the section's page at the given index.</summary>
        Friend Sub DrawPageNumber(g As XGraphics, index As Integer, number As Integer, count As Integer)
            If PageNumbering.Template Is Nothing OrElse (PageNumbering.SkipFirst AndAlso index = 0) Then Return
            Dim text As String = PageNumbering.Template.Replace("<Report Page>", number.ToString()).Replace("<Report Count>", count.ToString())
            Dim font As XFont = PageNumbering.Style.Font.ToXFont()
            Dim size As XSize = g.MeasureString(text, font)
            Dim x As Double = PageMargins.Left + (PaperSize.Width - PageMargins.Left - PageMargins.Right - size.Width) * PageNumbering.Alignment.Horizontal.Share
            Dim y As Double = PaperSize.Height - PageMargins.Bottom + (PageMargins.Bottom - size.Height) * PageNumbering.Alignment.Vertical.Share
            g.DrawString(text, font, PageNumbering.Style.Brush.ToXBrush(), x, y, XStringFormats.TopLeft)
        End Sub
    End Class

End Namespace
