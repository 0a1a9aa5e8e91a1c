Imports App.Reflection

Partial Public Class ControlSimplebimForIDAICEQuickView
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeLayout()
        ' Components created on this container (the data source, exporter and tooltip manager) are
        ' disposed when the container is disposed. Anything else that needs disposing should also
        ' take Me.components.
        Me.components = New System.ComponentModel.Container()
        ' A parent index of -1 makes this the root band. It is the only band shown, because
        ' ViewStyle is SingleBand.
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand(ResourceStrings.StringLookup.GetString(13130), -1)
        ' Each grid column key is the same lookup key as the matching UltraDataColumn created
        ' below. The grid binds columns by key, so changing one key without the other leaves a
        ' column unbound.
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(13146))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(13162))
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(13180))
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(568))
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(13198))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn(ResourceStrings.StringLookup.GetString(13218))
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(13146))
        Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(13162))
        Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(13180))
        Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(568))
        Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(13198))
        Dim UltraDataColumn6 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn(ResourceStrings.StringLookup.GetString(13218))
        Me._mainTitle = New System.Windows.Forms.Label()
        Me._statusIcon = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ugResults = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.dsResults = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.ugbuttonWritePDF = New Infragistics.Win.Misc.UltraButton()
        Me.UpdateButton = New Infragistics.Win.Misc.UltraButton()
        Me.ugPDFWriter = New Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter(Me.components)
        Me.UltraToolTipManagerValidation = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        ' Every BeginInit and SuspendLayout started here is closed at the end of this method.
        ' Settings made in between are applied together, so the pairs must stay balanced and all
        ' property assignments must stay between them.
        CType(Me._statusIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ugResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_mainTitle
        '
        Me._mainTitle.AutoSize = True
        Me._mainTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' X of 84 comes from column 0: the 64-pixel icon plus a 10-pixel margin on each side.
        Me._mainTitle.Location = New System.Drawing.Point(84, 10)
        Me._mainTitle.Margin = New System.Windows.Forms.Padding(0, 10, 0, 10)
        Me._mainTitle.Name = "_mainTitle"
        ' A height of 64 plus the 10-pixel top and bottom margins makes row 0 84 pixels high, the
        ' same as the icon cell (64 + 10 + 10).
        Me._mainTitle.Size = New System.Drawing.Size(480, 64)
        Me._mainTitle.TabIndex = 5
        '
        '_statusIcon
        '
        Me._statusIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me._statusIcon.Location = New System.Drawing.Point(10, 10)
        Me._statusIcon.Margin = New System.Windows.Forms.Padding(10, 10, 10, 10)
        ' The minimum size keeps the auto-sized first column from shrinking below 64x64, so with
        ' margins it is always at least 84 wide.
        Me._statusIcon.MinimumSize = New System.Drawing.Size(64, 64)
        Me._statusIcon.Name = "_statusIcon"
        Me._statusIcon.Size = New System.Drawing.Size(64, 64)
        Me._statusIcon.TabIndex = 2
        Me._statusIcon.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        ' Column 0 holds the icon (auto width), column 1 the title (all remaining width), column 2
        ' the buttons (auto width). Row 0 has the icon, title and update button, row 1 the grid
        ' across all three columns, and row 2 the PDF button at the right.
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me._statusIcon, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._mainTitle, 1, 0)
        ' The grid is placed in column 0, and SetColumnSpan below stretches it over all three
        ' columns.
        Me.TableLayoutPanel1.Controls.Add(Me.ugResults, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ugbuttonWritePDF, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.UpdateButton, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        ' Row 2 is 24 high: the 20-pixel PDF button plus a 2-pixel margin above and below.
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        ' At 661x500 the grid gets 500 - 84 - 24 = 392 pixels of height, less 2 + 2 of margin,
        ' which gives 388.
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(661, 500)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ugResults
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ugResults, 3)
        ' The grid takes its columns and rows from this data source; the band layout below only
        ' styles those columns.
        Me.ugResults.DataSource = Me.dsResults
        Me.ugResults.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        ' With cells disabled and RowSelect, a click selects the whole row and never opens a cell
        ' editor.
        UltraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        Appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Top
        UltraGridColumn1.CellAppearance = Appearance1
        UltraGridColumn1.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        UltraGridColumn1.Header.Caption = ""
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.MinWidth = 32
        UltraGridColumn1.RowLayoutColumnInfo.CellInsets.Bottom = 3
        UltraGridColumn1.RowLayoutColumnInfo.CellInsets.Top = 3
        ' In ColumnLayout mode cells are placed by OriginX/OriginY, not by VisiblePosition. Each
        ' row reads: icon, two text cells, the button with column six under it, then the fourth
        ' column. So the fourth column appears after the button even though its VisiblePosition is
        ' 3.
        UltraGridColumn1.RowLayoutColumnInfo.OriginX = 0
        UltraGridColumn1.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn1.RowLayoutColumnInfo.SpanX = 1
        ' SpanY 2 makes the cell cover both layout rows, so it sits beside both the button and the
        ' cell under it.
        UltraGridColumn1.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn1.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn1.Width = 32
        UltraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        UltraGridColumn2.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        UltraGridColumn2.CellMultiLine = Infragistics.Win.DefaultableBoolean.True
        UltraGridColumn2.Header.Caption = ResourceStrings.StringLookup.GetString(13364)
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn2.RowLayoutColumnInfo.CellInsets.Bottom = 3
        UltraGridColumn2.RowLayoutColumnInfo.CellInsets.Top = 3
        UltraGridColumn2.RowLayoutColumnInfo.OriginX = 1
        UltraGridColumn2.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn2.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(250, 0)
        UltraGridColumn2.RowLayoutColumnInfo.SpanX = 1
        UltraGridColumn2.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn2.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn2.Width = 197
        UltraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        UltraGridColumn3.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        UltraGridColumn3.CellMultiLine = Infragistics.Win.DefaultableBoolean.True
        UltraGridColumn3.Header.Caption = ResourceStrings.StringLookup.GetString(13376)
        UltraGridColumn3.Header.VisiblePosition = 2
        UltraGridColumn3.RowLayoutColumnInfo.CellInsets.Bottom = 3
        UltraGridColumn3.RowLayoutColumnInfo.CellInsets.Top = 3
        UltraGridColumn3.RowLayoutColumnInfo.OriginX = 2
        UltraGridColumn3.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn3.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(250, 0)
        UltraGridColumn3.RowLayoutColumnInfo.SpanX = 1
        UltraGridColumn3.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn3.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn3.Width = 199
        ' ActivateOnly lets the cell take focus, so its text can be selected, but it cannot be
        ' edited.
        UltraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly
        UltraGridColumn4.CellMultiLine = Infragistics.Win.DefaultableBoolean.True
        UltraGridColumn4.Header.Caption = ResourceStrings.StringLookup.GetString(13392)
        UltraGridColumn4.Header.VisiblePosition = 3
        UltraGridColumn4.RowLayoutColumnInfo.CellInsets.Bottom = 3
        UltraGridColumn4.RowLayoutColumnInfo.CellInsets.Top = 3
        UltraGridColumn4.RowLayoutColumnInfo.OriginX = 4
        UltraGridColumn4.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn4.RowLayoutColumnInfo.SpanX = 1
        UltraGridColumn4.RowLayoutColumnInfo.SpanY = 2
        ' WeightX 1 gives this column any spare row width; the other columns keep their preferred
        ' widths.
        UltraGridColumn4.RowLayoutColumnInfo.WeightX = 1.0!
        UltraGridColumn4.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn4.Width = 160
        ' Always draws the camera button in every row, not only in the active one.
        UltraGridColumn5.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always
        ' ActivateOnly rather than Disabled, so the cell button can still be clicked.
        UltraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly
        Appearance2.Image = My.Resources.camera_32
        Appearance2.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance2.ImageVAlign = Infragistics.Win.VAlign.Top
        UltraGridColumn5.CellButtonAppearance = Appearance2
        UltraGridColumn5.Header.Caption = ""
        UltraGridColumn5.Header.VisiblePosition = 4
        UltraGridColumn5.MinWidth = 32
        UltraGridColumn5.RowLayoutColumnInfo.CellInsets.Top = 3
        UltraGridColumn5.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.Bottom
        ' Keeps the button cell at least 32x32 pixels whatever the row height.
        UltraGridColumn5.RowLayoutColumnInfo.MinimumCellSize = New System.Drawing.Size(32, 32)
        UltraGridColumn5.RowLayoutColumnInfo.OriginX = 3
        UltraGridColumn5.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn5.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 32)
        UltraGridColumn5.RowLayoutColumnInfo.SpanX = 1
        ' SpanY 1 leaves layout row 1 under the button free for column six.
        UltraGridColumn5.RowLayoutColumnInfo.SpanY = 1
        UltraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button
        UltraGridColumn5.Width = 32
        UltraGridColumn6.Header.VisiblePosition = 5
        UltraGridColumn6.MinWidth = 32
        UltraGridColumn6.RowLayoutColumnInfo.CellInsets.Bottom = 3
        ' With no label, no header appears over the space below the button.
        UltraGridColumn6.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None
        UltraGridColumn6.RowLayoutColumnInfo.OriginX = 3
        ' OriginY 1 puts this column directly under the button. WeightY 1 gives it the spare row
        ' height, so the button stays at the top.
        UltraGridColumn6.RowLayoutColumnInfo.OriginY = 1
        UltraGridColumn6.RowLayoutColumnInfo.SpanX = 1
        UltraGridColumn6.RowLayoutColumnInfo.SpanY = 1
        UltraGridColumn6.RowLayoutColumnInfo.WeightY = 1.0!
        UltraGridColumn6.Width = 32
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3, UltraGridColumn4, UltraGridColumn5, UltraGridColumn6})
        UltraGridBand1.Override.ButtonStyle = CType(25, Infragistics.Win.UIElementButtonStyle)
        UltraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        ' Each row can be resized on its own, but only by dragging row borders. MinRowHeight 1
        ' sets no practical floor.
        UltraGridBand1.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Free
        UltraGridBand1.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowBordersOnly
        ' ColumnLayout is what makes the Origin, Span and Weight settings above take effect.
        UltraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout
        Me.ugResults.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Appearance3.FontData.BoldAsString = ResourceStrings.StringLookup.GetString(13420)
        Appearance3.FontData.SizeInPoints = 10.0!
        Appearance3.TextHAlignAsString = ResourceStrings.StringLookup.GetString(13432)
        Me.ugResults.DisplayLayout.CaptionAppearance = Appearance3
        Me.ugResults.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.True
        Me.ugResults.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty
        Me.ugResults.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty
        Appearance4.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance4.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.BorderColor = System.Drawing.SystemColors.Window
        Me.ugResults.DisplayLayout.GroupByBox.Appearance = Appearance4
        Appearance5.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugResults.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance5
        Me.ugResults.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Appearance6.BackColor = System.Drawing.SystemColors.ControlLight
        Appearance6.BackColor2 = System.Drawing.SystemColors.Control
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Appearance6.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugResults.DisplayLayout.GroupByBox.PromptAppearance = Appearance6
        ' One scroll region in each direction means the grid cannot be split.
        Me.ugResults.DisplayLayout.MaxColScrollRegions = 1
        Me.ugResults.DisplayLayout.MaxRowScrollRegions = 1
        ' Column moving, swapping and filtering are off, as are sort indicators on the columns, so
        ' the arrangement and row order set here stay as shown.
        Me.ugResults.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugResults.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugResults.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
        Me.ugResults.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugResults.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugResults.DisplayLayout.Override.MinRowHeight = 1
        Me.ugResults.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        ' Only whole rows can be selected, and only one at a time.
        Me.ugResults.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugResults.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugResults.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugResults.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugResults.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.ugResults.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Horizontal
        Me.ugResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugResults.Location = New System.Drawing.Point(2, 86)
        Me.ugResults.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ugResults.Name = "ugResults"
        Me.ugResults.Size = New System.Drawing.Size(657, 388)
        Me.ugResults.StyleSetName = "SimplebimStyle"
        Me.ugResults.TabIndex = 7
        Me.ugResults.Text = ResourceStrings.StringLookup.GetString(13480)
        '
        'Results data source
        '
        Me.dsResults.AllowAdd = False
        Me.dsResults.AllowDelete = False
        ' Only the first data column gets an explicit type; the other five keep the default
        ' DataType.
        UltraDataColumn1.DataType = System.Type.GetTypeFromHandle(ModuleResolver.GetRuntimeTypeHandle(16777255))
        Me.dsResults.Band.Columns.AddRange(New Object() {UltraDataColumn1, UltraDataColumn2, UltraDataColumn3, UltraDataColumn4, UltraDataColumn5, UltraDataColumn6})
        '
        'ugbuttonWritePDF
        '
        Me.ugbuttonWritePDF.AutoSize = True
        Me.ugbuttonWritePDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugbuttonWritePDF.Location = New System.Drawing.Point(566, 478)
        Me.ugbuttonWritePDF.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ugbuttonWritePDF.Name = "ugbuttonWritePDF"
        Me.ugbuttonWritePDF.Size = New System.Drawing.Size(93, 20)
        Me.ugbuttonWritePDF.TabIndex = 8
        Me.ugbuttonWritePDF.Text = ResourceStrings.StringLookup.GetString(13556)
        '
        'UpdateButton
        '
        Me.UpdateButton.AcceptsFocus = False
        Me.UpdateButton.Dock = System.Windows.Forms.DockStyle.Fill
        ' X of 574 = 661 - 10 margin - 77 width.
        Me.UpdateButton.Location = New System.Drawing.Point(574, 10)
        Me.UpdateButton.Margin = New System.Windows.Forms.Padding(10, 10, 10, 10)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.ShowFocusRect = False
        Me.UpdateButton.Size = New System.Drawing.Size(77, 64)
        Me.UpdateButton.TabIndex = 9
        Me.UpdateButton.Text = ResourceStrings.StringLookup.GetString(13610)
        '
        'PDF exporter
        '
        Me.ugPDFWriter.TargetPaperOrientation = Infragistics.Documents.Reports.Report.PageOrientation.Landscape
        Me.ugPDFWriter.TargetPaperSize = New Infragistics.Documents.Reports.Report.PageSize(595.0!, 842.0!)
        '
        'Tool tip manager
        '
        Me.UltraToolTipManagerValidation.AutoPopDelay = 0
        Me.UltraToolTipManagerValidation.ContainingControl = Me
        Me.UltraToolTipManagerValidation.InitialDelay = 1000000
        ' Formatted lets tooltip text carry formatting markup instead of being shown as plain
        ' text.
        Me.UltraToolTipManagerValidation.ToolTipTextStyle = Infragistics.Win.ToolTipTextStyle.Formatted
        '
        'ControlSimplebimForIDAICEQuickView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "ControlSimplebimForIDAICEQuickView"
        Me.Size = New System.Drawing.Size(661, 500)
        ' Closes the init and layout suspensions opened at the top. PerformLayout then lays the
        ' table out once, with all children in place.
        CType(Me._statusIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.ugResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsResults, System.ComponentModel.ISupportInitialize).EndInit()
        ' False means no layout is forced here; it runs when the control is next shown or resized.
        Me.ResumeLayout(False)

    End Sub

End Class
