<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlGaugeLayout
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing AndAlso _controls IsNot Nothing Then
                DetachFromModel()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TLP_Gauges = New System.Windows.Forms.TableLayoutPanel()
        Me.SuspendLayout()
        '
        'TLP_Gauges
        '
        Me.TLP_Gauges.ColumnCount = 1
        Me.TLP_Gauges.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_Gauges.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Gauges.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Gauges.Location = New System.Drawing.Point(0, 0)
        Me.TLP_Gauges.Name = "TLP_Gauges"
        Me.TLP_Gauges.RowCount = 1
        Me.TLP_Gauges.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_Gauges.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 278.0!))
        Me.TLP_Gauges.Size = New System.Drawing.Size(261, 278)
        Me.TLP_Gauges.TabIndex = 0
        '
        'ControlGaugeLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TLP_Gauges)
        Me.Name = "ControlGaugeLayout"
        Me.Size = New System.Drawing.Size(261, 278)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TLP_Gauges As TableLayoutPanel
End Class
