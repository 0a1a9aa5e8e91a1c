' Stand-in for the commercial control library's tool tip manager.

Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Public Property ToolTipText As String
        Public Property ToolTipTextFormatted As String
        Public Property ToolTipTextStyle As ToolTipTextStyle

        ''' <summary>The text is shown; the image, title and enabled state are not.</summary>
        Public Sub New(toolTipText As String, toolTipImage As ToolTipImage, toolTipTitle As String, enabled As DefaultableBoolean)
            Me.ToolTipText = toolTipText
        End Sub
    End Class

    ''' <summary>
    ''' Shows a control's tool tip beside the mouse when asked. A formatted text shows the base64 PNG
    ''' data in it as the image and the rest as text.
    ''' </summary>
    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly _infos As New Dictionary(Of Control, UltraToolTipInfo)
        Private _window As ToolTipWindow
        ''' <summary>
        ''' AutoPopDelay and InitialDelay are stored but nothing here reads them, and a tip appears
        ''' only when ShowToolTip is called; the library's manager shows a tip by itself once the
        ''' mouse has rested on the control for InitialDelay, and hides it after AutoPopDelay.
        ''' </summary>
        Public Property AutoPopDelay As Integer
        Public Property InitialDelay As Integer
        Public Property ContainingControl As ContainerControl
        Public Property ToolTipTextStyle As ToolTipTextStyle

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        ''' <summary>The tip hides when the mouse leaves the control.</summary>
        Public Sub SetUltraToolTip(control As Control, info As UltraToolTipInfo)
            If Not _infos.ContainsKey(control) Then AddHandler control.MouseLeave, Sub(sender, e) HideToolTip()
            _infos(control) = info
        End Sub

        Public Sub ShowToolTip(control As Control)
            Dim info As UltraToolTipInfo = Nothing
            If Not _infos.TryGetValue(control, info) Then Return
            HideToolTip()
            Dim style As ToolTipTextStyle = If(info.ToolTipTextStyle = ToolTipTextStyle.Default, ToolTipTextStyle, info.ToolTipTextStyle)
            Dim text As String = If(style = ToolTipTextStyle.Formatted, info.ToolTipTextFormatted, info.ToolTipText)
            Dim image As Image = Nothing
            Dim png As Match = Regex.Match(text, "iVBORw0KGgo[A-Za-z0-9+/]*=*")
            If png.Success Then
                image = Image.FromStream(New IO.MemoryStream(Convert.FromBase64String(png.Value)))
                text = text.Remove(png.Index, png.Length)
            End If
            _window = New ToolTipWindow(image, text.Trim()) With {.Location = Cursor.Position + New Size(16, 16)}
            _window.Show()
        End Sub

        Public Sub HideToolTip()
            _window?.Dispose()
            _window = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then HideToolTip()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>A borderless window with the image above the text.</summary>
        Private Class ToolTipWindow
            Inherits Form

            Private ReadOnly _image As Image
            Private ReadOnly _text As String

            Public Sub New(image As Image, text As String)
                _image = image
                _text = text
                FormBorderStyle = FormBorderStyle.None
                ShowInTaskbar = False
                TopMost = True
                StartPosition = FormStartPosition.Manual
                BackColor = SystemColors.Info
                Dim textSize As Size = TextRenderer.MeasureText(text, Font)
                Dim imageSize As Size = If(image Is Nothing, Size.Empty, image.Size)
                ClientSize = New Size(Math.Max(imageSize.Width, textSize.Width) + 8, imageSize.Height + textSize.Height + 8)
            End Sub

            Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
                Get
                    Return True
                End Get
            End Property

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                e.Graphics.DrawRectangle(SystemPens.InfoText, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
                If _image IsNot Nothing Then e.Graphics.DrawImage(_image, 4, 4, _image.Width, _image.Height)
                TextRenderer.DrawText(e.Graphics, _text, Font, New Point(4, 4 + If(_image Is Nothing, 0, _image.Height)), SystemColors.InfoText)
            End Sub
        End Class
    End Class

End Namespace
