' Stand-in for the Infragistics chart control (UltraChart), which no registry serves.
' UltraChart draws its composite chart with GDI+: for each chart area its plot box within the
' axes' extents, the X and Y axes with labels over their custom ranges, then each scatter layer's
' series (the X and Y columns of its DataTable) as points joined by lines in the series' colour,
' the left and bottom titles and the legends of the layers' series labels. Moving the mouse near a
' drawn point raises DataItemOver with that point's x and y, moving away raises DataItemOut;
' CopyToClipboard puts an image of the chart on the clipboard. The designer's other settings are
' kept as plain values.

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports Infragistics.UltraChart.Core.Layers
Imports Infragistics.UltraChart.Core.Primitives
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Events
Imports Infragistics.UltraChart.Shared.Styles

Namespace Infragistics.Win.UltraWinChart

    Public Class UltraChart
        Inherits Control
        Implements ISupportInitialize

        ' Distance in pixels within which the mouse is over a drawn point.
        Private Const HoverDistance As Integer = 6

        Private ReadOnly mDrawn As New List(Of DrawnPoint)
        Private mOver As DrawnPoint

        Public Event DataItemOver As EventHandler(Of ChartDataEventArgs)
        Public Event DataItemOut As EventHandler(Of ChartDataEventArgs)

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            BackColor = Color.White
            CompositeChart = New CompositeChartAppearance(Me)
            Series = New ChartItems(Of XYSeries)(Me)
        End Sub

        Public Property ChartType() As ChartType
        Public ReadOnly Property Axis() As New AxisAppearances
        Public ReadOnly Property ColorModel() As New ColorAppearance
        Public ReadOnly Property Effects() As New EffectsAppearance
        Public ReadOnly Property Tooltips() As New TooltipsAppearance
        Public Property ScrollBarImage() As Bitmap
        Public ReadOnly Property CompositeChart() As CompositeChartAppearance
        Public ReadOnly Property Series() As ChartItems(Of XYSeries)
        Public ReadOnly Property TitleLeft() As New TitleAppearance
        Public ReadOnly Property TitleBottom() As New TitleAppearance

        Public Sub CopyToClipboard()
            Dim image As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            Using g As Graphics = Graphics.FromImage(image)
                Draw(g, image.Size, New List(Of DrawnPoint))
            End Using
            Clipboard.SetImage(image)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            mDrawn.Clear()
            Draw(e.Graphics, ClientSize, mDrawn)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim nearest As DrawnPoint = Nothing
            Dim best As Single = HoverDistance * HoverDistance
            For Each point As DrawnPoint In mDrawn
                Dim dx As Single = point.Location.X - e.X
                Dim dy As Single = point.Location.Y - e.Y
                If dx * dx + dy * dy <= best Then
                    best = dx * dx + dy * dy
                    nearest = point
                End If
            Next
            If nearest Is mOver Then Return
            LeavePoint()
            If nearest IsNot Nothing Then
                mOver = nearest
                RaiseEvent DataItemOver(Me, New ChartDataEventArgs(New Primitive(nearest.X, nearest.Y)))
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            LeavePoint()
        End Sub

        Private Sub LeavePoint()
            If mOver Is Nothing Then Return
            Dim left As DrawnPoint = mOver
            mOver = Nothing
            RaiseEvent DataItemOut(Me, New ChartDataEventArgs(New Primitive(left.X, left.Y)))
        End Sub

        ''' <summary>
        ''' Draws the whole chart into g over a surface of the given size and lists the data points
        ''' drawn inside the plot boxes in drawn.
        ''' </summary>
        Private Sub Draw(ByVal g As Graphics, ByVal size As Size, ByVal drawn As List(Of DrawnPoint))
            g.Clear(BackColor)
            ' Any chart type other than Composite and CompositeChart leaves only the background in
            ' this stub. UltraChart itself renders its column, line, pie and other chart types
            ' from the same settings.
            If ChartType <> ChartType.Composite AndAlso ChartType <> ChartType.CompositeChart Then Return
            Dim inner As New Rectangle(Point.Empty, size)
            Dim titleHeight As Integer = Font.Height + 4
            Using brush As New SolidBrush(ForeColor)
                If TitleLeft.Visible AndAlso TitleLeft.Text <> "" Then
                    Dim state As GraphicsState = g.Save()
                    g.TranslateTransform(0, size.Height)
                    g.RotateTransform(-90)
                    g.DrawString(TitleLeft.Text, Font, brush, New RectangleF(0, 0, size.Height, titleHeight), TitleFormat(TitleLeft))
                    g.Restore(state)
                    inner.X += titleHeight
                    inner.Width -= titleHeight
                End If
                If TitleBottom.Visible AndAlso TitleBottom.Text <> "" Then
                    inner.Height -= titleHeight
                    g.DrawString(TitleBottom.Text, Font, brush, New RectangleF(inner.X, inner.Bottom, inner.Width, titleHeight), TitleFormat(TitleBottom))
                End If
            End Using

            Dim plots As New Dictionary(Of ChartArea, Rectangle)
            For Each area As ChartArea In CompositeChart.ChartAreas
                plots(area) = DrawArea(g, area, inner)
            Next
            For Each layer As ChartLayerAppearance In CompositeChart.ChartLayers
                ' Only scatter layers are drawn here, and a layer of any other chart type is
                ' skipped. UltraChart also draws its other layer types, such as line and column
                ' layers, in a composite chart.
                If layer.ChartType = ChartType.ScatterChart AndAlso layer.ChartArea IsNot Nothing AndAlso plots.ContainsKey(layer.ChartArea) Then
                    DrawScatterLayer(g, layer, plots(layer.ChartArea), drawn)
                End If
            Next
            For Each legend As CompositeLegend In CompositeChart.Legends
                DrawLegend(g, legend, size)
            Next
        End Sub

        Private Shared Function TitleFormat(ByVal title As TitleAppearance) As StringFormat
            Return New StringFormat With {.Alignment = title.HorizontalAlign, .LineAlignment = StringAlignment.Center}
        End Function

        ''' <summary>
        ''' Draws an area's plot box, inset from the given bounds by the extent of each axis on its
        ''' side (X below, Y left, X2 above, Y2 right), with the labels of the X and Y axes, and
        ''' returns the box.
        ''' </summary>
        Private Function DrawArea(ByVal g As Graphics, ByVal area As ChartArea, ByVal bounds As Rectangle) As Rectangle
            Dim left, top, right, bottom As Integer
            For Each axis As AxisItem In area.Axes
                Select Case axis.OrientationType
                    Case AxisNumber.X_Axis : bottom = axis.Extent
                    Case AxisNumber.Y_Axis : left = axis.Extent
                    Case AxisNumber.X2_Axis : top = axis.Extent
                    Case AxisNumber.Y2_Axis : right = axis.Extent
                End Select
            Next
            Dim plot As New Rectangle(bounds.X + left, bounds.Y + top,
                                      Math.Max(1, bounds.Width - left - right), Math.Max(1, bounds.Height - top - bottom))
            If Not Axis.BackColor.IsEmpty Then
                Using brush As New SolidBrush(Axis.BackColor)
                    g.FillRectangle(brush, plot)
                End Using
            End If
            g.DrawRectangle(Pens.Gray, plot)
            For Each axis As AxisItem In area.Axes
                ' This stub gives ticks and labels only to the X and Y axes. It draws no axis line
                ' and no grid line, even when MajorGridLines or MinorGridLines are visible.
                ' UltraChart also labels X2 and Y2 axes and draws visible grid lines.
                If axis.Visible AndAlso axis.Labels.Visible AndAlso
                   (axis.OrientationType = AxisNumber.X_Axis OrElse axis.OrientationType = AxisNumber.Y_Axis) Then
                    DrawAxisLabels(g, axis, plot)
                End If
            Next
            Return plot
        End Function

        ''' <summary>
        ''' Ticks and labels at every TickmarkPercentage of the axis range (a quarter when unset),
        ''' formatted by the "DATA_VALUE:format" of the item format string.
        ''' </summary>
        Private Sub DrawAxisLabels(ByVal g As Graphics, ByVal axis As AxisItem, ByVal plot As Rectangle)
            ' The stub always spaces ticks by TickmarkPercentage across RangeMin to RangeMax, and
            ' it ignores TickmarkStyle, TickmarkInterval and RangeType. UltraChart spaces ticks by
            ' TickmarkInterval under its data-interval style, and it works out its own range
            ' unless RangeType is custom.
            Dim steps As Integer = If(axis.TickmarkPercentage > 0, Math.Max(1, CInt(100 / axis.TickmarkPercentage)), 4)
            Dim labelFont As Font = If(axis.Labels.Font, Font)
            Dim isX As Boolean = axis.OrientationType = AxisNumber.X_Axis
            Using brush As New SolidBrush(If(axis.Labels.FontColor.IsEmpty, ForeColor, axis.Labels.FontColor))
                For i As Integer = 0 To steps
                    Dim value As Double = axis.RangeMin + (axis.RangeMax - axis.RangeMin) * i / steps
                    Dim text As String = FormatLabel(axis.Labels.ItemFormatString, value)
                    Dim textSize As SizeF = g.MeasureString(text, labelFont)
                    Dim state As GraphicsState = g.Save()
                    If isX Then
                        Dim x As Single = plot.Left + plot.Width * CSng(i / steps)
                        g.DrawLine(Pens.Gray, x, plot.Bottom, x, plot.Bottom + 4)
                        g.TranslateTransform(x, plot.Bottom + 5)
                        Select Case axis.Labels.Orientation
                            Case TextOrientation.VerticalLeftFacing
                                g.RotateTransform(-90)
                                g.DrawString(text, labelFont, brush, -textSize.Width, -textSize.Height / 2)
                            Case TextOrientation.VerticalRightFacing
                                g.RotateTransform(90)
                                g.DrawString(text, labelFont, brush, 0, -textSize.Height / 2)
                            Case Else
                                g.DrawString(text, labelFont, brush, -textSize.Width / 2, 0)
                        End Select
                    Else
                        Dim y As Single = plot.Bottom - plot.Height * CSng(i / steps)
                        g.DrawLine(Pens.Gray, plot.Left - 4, y, plot.Left, y)
                        g.DrawString(text, labelFont, brush, plot.Left - 5 - textSize.Width, y - textSize.Height / 2)
                    End If
                    g.Restore(state)
                Next
            End Using
        End Sub

        Private Shared Function FormatLabel(ByVal itemFormat As String, ByVal value As Double) As String
            Dim match As Match = Regex.Match(If(itemFormat, ""), "<DATA_VALUE:([^>]*)>")
            If match.Success Then Return itemFormat.Replace(match.Value, value.ToString(match.Groups(1).Value))
            Return value.ToString("G4")
        End Function

        ''' <summary>
        ''' Each series' rows as points on the layer's axes, clipped to the plot box, joined by
        ''' lines when the layer says so, with dots when its icon is Dot.
        ''' </summary>
        Private Sub DrawScatterLayer(ByVal g As Graphics, ByVal layer As ChartLayerAppearance, ByVal plot As Rectangle, ByVal drawn As List(Of DrawnPoint))
            Dim look As ScatterChartAppearance = TryCast(layer.ChartTypeAppearance, ScatterChartAppearance)
            If layer.AxisX Is Nothing OrElse layer.AxisY Is Nothing OrElse look Is Nothing Then Return
            Dim xSpan As Double = layer.AxisX.RangeMax - layer.AxisX.RangeMin
            Dim ySpan As Double = layer.AxisY.RangeMax - layer.AxisY.RangeMin
            If xSpan = 0 Then xSpan = 1
            If ySpan = 0 Then ySpan = 1
            Dim state As GraphicsState = g.Save()
            g.SetClip(plot)
            For Each series As XYSeries In layer.Series
                Dim points As New List(Of PointF)
                For Each value As PointD In series.Data.Values()
                    Dim px As Double = plot.Left + (value.X - layer.AxisX.RangeMin) / xSpan * plot.Width
                    Dim py As Double = plot.Bottom - (value.Y - layer.AxisY.RangeMin) / ySpan * plot.Height
                    Dim location As New PointF(CSng(Math.Max(-100000, Math.Min(100000, px))), CSng(Math.Max(-100000, Math.Min(100000, py))))
                    points.Add(location)
                    If plot.Contains(Point.Round(location)) Then drawn.Add(New DrawnPoint(location, value.X, value.Y))
                Next
                Dim colour As Color = If(series.PEs.Count > 0, series.PEs(0).Fill, ForeColor)
                Using pen As New Pen(colour, Math.Max(1, look.LineAppearance.Thickness)), brush As New SolidBrush(colour)
                    If look.ConnectWithLines AndAlso points.Count > 1 Then g.DrawLines(pen, points.ToArray)
                    ' This stub gives a marker only to the Dot icon, and any other icon draws no
                    ' marker at all. UltraChart draws its other symbol icons as their own shapes.
                    If look.Icon = SymbolIcon.Dot Then
                        For Each location As PointF In points
                            g.FillEllipse(brush, location.X - 2, location.Y - 2, 4, 4)
                        Next
                    End If
                End Using
            Next
            g.Restore(state)
        End Sub

        ''' <summary>
        ''' A box at the legend's bounds (in percent of the chart) filled as its PE says, with one
        ''' line per series of its layers: a stroke in the series' colour and the series' label.
        ''' </summary>
        Private Sub DrawLegend(ByVal g As Graphics, ByVal legend As CompositeLegend, ByVal size As Size)
            ' The stub always reads Bounds as percent of the chart and ignores BoundsMeasureType.
            ' UltraChart reads Bounds as pixels when that property says so.
            Dim box As New Rectangle(legend.Bounds.X * size.Width \ 100, legend.Bounds.Y * size.Height \ 100,
                                     Math.Max(1, legend.Bounds.Width * size.Width \ 100), Math.Max(1, legend.Bounds.Height * size.Height \ 100))
            If legend.PE.ElementType = PaintElementType.Gradient Then
                Dim mode As LinearGradientMode = If(legend.PE.FillGradientStyle = GradientStyle.Horizontal, LinearGradientMode.Horizontal, LinearGradientMode.Vertical)
                Using brush As New LinearGradientBrush(box, legend.PE.Fill, legend.PE.FillStopColor, mode)
                    g.FillRectangle(brush, box)
                End Using
            End If
            If legend.Border.Thickness > 0 Then
                Using pen As New Pen(Color.Gray, legend.Border.Thickness)
                    g.DrawRectangle(pen, box)
                End Using
            End If
            Dim entries As New List(Of XYSeries)
            For Each layer As ChartLayerAppearance In legend.ChartLayers
                entries.AddRange(layer.Series)
            Next
            If entries.Count = 0 Then Return
            ' The entries share the box's height, a line of text each at most.
            Dim lineHeight As Integer = Math.Max(1, Math.Min(Font.Height, (box.Height - 2) \ entries.Count))
            Dim y As Integer = box.Top + 1
            Using brush As New SolidBrush(ForeColor)
                For Each series As XYSeries In entries
                    Dim colour As Color = If(series.PEs.Count > 0, series.PEs(0).Fill, ForeColor)
                    Using pen As New Pen(colour, 2)
                        g.DrawLine(pen, box.Left + 3, y + lineHeight \ 2, box.Left + 15, y + lineHeight \ 2)
                    End Using
                    g.DrawString(series.Label, Font, brush, box.Left + 18, y + (lineHeight - Font.Height) \ 2)
                    y += lineHeight
                Next
            End Using
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Class DrawnPoint
            Public ReadOnly Location As PointF
            Public ReadOnly X, Y As Double

            Public Sub New(ByVal location As PointF, ByVal x As Double, ByVal y As Double)
                Me.Location = location
                Me.X = x
                Me.Y = y
            End Sub
        End Class
    End Class

End Namespace

Namespace Infragistics.UltraChart.Core.Primitives

    ''' <summary>A drawn data point: Value(0) is its x, Value(1) its y.</summary>
    Public Class Primitive
        Public Sub New(ByVal x As Double, ByVal y As Double)
            Value = New Double() {x, y}
        End Sub

        Public ReadOnly Property Value() As Double()
    End Class

