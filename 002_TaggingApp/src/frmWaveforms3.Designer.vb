<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWaveforms3
    Inherits DevExpress.XtraEditors.DirectXForm
    'DirectXForm overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'It may not be modified using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim SwiftPlotDiagram1 As DevExpress.XtraCharts.SwiftPlotDiagram = New DevExpress.XtraCharts.SwiftPlotDiagram()
        Dim Strip1 As DevExpress.XtraCharts.Strip = New DevExpress.XtraCharts.Strip()
        Dim XYDiagramPane1 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane2 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane3 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane4 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane5 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane6 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim XYDiagramPane7 As DevExpress.XtraCharts.XYDiagramPane = New DevExpress.XtraCharts.XYDiagramPane()
        Dim Legend1 As DevExpress.XtraCharts.Legend = New DevExpress.XtraCharts.Legend()
        Dim Legend2 As DevExpress.XtraCharts.Legend = New DevExpress.XtraCharts.Legend()
        Dim Series1 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter1 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView1 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series2 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter2 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView2 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series3 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter3 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView3 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series4 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter4 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView4 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series5 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter5 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView5 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series6 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter6 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView6 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series7 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter7 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView7 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim Series8 As DevExpress.XtraCharts.Series = New DevExpress.XtraCharts.Series()
        Dim SeriesPointCollectionDataAdapter8 As DevExpress.XtraCharts.SeriesPointCollectionDataAdapter = New DevExpress.XtraCharts.SeriesPointCollectionDataAdapter()
        Dim SwiftPlotSeriesView8 As DevExpress.XtraCharts.SwiftPlotSeriesView = New DevExpress.XtraCharts.SwiftPlotSeriesView()
        Dim ChartTitle5 As DevExpress.XtraCharts.ChartTitle = New DevExpress.XtraCharts.ChartTitle()
        Me.DirectXFormContainerControl1 = New DevExpress.XtraEditors.DirectXFormContainerControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.Label2 = New DevExpress.XtraEditors.LabelControl()
        Me.uctrlChannelPlayer1 = New TaggingApp.uctrlChannelPlayer()
        Me.ChartControl1 = New DevExpress.XtraCharts.ChartControl()
        Me.DirectXFormContainerControl1.SuspendLayout()
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotDiagram1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Strip1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XYDiagramPane7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Legend1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Legend2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Series8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SwiftPlotSeriesView8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DirectXFormContainerControl1
        '
        Me.DirectXFormContainerControl1.Controls.Add(Me.LabelControl1)
        Me.DirectXFormContainerControl1.Controls.Add(Me.Label2)
        Me.DirectXFormContainerControl1.Controls.Add(Me.uctrlChannelPlayer1)
        Me.DirectXFormContainerControl1.Controls.Add(Me.ChartControl1)
        Me.DirectXFormContainerControl1.Location = New System.Drawing.Point(1, 26)
        Me.DirectXFormContainerControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DirectXFormContainerControl1.Name = "DirectXFormContainerControl1"
        Me.DirectXFormContainerControl1.Size = New System.Drawing.Size(1590, 952)
        Me.DirectXFormContainerControl1.TabIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LabelControl1.Appearance.Options.UseBackColor = True
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(1482, 15)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(41, 19)
        Me.LabelControl1.TabIndex = 109
        Me.LabelControl1.Text = "Play:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
        Me.Label2.Appearance.Options.UseBackColor = True
        Me.Label2.Appearance.Options.UseFont = True
        Me.Label2.Location = New System.Drawing.Point(1247, 43)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 17)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "Double-Click on a channel to Play"
        '
        'uctrlChannelPlayer1
        '
        Me.uctrlChannelPlayer1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctrlChannelPlayer1.Location = New System.Drawing.Point(1462, 34)
        Me.uctrlChannelPlayer1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.uctrlChannelPlayer1.Name = "uctrlChannelPlayer1"
        Me.uctrlChannelPlayer1.Size = New System.Drawing.Size(93, 37)
        Me.uctrlChannelPlayer1.TabIndex = 107
        '
        'ChartControl1
        '
        Me.ChartControl1.AutoLayout = False
        Me.ChartControl1.BorderOptions.Color = System.Drawing.SystemColors.Highlight
        Me.ChartControl1.BorderOptions.Visibility = DevExpress.Utils.DefaultBoolean.[False]
        Me.ChartControl1.CacheToMemory = True
        Me.ChartControl1.CrosshairOptions.ArgumentLineColor = System.Drawing.Color.Tomato
        Me.ChartControl1.CrosshairOptions.HighlightPoints = False
        Me.ChartControl1.CrosshairOptions.ShowArgumentLabels = True
        Me.ChartControl1.CrosshairOptions.ShowCrosshairLabels = False
        Me.ChartControl1.CrosshairOptions.ShowOnlyInFocusedPane = False
        SwiftPlotDiagram1.AxisX.Label.ResolveOverlappingOptions.AllowRotate = False
        SwiftPlotDiagram1.AxisX.Label.ResolveOverlappingOptions.AllowStagger = False
        SwiftPlotDiagram1.AxisX.LabelVisibilityMode = DevExpress.XtraCharts.AxisLabelVisibilityMode.AutoGeneratedAndCustom
        Strip1.Color = System.Drawing.Color.CornflowerBlue
        Strip1.MaxLimit.AxisValueSerializable = "00:00:00.1000000"
        Strip1.MinLimit.AxisValueSerializable = "00:00:00"
        Strip1.Name = "Strip 1"
        Strip1.ShowInLegend = False
        Strip1.StripID = 0
        SwiftPlotDiagram1.AxisX.Strips.AddRange(New DevExpress.XtraCharts.Strip() {Strip1})
        SwiftPlotDiagram1.AxisX.Tickmarks.MinorVisible = False
        SwiftPlotDiagram1.AxisX.TimeSpanScaleOptions.AutoGrid = False
        SwiftPlotDiagram1.AxisX.TimeSpanScaleOptions.GridAlignment = DevExpress.XtraCharts.TimeSpanGridAlignment.Millisecond
        SwiftPlotDiagram1.AxisX.TimeSpanScaleOptions.GridSpacing = 100.0R
        SwiftPlotDiagram1.AxisX.Title.DXFont = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
        SwiftPlotDiagram1.AxisX.Title.Text = "Seconds"
        SwiftPlotDiagram1.AxisX.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        SwiftPlotDiagram1.AxisX.VisibleInPanesSerializable = "-1"
        SwiftPlotDiagram1.AxisX.WholeRange.AutoSideMargins = False
        SwiftPlotDiagram1.AxisX.WholeRange.EndSideMargin = 0.0R
        SwiftPlotDiagram1.AxisX.WholeRange.StartSideMargin = 0.0R
        SwiftPlotDiagram1.AxisY.Tickmarks.MinorVisible = False
        SwiftPlotDiagram1.AxisY.Title.DXFont = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
        SwiftPlotDiagram1.AxisY.VisibleInPanesSerializable = "-1;0;1;2;3;4;5;6"
        SwiftPlotDiagram1.AxisY.VisualRange.Auto = False
        SwiftPlotDiagram1.AxisY.VisualRange.MaxValueSerializable = "0.9"
        SwiftPlotDiagram1.AxisY.VisualRange.MinValueSerializable = "-0.9"
        SwiftPlotDiagram1.AxisY.WholeRange.Auto = False
        SwiftPlotDiagram1.AxisY.WholeRange.MaxValueSerializable = "1"
        SwiftPlotDiagram1.AxisY.WholeRange.MinValueSerializable = "-1"
        SwiftPlotDiagram1.DefaultPane.BorderVisible = False
        SwiftPlotDiagram1.DefaultPane.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        SwiftPlotDiagram1.DefaultPane.Title.Text = "Left Front"
        SwiftPlotDiagram1.DefaultPane.Title.TextColor = System.Drawing.SystemColors.ControlText
        SwiftPlotDiagram1.DefaultPane.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        SwiftPlotDiagram1.EnableAxisXScrolling = True
        SwiftPlotDiagram1.EnableAxisXZooming = True
        SwiftPlotDiagram1.PaneDistance = 3
        XYDiagramPane1.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane1.BorderVisible = False
        XYDiagramPane1.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane1.Name = "Pane 1"
        XYDiagramPane1.PaneID = 0
        XYDiagramPane1.Title.Text = "Right Front"
        XYDiagramPane1.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane1.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane2.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane2.BorderVisible = False
        XYDiagramPane2.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane2.Name = "Pane 2"
        XYDiagramPane2.PaneID = 1
        XYDiagramPane2.Title.Text = "Channel 3"
        XYDiagramPane2.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane2.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane3.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane3.BorderVisible = False
        XYDiagramPane3.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane3.Name = "Pane 3"
        XYDiagramPane3.PaneID = 2
        XYDiagramPane3.Title.Text = "Channel 4"
        XYDiagramPane3.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane3.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane4.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane4.BorderVisible = False
        XYDiagramPane4.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane4.Name = "Pane 4"
        XYDiagramPane4.PaneID = 3
        XYDiagramPane4.Title.Text = "Channel 5"
        XYDiagramPane4.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane4.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane5.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane5.BorderVisible = False
        XYDiagramPane5.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane5.Name = "Pane 5"
        XYDiagramPane5.PaneID = 4
        XYDiagramPane5.Title.Text = "Channel 6"
        XYDiagramPane5.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane5.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane6.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane6.BorderVisible = False
        XYDiagramPane6.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane6.Name = "Pane 6"
        XYDiagramPane6.PaneID = 5
        XYDiagramPane6.Title.Text = "Channel 7"
        XYDiagramPane6.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane6.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        XYDiagramPane7.BorderColor = System.Drawing.SystemColors.Highlight
        XYDiagramPane7.BorderVisible = False
        XYDiagramPane7.EnableAxisYScrolling = DevExpress.Utils.DefaultBoolean.[False]
        XYDiagramPane7.Name = "Pane 7"
        XYDiagramPane7.PaneID = 6
        XYDiagramPane7.Title.Text = "Channel 8"
        XYDiagramPane7.Title.TextColor = System.Drawing.SystemColors.ControlText
        XYDiagramPane7.Title.Visibility = DevExpress.Utils.DefaultBoolean.[True]
        SwiftPlotDiagram1.Panes.AddRange(New DevExpress.XtraCharts.XYDiagramPane() {XYDiagramPane1, XYDiagramPane2, XYDiagramPane3, XYDiagramPane4, XYDiagramPane5, XYDiagramPane6, XYDiagramPane7})
        SwiftPlotDiagram1.RuntimePaneCollapse = False
        SwiftPlotDiagram1.RuntimePaneResize = True
        SwiftPlotDiagram1.ZoomingOptions.AxisXMaxZoomPercent = 40000.0R
        SwiftPlotDiagram1.ZoomingOptions.AxisYMaxZoomPercent = 40000.0R
        Me.ChartControl1.Diagram = SwiftPlotDiagram1
        Me.ChartControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartControl1.Legend.AlignmentHorizontal = DevExpress.XtraCharts.LegendAlignmentHorizontal.Right
        Me.ChartControl1.Legend.DockTargetName = "Pane 1"
        Me.ChartControl1.Legend.LegendID = -1
        Me.ChartControl1.Legend.Name = "Default Legend"
        Me.ChartControl1.Legend.Visibility = DevExpress.Utils.DefaultBoolean.[False]
        Legend1.AlignmentHorizontal = DevExpress.XtraCharts.LegendAlignmentHorizontal.Right
        Legend1.LegendID = 0
        Legend1.Name = "Legend1"
        Legend1.Visibility = DevExpress.Utils.DefaultBoolean.[False]
        Legend2.AlignmentHorizontal = DevExpress.XtraCharts.LegendAlignmentHorizontal.Right
        Legend2.LegendID = 1
        Legend2.Name = "Legend2"
        Legend2.Visibility = DevExpress.Utils.DefaultBoolean.[False]
        Me.ChartControl1.Legends.AddRange(New DevExpress.XtraCharts.Legend() {Legend1, Legend2})
        Me.ChartControl1.Location = New System.Drawing.Point(0, 0)
        Me.ChartControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.ChartControl1.Name = "ChartControl1"
        Series1.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series1.DataAdapter = SeriesPointCollectionDataAdapter1
        Series1.DataSorted = True
        Series1.LegendName = "Legend1"
        Series1.Name = "Left"
        Series1.SeriesID = 0
        Series1.Tag = "1"
        Series1.View = SwiftPlotSeriesView1
        Series2.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series2.DataAdapter = SeriesPointCollectionDataAdapter2
        Series2.DataSorted = True
        Series2.Name = "Right"
        Series2.SeriesID = 1
        Series2.Tag = "2"
        SwiftPlotSeriesView2.PaneName = "Pane 1"
        Series2.View = SwiftPlotSeriesView2
        Series3.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series3.DataAdapter = SeriesPointCollectionDataAdapter3
        Series3.DataSorted = True
        Series3.LegendName = "Default Legend"
        Series3.Name = "Channel3"
        Series3.SeriesID = 2
        Series3.Tag = "3"
        SwiftPlotSeriesView3.PaneName = "Pane 2"
        Series3.View = SwiftPlotSeriesView3
        Series4.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series4.DataAdapter = SeriesPointCollectionDataAdapter4
        Series4.DataSorted = True
        Series4.Name = "Channel4"
        Series4.SeriesID = 3
        Series4.Tag = "4"
        SwiftPlotSeriesView4.PaneName = "Pane 3"
        Series4.View = SwiftPlotSeriesView4
        Series5.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series5.DataAdapter = SeriesPointCollectionDataAdapter5
        Series5.DataSorted = True
        Series5.Name = "Channel5"
        Series5.SeriesID = 4
        Series5.Tag = "5"
        SwiftPlotSeriesView5.PaneName = "Pane 4"
        Series5.View = SwiftPlotSeriesView5
        Series6.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series6.DataAdapter = SeriesPointCollectionDataAdapter6
        Series6.DataSorted = True
        Series6.Name = "Channel6"
        Series6.SeriesID = 5
        Series6.Tag = "6"
        SwiftPlotSeriesView6.PaneName = "Pane 5"
        Series6.View = SwiftPlotSeriesView6
        Series7.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series7.DataAdapter = SeriesPointCollectionDataAdapter7
        Series7.DataSorted = True
        Series7.Name = "Channel7"
        Series7.SeriesID = 6
        Series7.Tag = "7"
        SwiftPlotSeriesView7.PaneName = "Pane 6"
        Series7.View = SwiftPlotSeriesView7
        Series8.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.TimeSpan
        Series8.DataAdapter = SeriesPointCollectionDataAdapter8
        Series8.DataSorted = True
        Series8.Name = "Channel8"
        Series8.SeriesID = 7
        Series8.Tag = "8"
        SwiftPlotSeriesView8.PaneName = "Pane 7"
        Series8.View = SwiftPlotSeriesView8
        Me.ChartControl1.SeriesSerializable = New DevExpress.XtraCharts.Series() {Series1, Series2, Series3, Series4, Series5, Series6, Series7, Series8}
        Me.ChartControl1.SeriesTemplate.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.Numerical
        Me.ChartControl1.SeriesTemplate.DataSorted = True
        Me.ChartControl1.Size = New System.Drawing.Size(1590, 952)
        Me.ChartControl1.TabIndex = 106
        ChartTitle5.DXFont = New DevExpress.Drawing.DXFont("Tahoma", 15.75!)
        ChartTitle5.Text = " Channel Waveforms" & ChrW(160)
        ChartTitle5.TextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        ChartTitle5.TitleID = 0
        Me.ChartControl1.Titles.AddRange(New DevExpress.XtraCharts.ChartTitle() {ChartTitle5})
        '
        'frmWaveforms3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ChildControls.Add(Me.DirectXFormContainerControl1)
        Me.ClientSize = New System.Drawing.Size(1592, 979)
        Me.DoubleBuffered = True
        Me.IconOptions.ShowIcon = False
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "frmWaveforms3"
        Me.Text = "Waveforms3"
        Me.DirectXFormContainerControl1.ResumeLayout(False)
        Me.DirectXFormContainerControl1.PerformLayout()
        CType(Strip1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XYDiagramPane7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotDiagram1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Legend1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Legend2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SwiftPlotSeriesView8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Series8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DirectXFormContainerControl1 As DevExpress.XtraEditors.DirectXFormContainerControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents uctrlChannelPlayer1 As TaggingApp.uctrlChannelPlayer
    Friend WithEvents ChartControl1 As DevExpress.XtraCharts.ChartControl
End Class
