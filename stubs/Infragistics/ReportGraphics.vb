' Stand-in for the commercial report library's graphics: colours, brushes, pens, fonts and images, drawn with PdfSharpCore.
Imports PdfSharpCore.Drawing

Namespace Infragistics.Documents.Reports.Graphics

    Public Class Color
        Friend ReadOnly Value As System.Drawing.Color

        Public Sub New(color As System.Drawing.Color)
            Value = color
        End Sub

        ''' <summary>The colour as RRGGBB.</summary>
        Public Function ToHex() As String
            Return $"{Value.R:X2}{Value.G:X2}{Value.B:X2}"
        End Function
    End Class

    Public Class Brush
        Private ReadOnly _color As System.Drawing.Color

        Friend Sub New(color As System.Drawing.Color)
            _color = color
        End Sub

        Friend Function ToXBrush() As XBrush
            Return New XSolidBrush(XColor.FromArgb(_color.ToArgb()))
        End Function
    End Class

    ''' <summary>
    ''' Only five named brushes here, unlike the library's Brushes and Pens, which offer the full
    ''' set of named colours.
    ''' </summary>
    Public NotInheritable Class Brushes
        Public Shared ReadOnly Black As New Brush(System.Drawing.Color.Black)
        Public Shared ReadOnly DarkGray As New Brush(System.Drawing.Color.DarkGray)
        Public Shared ReadOnly LightGray As New Brush(System.Drawing.Color.LightGray)
        Public Shared ReadOnly LightYellow As New Brush(System.Drawing.Color.LightYellow)
        Public Shared ReadOnly SteelBlue As New Brush(System.Drawing.Color.SteelBlue)
    End Class

    Public Class Pen
        Private ReadOnly _color As Color
        Public Property Width As Single = 1

        Public Sub New(color As Color)
            _color = color
        End Sub

        Friend Function ToXPen() As XPen
            Return New XPen(XColor.FromArgb(_color.Value.ToArgb()), Width)
        End Function
    End Class

    Public NotInheritable Class Pens
        Public Shared ReadOnly Property LightGray As Pen
            Get
                Return New Pen(New Color(System.Drawing.Color.LightGray))
            End Get
        End Property
    End Class

    <Flags>
    Public Enum FontStyle
        Regular = 0
        Bold = 1
        Italic = 2
    End Enum

    Public Class Font
        Public ReadOnly Property Name As String
        Public ReadOnly Property Size As Single
        Public ReadOnly Property Style As FontStyle

        Public Sub New(name As String, size As Single, Optional style As FontStyle = FontStyle.Regular)
            Me.Name = name
            Me.Size = size
            Me.Style = style
        End Sub

        ''' <summary>The font, or DejaVu Sans in its size and style where the system lacks the family.</summary>
        Friend Function ToXFont() As XFont
            Dim font As New XFont(Name, Size, CType(Style, XFontStyle))
            Return If(font.FontFamily.Name = Name, font, New XFont("DejaVu Sans", Size, CType(Style, XFontStyle)))
        End Function
    End Class

    Public Enum ImageCompressors
        Flate
    End Enum

    Public Class ImagePreferences
        Public Property Compressor As ImageCompressors
    End Class

    ''' <summary>A bitmap for a report.</summary>
    Public Class Image
        Friend ReadOnly Bitmap As System.Drawing.Image
        ''' <summary>
        ''' Compressor is stored but never read in this stub, since ToXImage always embeds a PNG
        ''' copy, whereas the library encodes the image with the chosen compressor.
        ''' </summary>
        Public ReadOnly Property Preferences As New ImagePreferences

        Public Sub New(image As System.Drawing.Image)
            Bitmap = image
        End Sub

        ''' <summary>The bitmap as PNG, with the given colour (if any) made transparent.</summary>
        Friend Function ToXImage(transparent As System.Drawing.Color?) As XImage
            Dim bytes As Byte()
            Using copy As New System.Drawing.Bitmap(Bitmap), stream As New IO.MemoryStream()
                If transparent.HasValue Then copy.MakeTransparent(transparent.Value)
                copy.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
                bytes = stream.ToArray()
            End Using
            Return XImage.FromStream(Function() New IO.MemoryStream(bytes))
        End Function
    End Class

End Namespace
