' Stand-in for the commercial report library's document model: sections of groups, texts, rules, tables and images.
Imports Infragistics.Documents.Reports.Graphics
Imports Infragistics.Documents.Reports.Report.Section
Imports Infragistics.Win.Layout

Namespace Infragistics.Documents.Reports.Report

    Public Enum FileFormat
        PDF
    End Enum

    Public Enum PageOrientation
        Portrait
        Landscape
    End Enum

    Public Enum PageNumberFormat
        None
    End Enum

    ''' <summary>A paper size in points.</summary>
    Public Class PageSize
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single

        Public Sub New(width As Single, height As Single)
            Me.Width = width
            Me.Height = height
        End Sub
    End Class

    Public NotInheritable Class PageSizes
        Public Shared ReadOnly A4 As New PageSize(595, 842)
    End Class

    ''' <summary>A place along one axis: its share of the free space before the content (0 start, 0.5 middle, 1 end).</summary>
    Public Class Alignment
        Friend ReadOnly Share As Double
        Public Shared ReadOnly Left As New Alignment(0)
        Public Shared ReadOnly Center As New Alignment(0.5)
        Public Shared ReadOnly Middle As New Alignment(0.5)
        Public Shared ReadOnly Bottom As New Alignment(1)
        Friend Shared ReadOnly Top As New Alignment(0)

        Private Sub New(share As Double)
            Me.Share = share
        End Sub
    End Class

    Public Class ContentAlignment
        Public Property Horizontal As Alignment = Alignment.Left
        Public Property Vertical As Alignment = Alignment.Top

        Public Sub New()
        End Sub

        Public Sub New(horizontal As Alignment, vertical As Alignment)
            Me.Horizontal = horizontal
            Me.Vertical = vertical
        End Sub
    End Class

    ''' <summary>A text's alignment; Justify spreads the words of every line but a paragraph's last.</summary>
    Public Class TextAlignment
        Inherits ContentAlignment
        Friend Justified As Boolean

        Public Shared ReadOnly Property Center As TextAlignment
            Get
                Return New TextAlignment With {.Horizontal = Alignment.Center}
            End Get
        End Property

        Public Shared ReadOnly Property Justify As TextAlignment
            Get
                Return New TextAlignment With {.Justified = True}
            End Get
        End Property
    End Class

    Public Class PageNumberAlignment
        Inherits ContentAlignment

        Public Sub New(horizontal As Alignment, vertical As Alignment)
            MyBase.New(horizontal, vertical)
        End Sub
    End Class

    ''' <summary>Page numbers drawn in every page's bottom margin; the template's "&lt;Report Page&gt;" and "&lt;Report Count&gt;" become the page number and count.</summary>
    Public Class PageNumbering
        Public Property Template As String
        Public Property SkipFirst As Boolean
        Public Property Alignment As New PageNumberAlignment(Global.Infragistics.Documents.Reports.Report.Alignment.Center, Global.Infragistics.Documents.Reports.Report.Alignment.Bottom)
        Public Property Style As New Text.Style(New Font("Arial", 8), Brushes.Black)
        Public Property Format As PageNumberFormat
    End Class

    Public Class Background
        Friend ReadOnly Brush As Brush

        Public Sub New(brush As Brush)
            Me.Brush = brush
        End Sub
    End Class

    Public Class Border
        Friend ReadOnly Pen As Pen

        Public Sub New(pen As Pen)
            Me.Pen = pen
        End Sub
    End Class

    Public Class Borders
        Public Property All As Border
    End Class

    Public MustInherit Class Width
        Friend MustOverride Function Resolve(available As Double) As Double
    End Class

    Public Class FixedWidth
        Inherits Width
        Private ReadOnly _points As Single

        Public Sub New(points As Single)
            _points = points
        End Sub

        Friend Overrides Function Resolve(available As Double) As Double
            Return _points
        End Function
    End Class

    ''' <summary>A width as a percentage of the width available.</summary>
    Public Class RelativeWidth
        Inherits Width
        Private ReadOnly _percent As Single

        Public Sub New(percent As Single)
            _percent = percent
        End Sub

        Friend Overrides Function Resolve(available As Double) As Double
            Return available * _percent / 100
        End Function
    End Class

    Public MustInherit Class Height
        Friend MustOverride ReadOnly Property Points As Double
    End Class

    Public Class FixedHeight
        Inherits Height
        Friend Overrides ReadOnly Property Points As Double

        Public Sub New(points As Single)
            Me.Points = points
        End Sub
    End Class

    ''' <summary>What every piece of a section has: margins outside, a background and borders, paddings inside.</summary>
    Public Interface IElement
        ReadOnly Property Margins As Insets
        ReadOnly Property Paddings As Insets
        Property Background As Background
        ReadOnly Property Borders As Borders
    End Interface

    Public Interface IGroup
        Inherits IElement
        Function AddText() As Text.IText
    End Interface

    Public Interface IRule
        Inherits IElement
        Property Pen As Pen
    End Interface

    Public Interface IImage
        Inherits IElement
        Property Width As Width
        Property Height As Height
        Property KeepRatio As Boolean
        ''' <summary>Makes the colour given as RRGGBB transparent.</summary>
        Sub SetTransparentColor(hex As String)
    End Interface

    ''' <summary>A document of sections; Publish writes it as a PDF.</summary>
    Public Class Report
        Private ReadOnly _sections As New List(Of ReportSection)

        Public Function AddSection() As ISection
            _sections.Add(New ReportSection)
            Return _sections.Last()
        End Function

        ''' <summary>Lays every section out on pages of its own, numbers the pages and saves the PDF.</summary>
        Public Sub Publish(fileName As String, format As FileFormat)
            Dim document As New PdfSharpCore.Pdf.PdfDocument()
            Dim rendered = _sections.Select(Function(s) (Owner:=s, Pages:=s.Render(document))).ToList()
            Dim count As Integer = rendered.Sum(Function(r) r.Pages.Count)
            Dim number As Integer = 0
            For Each part In rendered
                For i As Integer = 0 To part.Pages.Count - 1
                    number += 1
                    part.Owner.DrawPageNumber(part.Pages(i), i, number, count)
                Next
            Next
            document.Save(fileName)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Documents.Reports.Report.Section

    Public Interface ISection
        Property PageSize As PageSize
        Property PageOrientation As PageOrientation
        ReadOnly Property PageMargins As Insets
        ReadOnly Property PageNumbering As PageNumbering
        Function AddGroup() As IGroup
        Function AddRule() As IRule
        Function AddTable() As Table.ITable
        Sub AddPageBreak()
    End Interface

End Namespace

Namespace Infragistics.Documents.Reports.Report.Table

    Public Interface ITable
        Function AddRow() As ITableRow
    End Interface

    Public Interface ITableRow
        Inherits IElement
        ''' <summary>Keeps the row on the page of the row after it.</summary>
        Property KeepWithNext As Boolean
        Function AddCell() As ITableCell
    End Interface

    ''' <summary>A cell of a row: fixed or relative Width (the others share what is left), content stacked and aligned.</summary>
    Public Interface ITableCell
        Inherits IElement
        Property Width As Width
        Property Height As Height
        Property Alignment As ContentAlignment
        Function AddText() As Text.IText
        Function AddImage(image As Image) As IImage
    End Interface

End Namespace

Namespace Infragistics.Documents.Reports.Report.Text

    Public Class Style
        Public ReadOnly Property Font As Font
        Public ReadOnly Property Brush As Brush

        Public Sub New(font As Font, brush As Brush)
            Me.Font = font
            Me.Brush = brush
        End Sub
    End Class

    Public Interface IText
        Inherits IElement
        Property Alignment As TextAlignment
        Property Style As Style
        Sub AddContent(text As String)
        Sub AddLineBreak()
    End Interface

End Namespace
