Imports Belritro.Simplebim.Developer.Desktop.Players

''' <summary>
''' Hosts one to nine ControlGauge instances in TLP_Gauges; every gauge is given the same model
''' player passed in here.
''' </summary>
Public Class ControlGaugeLayout
    Private WithEvents _modelPlayer As SingleModelPlayer
    Private _controls As List(Of ControlGauge)

    Public Sub New(modelPlayer As SingleModelPlayer, layout As GaugeLayoutOption)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _modelPlayer = modelPlayer

        ' Layout stays suspended while the styles and children change, so the table is laid out
        ' once at PerformLayout below.
        TLP_Gauges.SuspendLayout()
        _controls = New List(Of ControlGauge)
        ' The designer's styles are cleared so that only the chosen layout option decides the
        ' column and row sizing.
        TLP_Gauges.ColumnStyles.Clear()
        TLP_Gauges.RowStyles.Clear()

        Select Case layout
            Case GaugeLayoutOption.one
                Dim cg As ControlGauge = New ControlGauge(_modelPlayer)
                TLP_Gauges.Controls.Add(cg, 0, 0)
                TLP_Gauges.SetColumn(cg, 0)
                TLP_Gauges.SetRow(cg, 0)
            Case GaugeLayoutOption.two
                TLP_Gauges.ColumnCount = 2
                ' The first column takes the first gauge's own width and the second column gets
                ' the remaining space.
                TLP_Gauges.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                TLP_Gauges.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
                TLP_Gauges.RowCount = 1
                TLP_Gauges.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                TLP_Gauges.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
                Dim cg1 As ControlGauge = New ControlGauge(_modelPlayer)
                Dim cg2 As ControlGauge = New ControlGauge(_modelPlayer)
                TLP_Gauges.Controls.Add(cg1, 0, 0)
                TLP_Gauges.Controls.Add(cg2, 1, 0)
            Case GaugeLayoutOption.three, GaugeLayoutOption.twoXtwo, GaugeLayoutOption.threeXthree
                ' One row of three, two rows of two or three rows of three gauges, every cell the
                ' same size.
                Dim columnCount As Integer = If(layout = GaugeLayoutOption.twoXtwo, 2, 3)
                Dim rowCount As Integer = If(layout = GaugeLayoutOption.three, 1, columnCount)
                TLP_Gauges.ColumnCount = columnCount
                TLP_Gauges.RowCount = rowCount
                For column As Integer = 0 To columnCount - 1
                    TLP_Gauges.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100 / columnCount))
                Next
                For row As Integer = 0 To rowCount - 1
                    TLP_Gauges.RowStyles.Add(New RowStyle(SizeType.Percent, 100 / rowCount))
                Next
                For index As Integer = 0 To columnCount * rowCount - 1
                    TLP_Gauges.Controls.Add(New ControlGauge(_modelPlayer), index Mod columnCount, index \ columnCount)
                Next
            Case Else
        End Select
        ' The gauges are kept so that DetachFromModel makes each of them let go of the player.
        _controls.AddRange(TLP_Gauges.Controls.OfType(Of ControlGauge)())
        TLP_Gauges.ResumeLayout(False)
        TLP_Gauges.PerformLayout()
    End Sub

    ''' <summary>
    ''' Every gauge lets go of the player: when the host closes the palette, and when the layout is
    ''' disposed.
    ''' </summary>
    Friend Sub DetachFromModel()
        _controls.ForEach(Sub(gauge) gauge.DetachFromModel())
    End Sub
End Class