End Namespace

Namespace Infragistics.UltraChart.Shared.Events

    Public Class ChartDataEventArgs
        Inherits EventArgs

        Public Sub New(ByVal primitive As Primitive)
            Me.Primitive = primitive
        End Sub

        Public ReadOnly Property Primitive() As Primitive
    End Class

End Namespace

Namespace Infragistics.UltraChart.Resources.Appearance

    ''' <summary>A list whose changes make its chart draw again.</summary>
    Public Class ChartItems(Of T)
        Inherits Collection(Of T)

        Private ReadOnly mChart As Control

        Friend Sub New(ByVal chart As Control)
            mChart = chart
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            mChart.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            mChart.Invalidate()
        End Sub
    End Class

    Public Class CompositeChartAppearance
        Friend Sub New(ByVal chart As Control)
            ChartAreas = New ChartItems(Of ChartArea)(chart)
            ChartLayers = New ChartItems(Of ChartLayerAppearance)(chart)
            Legends = New ChartItems(Of CompositeLegend)(chart)
        End Sub

        Public ReadOnly Property ChartAreas() As ChartItems(Of ChartArea)
        Public ReadOnly Property ChartLayers() As ChartItems(Of ChartLayerAppearance)
        Public ReadOnly Property Legends() As ChartItems(Of CompositeLegend)
    End Class

    Public Class ChartArea
        Public ReadOnly Property Axes() As New List(Of AxisItem)
    End Class

    Public Class AxisItem
        Public Property OrientationType() As AxisNumber
        Public Property DataType() As AxisDataType
        Public Property SetLabelAxisType() As SetLabelAxisType
        Public ReadOnly Property Labels() As New AxisLabelAppearance
        Public Property RangeType() As AxisRangeType
        Public Property RangeMin() As Double
        Public Property RangeMax() As Double
        ''' <summary>Pixels between the plot box and the chart's edge on this axis' side.</summary>
        Public Property Extent() As Integer
        Public Property TickmarkStyle() As AxisTickStyle
        Public Property TickmarkPercentage() As Double
        Public Property TickmarkInterval() As Double
        Public ReadOnly Property ScrollScale() As New ScrollScaleAppearance
        Public ReadOnly Property Margin() As New AxisMargin
        Public Property Visible() As Boolean = True
        Public Property LineThickness() As Integer
        Public ReadOnly Property MajorGridLines() As New GridLinesAppearance
        Public ReadOnly Property MinorGridLines() As New GridLinesAppearance
    End Class

    ''' <summary>The chart's own axes, as the designer sets them.</summary>
    Public Class AxisAppearances
        Public Property BackColor() As Color
        Public Property PE() As PaintElement
        Public ReadOnly Property X() As New AxisItem
        Public ReadOnly Property X2() As New AxisItem
        Public ReadOnly Property Y() As New AxisItem
        Public ReadOnly Property Y2() As New AxisItem
        Public ReadOnly Property Z() As New AxisItem
        Public ReadOnly Property Z2() As New AxisItem
    End Class

    Public Class AxisLabelAppearance
        Private mSeriesLabels As AxisLabelAppearance

        Public Property Font() As Font
        Public Property FontColor() As Color
        Public Property HorizontalAlign() As StringAlignment
        Public Property VerticalAlign() As StringAlignment
        Public Property ItemFormatString() As String
        Public Property FormatString() As String
        Public ReadOnly Property Layout() As New LabelLayoutAppearance
        Public Property Orientation() As TextOrientation
        Public Property Visible() As Boolean = True

        Public ReadOnly Property SeriesLabels() As AxisLabelAppearance
            Get
                If mSeriesLabels Is Nothing Then mSeriesLabels = New AxisLabelAppearance
                Return mSeriesLabels
            End Get
        End Property
    End Class

    Public Class LabelLayoutAppearance
        Public Property Behavior() As AxisLabelLayoutBehaviors
    End Class

    Public Class GridLinesAppearance
        Public Property AlphaLevel() As Byte
        Public Property Color() As Color
        Public Property DrawStyle() As LineDrawStyle
        Public Property Visible() As Boolean
    End Class

    Public Class ScrollScaleAppearance
        Public Property Visible() As Boolean
    End Class

    Public Class AxisMargin
        Public ReadOnly Property Far() As New MarginValue
    End Class

    Public Class MarginValue
        Public Property Value() As Double
    End Class

    Public Class ColorAppearance
        Public Property AlphaLevel() As Byte
        Public Property ColorBegin() As Color
        Public Property ColorEnd() As Color
        Public Property ModelStyle() As ColorModels
    End Class

    Public Class EffectsAppearance
        Public ReadOnly Property Effects() As New List(Of GradientEffect)
    End Class

    Public Class GradientEffect
    End Class

    Public Class TooltipsAppearance
        Public Property HighlightFillColor() As Color
        Public Property HighlightOutlineColor() As Color
        Public Property TooltipControl() As Object
    End Class

    Public Class TitleAppearance
        Public Property Visible() As Boolean = True
        Public Property Text() As String = ""
        Public Property HorizontalAlign() As StringAlignment
    End Class

    Public Class PaintElement
        Public Sub New()
        End Sub

        Public Sub New(ByVal fill As Color)
            Me.Fill = fill
        End Sub

        Public Property ElementType() As PaintElementType
        Public Property Fill() As Color
        Public Property FillStopColor() As Color
        Public Property FillGradientStyle() As GradientStyle
    End Class

    Public Class XYSeries
        Public Property Label() As String = ""
        Public ReadOnly Property Data() As New XYDataAppearance
        Public ReadOnly Property PEs() As New List(Of PaintElement)
    End Class

    ''' <summary>Where a series takes its points: two columns of a DataTable.</summary>
    Public Class XYDataAppearance
        Public Property DataSource() As Object
        Public Property ValueXColumn() As String
        Public Property ValueYColumn() As String

        ''' <summary>The rows whose two columns both hold numbers, in table order.</summary>
        Friend Function Values() As List(Of PointD)
            Dim points As New List(Of PointD)
            Dim table As DataTable = TryCast(DataSource, DataTable)
            If table Is Nothing OrElse Not table.Columns.Contains(ValueXColumn) OrElse Not table.Columns.Contains(ValueYColumn) Then Return points
            For Each row As DataRow In table.Rows
                Dim x, y As Double
                If Double.TryParse(Convert.ToString(row(ValueXColumn)), x) AndAlso Double.TryParse(Convert.ToString(row(ValueYColumn)), y) Then
                    points.Add(New PointD(x, y))
                End If
            Next
            Return points
        End Function
    End Class

    Friend Structure PointD
        Public ReadOnly X, Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Class ChartLayerAppearance
        Private mChartType As ChartType

        Public Property ChartArea() As ChartArea
        Public Property AxisX() As AxisItem
        Public Property AxisY() As AxisItem
        Public ReadOnly Property Series() As New List(Of XYSeries)

        ''' <summary>The settings of the layer's chart type: a ScatterChartAppearance for a scatter layer.</summary>
        Public ReadOnly Property ChartTypeAppearance() As Object

        Public Property ChartType() As ChartType
            Get
                Return mChartType
            End Get
            Set(ByVal value As ChartType)
                mChartType = value
                _ChartTypeAppearance = If(value = ChartType.ScatterChart, New ScatterChartAppearance, Nothing)
            End Set
        End Property
    End Class

    Public Class ScatterChartAppearance
        Public Property ConnectWithLines() As Boolean
        Public ReadOnly Property LineAppearance() As New LineAppearance
        Public Property Icon() As SymbolIcon
    End Class

    Public Class LineAppearance
        Public Property SplineTension() As Single
        Public Property Thickness() As Integer
    End Class

    Public Class CompositeLegend
        Public ReadOnly Property ChartLayers() As New List(Of ChartLayerAppearance)
        ''' <summary>Position and size in percent of the chart.</summary>
        Public Property Bounds() As Rectangle
        Public Property BoundsMeasureType() As MeasureType
        Public ReadOnly Property PE() As New PaintElement
        Public ReadOnly Property Border() As New BorderAppearance
    End Class

    Public Class BorderAppearance
        Public Property CornerRadius() As Integer
        Public Property Thickness() As Integer
    End Class

End Namespace
