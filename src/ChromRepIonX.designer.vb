Partial Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim PaintElement1 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim GradientEffect1 As Infragistics.UltraChart.Resources.Appearance.GradientEffect = New Infragistics.UltraChart.Resources.Appearance.GradientEffect
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChromRepIonX))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraMain = New System.Windows.Forms.GroupBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.chtMain = New Infragistics.Win.UltraWinChart.UltraChart
        Me.grdMain = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.cboStream = New System.Windows.Forms.ComboBox
        Me.cboMain = New System.Windows.Forms.ComboBox
        Me.lblMain = New System.Windows.Forms.Label
        Me.lblError = New System.Windows.Forms.Label
        Me.lblStream = New System.Windows.Forms.Label
        Me.stbMain = New System.Windows.Forms.StatusStrip
        Me._stbMain_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbMain_Time = New System.Windows.Forms.ToolStripStatusLabel
        Me._stbMain_Panel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbMain_Conc = New System.Windows.Forms.ToolStripStatusLabel
        Me._stbMain_Panel5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tbrMain = New System.Windows.Forms.ToolStrip
        Me.ilsToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.AllVar = New System.Windows.Forms.ToolStripButton
        Me.Copy = New System.Windows.Forms.ToolStripButton
        Me.Print = New System.Windows.Forms.ToolStripButton
        Me.Options = New System.Windows.Forms.ToolStripButton
        Me.Help = New System.Windows.Forms.ToolStripButton
        Me.fraMain.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.chtMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.stbMain.SuspendLayout()
        Me.tbrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraMain
        '
        Me.fraMain.BackColor = System.Drawing.SystemColors.Control
        Me.fraMain.Controls.Add(Me.SplitContainer1)
        Me.fraMain.Controls.Add(Me.cboStream)
        Me.fraMain.Controls.Add(Me.cboMain)
        Me.fraMain.Controls.Add(Me.lblMain)
        Me.fraMain.Controls.Add(Me.lblError)
        Me.fraMain.Controls.Add(Me.lblStream)
        Me.fraMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMain.Location = New System.Drawing.Point(0, 36)
        Me.fraMain.Name = "fraMain"
        Me.fraMain.Padding = New System.Windows.Forms.Padding(0)
        Me.fraMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMain.Size = New System.Drawing.Size(529, 524)
        Me.fraMain.TabIndex = 3
        Me.fraMain.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 76)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.chtMain)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdMain)
        Me.SplitContainer1.Size = New System.Drawing.Size(517, 445)
        Me.SplitContainer1.SplitterDistance = 264
        Me.SplitContainer1.TabIndex = 17
        '
        'chtMain
        '
        Me.chtMain.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
        Me.chtMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chtMain.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement1.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.chtMain.Axis.PE = PaintElement1
        Me.chtMain.Axis.X.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.chtMain.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.chtMain.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.X.Labels.SeriesLabels.FormatString = ""
        Me.chtMain.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.chtMain.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.X.LineThickness = 1
        Me.chtMain.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.X.MajorGridLines.Visible = True
        Me.chtMain.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.X.MinorGridLines.Visible = False
        Me.chtMain.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.X.Visible = True
        Me.chtMain.Axis.X2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.chtMain.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.chtMain.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.chtMain.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.X2.Labels.SeriesLabels.FormatString = ""
        Me.chtMain.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.chtMain.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.chtMain.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.X2.Labels.Visible = False
        Me.chtMain.Axis.X2.LineThickness = 1
        Me.chtMain.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.X2.MajorGridLines.Visible = True
        Me.chtMain.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.X2.MinorGridLines.Visible = False
        Me.chtMain.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.X2.Visible = False
        Me.chtMain.Axis.Y.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.chtMain.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.chtMain.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.chtMain.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.chtMain.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Y.LineThickness = 1
        Me.chtMain.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Y.MajorGridLines.Visible = True
        Me.chtMain.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Y.MinorGridLines.Visible = False
        Me.chtMain.Axis.Y.TickmarkInterval = 40.0R
        Me.chtMain.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.Y.Visible = True
        Me.chtMain.Axis.Y2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.chtMain.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Y2.Labels.Visible = False
        Me.chtMain.Axis.Y2.LineThickness = 1
        Me.chtMain.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Y2.MajorGridLines.Visible = True
        Me.chtMain.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Y2.MinorGridLines.Visible = False
        Me.chtMain.Axis.Y2.TickmarkInterval = 40.0R
        Me.chtMain.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.Y2.Visible = False
        Me.chtMain.Axis.Z.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Z.Labels.ItemFormatString = ""
        Me.chtMain.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.chtMain.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Z.Labels.Visible = False
        Me.chtMain.Axis.Z.LineThickness = 1
        Me.chtMain.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Z.MajorGridLines.Visible = True
        Me.chtMain.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Z.MinorGridLines.Visible = False
        Me.chtMain.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.Z.Visible = False
        Me.chtMain.Axis.Z2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Z2.Labels.ItemFormatString = ""
        Me.chtMain.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.chtMain.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.chtMain.Axis.Z2.Labels.Visible = False
        Me.chtMain.Axis.Z2.LineThickness = 1
        Me.chtMain.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.chtMain.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Z2.MajorGridLines.Visible = True
        Me.chtMain.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.chtMain.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.chtMain.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.chtMain.Axis.Z2.MinorGridLines.Visible = False
        Me.chtMain.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.chtMain.Axis.Z2.Visible = False
        Me.chtMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.chtMain.ColorModel.AlphaLevel = CType(150, Byte)
        Me.chtMain.ColorModel.ColorBegin = System.Drawing.Color.Pink
        Me.chtMain.ColorModel.ColorEnd = System.Drawing.Color.DarkRed
        Me.chtMain.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        Me.chtMain.Effects.Effects.Add(GradientEffect1)
        Me.chtMain.Location = New System.Drawing.Point(-1, 3)
        Me.chtMain.Name = "chtMain"
        Me.chtMain.ScrollBarImage = CType(resources.GetObject("chtMain.ScrollBarImage"), System.Drawing.Bitmap)
        Me.chtMain.Size = New System.Drawing.Size(515, 258)
        Me.chtMain.TabIndex = 16
        Me.chtMain.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray
        Me.chtMain.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray
        '
        'grdMain
        '
        Me.grdMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMain.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy
        Me.grdMain.Location = New System.Drawing.Point(0, 3)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Size = New System.Drawing.Size(514, 187)
        Me.grdMain.TabIndex = 15
        '
        'cboStream
        '
        Me.cboStream.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStream.BackColor = System.Drawing.SystemColors.Window
        Me.cboStream.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStream.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStream.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStream.Location = New System.Drawing.Point(88, 36)
        Me.cboStream.Name = "cboStream"
        Me.cboStream.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStream.Size = New System.Drawing.Size(433, 21)
        Me.cboStream.TabIndex = 14
        '
        'cboMain
        '
        Me.cboMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboMain.BackColor = System.Drawing.SystemColors.Window
        Me.cboMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMain.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMain.Location = New System.Drawing.Point(88, 12)
        Me.cboMain.Name = "cboMain"
        Me.cboMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboMain.Size = New System.Drawing.Size(433, 21)
        Me.cboMain.TabIndex = 11
        '
        'lblMain
        '
        Me.lblMain.BackColor = System.Drawing.SystemColors.Control
        Me.lblMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMain.Location = New System.Drawing.Point(8, 16)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMain.Size = New System.Drawing.Size(77, 13)
        Me.lblMain.TabIndex = 12
        Me.lblMain.Text = "Column"
        '
        'lblError
        '
        Me.lblError.AutoSize = True
        Me.lblError.BackColor = System.Drawing.SystemColors.Control
        Me.lblError.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblError.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblError.Location = New System.Drawing.Point(116, 60)
        Me.lblError.Name = "lblError"
        Me.lblError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblError.Size = New System.Drawing.Size(152, 13)
        Me.lblError.TabIndex = 9
        Me.lblError.Text = "No Valid Columns Were Found"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblError.Visible = False
        '
        'lblStream
        '
        Me.lblStream.BackColor = System.Drawing.SystemColors.Control
        Me.lblStream.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStream.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStream.Location = New System.Drawing.Point(8, 40)
        Me.lblStream.Name = "lblStream"
        Me.lblStream.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStream.Size = New System.Drawing.Size(93, 13)
        Me.lblStream.TabIndex = 13
        Me.lblStream.Text = "Reference inlet"
        '
        'stbMain
        '
        Me.stbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._stbMain_Panel1, Me.stbMain_Time, Me._stbMain_Panel3, Me.stbMain_Conc, Me._stbMain_Panel5})
        Me.stbMain.Location = New System.Drawing.Point(0, 560)
        Me.stbMain.Name = "stbMain"
        Me.stbMain.Size = New System.Drawing.Size(529, 22)
        Me.stbMain.TabIndex = 1
        '
        '_stbMain_Panel1
        '
        Me._stbMain_Panel1.AutoSize = False
        Me._stbMain_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._stbMain_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me._stbMain_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._stbMain_Panel1.Name = "_stbMain_Panel1"
        Me._stbMain_Panel1.Size = New System.Drawing.Size(33, 22)
        Me._stbMain_Panel1.Text = "Time:"
        Me._stbMain_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbMain_Time
        '
        Me.stbMain_Time.AutoSize = False
        Me.stbMain_Time.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stbMain_Time.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stbMain_Time.Margin = New System.Windows.Forms.Padding(0)
        Me.stbMain_Time.Name = "stbMain_Time"
        Me.stbMain_Time.Size = New System.Drawing.Size(202, 22)
        Me.stbMain_Time.Spring = True
        Me.stbMain_Time.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_stbMain_Panel3
        '
        Me._stbMain_Panel3.AutoSize = False
        Me._stbMain_Panel3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._stbMain_Panel3.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me._stbMain_Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me._stbMain_Panel3.Name = "_stbMain_Panel3"
        Me._stbMain_Panel3.Size = New System.Drawing.Size(76, 22)
        Me._stbMain_Panel3.Text = "Concentration:"
        Me._stbMain_Panel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbMain_Conc
        '
        Me.stbMain_Conc.AutoSize = False
        Me.stbMain_Conc.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stbMain_Conc.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stbMain_Conc.Margin = New System.Windows.Forms.Padding(0)
        Me.stbMain_Conc.Name = "stbMain_Conc"
        Me.stbMain_Conc.Size = New System.Drawing.Size(202, 22)
        Me.stbMain_Conc.Spring = True
        Me.stbMain_Conc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_stbMain_Panel5
        '
        Me._stbMain_Panel5.AutoSize = False
        Me._stbMain_Panel5.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._stbMain_Panel5.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me._stbMain_Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me._stbMain_Panel5.Name = "_stbMain_Panel5"
        Me._stbMain_Panel5.Size = New System.Drawing.Size(106, 21)
        Me._stbMain_Panel5.Spring = True
        Me._stbMain_Panel5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrMain
        '
        Me.tbrMain.AutoSize = False
        Me.tbrMain.CanOverflow = False
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.ImageList = Me.ilsToolbar
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllVar, Me.Copy, Me.Print, Me.Options, Me.Help})
        Me.tbrMain.Location = New System.Drawing.Point(0, 0)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(529, 36)
        Me.tbrMain.TabIndex = 0
        '
        'ilsToolbar
        '
        Me.ilsToolbar.ImageStream = CType(resources.GetObject("ilsToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsToolbar.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ilsToolbar.Images.SetKeyName(0, "Copy")
        Me.ilsToolbar.Images.SetKeyName(1, "Print")
        Me.ilsToolbar.Images.SetKeyName(2, "Help")
        Me.ilsToolbar.Images.SetKeyName(3, "Form")
        Me.ilsToolbar.Images.SetKeyName(4, "Option")
        '
        'AllVar
        '
        Me.AllVar.ImageKey = "Form"
        Me.AllVar.Name = "AllVar"
        Me.AllVar.Size = New System.Drawing.Size(54, 33)
        Me.AllVar.Text = "Variables"
        Me.AllVar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AllVar.ToolTipText = "Display all variables table"
        '
        'Copy
        '
        Me.Copy.ImageKey = "Copy"
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(36, 33)
        Me.Copy.Text = "Copy"
        Me.Copy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copy.ToolTipText = "Copy current view"
        '
        'Print
        '
        Me.Print.ImageKey = "Print"
        Me.Print.Name = "Print"
        Me.Print.Size = New System.Drawing.Size(33, 33)
        Me.Print.Text = "Print"
        Me.Print.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Print.ToolTipText = "Print current view"
        '
        'Options
        '
        Me.Options.ImageKey = "Option"
        Me.Options.Name = "Options"
        Me.Options.Size = New System.Drawing.Size(48, 33)
        Me.Options.Text = "Options"
        Me.Options.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Options.ToolTipText = "Modify display and numerical options"
        '
        'Help
        '
        Me.Help.ImageKey = "Help"
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(32, 33)
        Me.Help.Text = "Help"
        Me.Help.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Help.ToolTipText = "Display help"
        '
        'ChromRepIonX
        '
        Me.Controls.Add(Me.fraMain)
        Me.Controls.Add(Me.stbMain)
        Me.Controls.Add(Me.tbrMain)
        Me.Name = "ChromRepIonX"
        Me.Size = New System.Drawing.Size(529, 582)
        Me.fraMain.ResumeLayout(False)
        Me.fraMain.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.chtMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.stbMain.ResumeLayout(False)
        Me.stbMain.PerformLayout()
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
