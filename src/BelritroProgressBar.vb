''' <summary>
''' Draws the value with a percent sign, centred in bold 18-point Arial, over the bar. PaintText
''' runs when Value is set and again after the base control has handled messages 15 and 133, so the
''' base painting does not cover the text.
''' </summary>
Public Class BelritroProgressBar
    Inherits System.Windows.Forms.ProgressBar
#Region "Methods"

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

        Using graphics As Graphics = CreateGraphics(), font As New Font("Arial", 18, FontStyle.Bold)
            ' Centres with integer division: a 200-pixel-wide bar and 40-pixel-wide text give 100
            ' - 20 = 80.
            Dim textHDis As Integer = ((Me.Width \ 2) - (CInt(graphics.MeasureString(Me.Value.ToString() + "%", font).Width) \ 2))
            Dim textVDis As Integer = ((Me.Height \ 2) - (CInt(graphics.MeasureString(Me.Value.ToString() + "%", font).Height) \ 2))
            graphics.DrawString(Me.Value.ToString() + "%", font, System.Drawing.Brushes.Black, New PointF(textHDis, textVDis))
        End Using
    End Sub

#End Region

#Region "Overrides"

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
