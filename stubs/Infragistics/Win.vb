' Stand-in for the commercial control library: shared settings, appearances, buttons and the check editor.

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum HAlign
        Center
    End Enum

    Public Enum VAlign
        Top
        Middle
    End Enum

    Public Enum ImageBackgroundStyle
        Centered
    End Enum

    Public Enum GradientStyle
        Horizontal
        ForwardDiagonal
    End Enum

    Public Enum UIElementBorderStyle
        Solid
        InsetSoft
    End Enum

    Public Enum UIElementButtonStyle
        [Default]
    End Enum

    Public Enum ToolTipTextStyle
        [Default]
        Formatted
    End Enum

    Public Enum ToolTipImage
        None
    End Enum

    ''' <summary>Font settings of an appearance; only Bold and SizeInPoints are painted.</summary>
    Public Class FontData
        Public Property Bold As DefaultableBoolean
        Public Property BoldAsString As String
        Public Property SizeInPoints As Single
    End Class

    ''' <summary>Looks of a grid part; the grid paints BackColor, ForeColor, FontData, TextVAlign and Image.</summary>
    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public ReadOnly Property FontData As New FontData
        Public Property Image As Image
        Public Property ImageBackgroundStyle As ImageBackgroundStyle
        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property TextHAlignAsString As String
        Public Property TextVAlign As VAlign
    End Class

    ''' <summary>The part of a control under a point: answers the row or the column there.</summary>
    Public Class UIElement
        Private ReadOnly _grid As UltraWinGrid.UltraGridBase
        Private ReadOnly _contexts As Object()

        Friend Sub New(grid As UltraWinGrid.UltraGridBase, ParamArray contexts As Object())
            _grid = grid
            _contexts = contexts
        End Sub

        Public Function ElementFromPoint(point As Point) As UIElement
            Return _grid.HitTest(point)
        End Function

        ''' <summary>The context of the given type (a row or a column), or Nothing.</summary>
        Public Function GetContext(type As Type) As Object
            Return _contexts.FirstOrDefault(Function(c) type.IsInstanceOfType(c))
        End Function
    End Class

    ''' <summary>Columns kept in order and found by key; a key that no column has fails.</summary>
    Public MustInherit Class KeyedColumns(Of T)
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, T)

        Public Sub AddRange(items As Object())
            For Each item As T In items
                Add(item)
            Next
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.Layout

    ''' <summary>Spacing on the four sides; All sets every side.</summary>
    Public Class Insets
        Public Property Left As Single
        Public Property Top As Single
        Public Property Right As Single
        Public Property Bottom As Single

        Public WriteOnly Property All As Single
            Set(value As Single)
                Left = value : Top = value : Right = value : Bottom = value
            End Set
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.Misc

    ''' <summary>A WinForms button.</summary>
    Public Class UltraButton
        Inherits Button
        Public Property AcceptsFocus As Boolean = True
        Public Property ShowFocusRect As Boolean = True
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinEditors

    ''' <summary>A WinForms check box.</summary>
    Public Class UltraCheckEditor
        Inherits CheckBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
