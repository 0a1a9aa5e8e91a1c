Imports Belritro.Simplebim.Developer.Desktop
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Desktop.Modules
Imports Belritro.Simplebim.Developer.Desktop.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlGauge
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UltraRadialGauge As Infragistics.Win.DataVisualization.UltraRadialGauge

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.UltraRadialGauge = New Infragistics.Win.DataVisualization.UltraRadialGauge
        CType(Me.UltraRadialGauge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraRadialGauge
        '
        Me.UltraRadialGauge.AllowDrop = True
        Me.UltraRadialGauge.BackColor = System.Drawing.Color.White
        Me.UltraRadialGauge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraRadialGauge.Location = New System.Drawing.Point(0, 0)
        Me.UltraRadialGauge.MinorTickCount = 10.0R
        Me.UltraRadialGauge.Name = "Gauge"
        Me.UltraRadialGauge.NeedleBrush = New Infragistics.Win.DataVisualization.SolidColorBrush(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer)))
        Me.UltraRadialGauge.NeedlePivotBrush = New Infragistics.Win.DataVisualization.SolidColorBrush(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(44, Byte), Integer)))
        Me.UltraRadialGauge.ScaleBrush = New Infragistics.Win.DataVisualization.SolidColorBrush(System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer)))
        Me.UltraRadialGauge.Size = New System.Drawing.Size(415, 337)
        Me.UltraRadialGauge.TabIndex = 0
        Me.UltraRadialGauge.Text = "Gauge"
        '
        'ControlGauge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraRadialGauge)
        Me.Name = "ControlGauge"
        Me.Size = New System.Drawing.Size(415, 337)
        CType(Me.UltraRadialGauge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
