' Builds the ion-exchange column report: it finds the inlet and outlet streams of the chosen
' column, works out the time window to report, plots component concentrations against time and
' fills the report grid. Display is the hub: the combo box handlers and the Options button call
' it, and it decides whether to reread data or only rebuild the report. The cached sColumnIndex
' and sStreamIndex record what is on screen, and bUpdate stops combo box events from redisplaying
' in the middle of a change. Option Compare Text makes every = and Like string test here
' case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ChromShared

Partial Public Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each component not flagged in barrExComp gets its own XY series and its own scatter layer.
    ''' All layers share one chart area and axis pair, so the curves overlay on one plot. Columns
    ''' are looked up by name, so dt must hold a "Time" column and one column per component, named
    ''' exactly as in sarrCompNames.
    ''' </summary>
    Private Sub SetXYSeriesAndChartLayerAppearance(ByVal dt As DataTable, ByVal AArea As Infragistics.UltraChart.Resources.Appearance.ChartArea, ByVal axisX As Infragistics.UltraChart.Resources.Appearance.AxisItem, ByVal axisY As Infragistics.UltraChart.Resources.Appearance.AxisItem)
        'This sub sets the XY series and chart layer appearance (line plots).
        'It plots time (X) vs Concentraions (now Y because of rotated plot)
        Dim oCompLegend As New Infragistics.UltraChart.Resources.Appearance.CompositeLegend
        ' Holds the longest component name shown, which sets the legend width.
        Dim sCompName As String = String.Empty
        For lSeries = 1 To lNumComps
            If barrExComp(lSeries) = False Then
                ' 1.  Create XY series
                Dim xySeries As Infragistics.UltraChart.Resources.Appearance.XYSeries = New Infragistics.UltraChart.Resources.Appearance.XYSeries
                Dim ChartLayerAppearance As New Infragistics.UltraChart.Resources.Appearance.ChartLayerAppearance
                xySeries.Label = sarrCompNames(lSeries)
                xySeries.Data.DataSource = dt
                xySeries.Data.ValueXColumn = "Time"
                xySeries.Data.ValueYColumn = sarrCompNames(lSeries)
                ' The colour comes from the component's index, not its position among the shown
                ' series, so hiding one component leaves the others' colours unchanged.
                xySeries.PEs.Add(New Infragistics.UltraChart.Resources.Appearance.PaintElement(GetColor(lSeries)))

                ' 2.  Add XY series to chart 
                chtMain.Series.Add(xySeries)

                ' 3.  Create CartLayerAppearance
                ChartLayerAppearance.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ScatterChart
                ChartLayerAppearance.ChartArea = AArea
                ChartLayerAppearance.AxisX = axisX
                ChartLayerAppearance.AxisY = axisY

                ' 4.  Add XY series to CartLayerAppearance so that few series may be overlayed on same plot
                ChartLayerAppearance.Series.Add(xySeries)
                ' Connecting the points and hiding the markers makes the scatter layer draw as a
                ' line plot; the very low spline tension keeps each segment close to a straight
                ' line.
                CType(ChartLayerAppearance.ChartTypeAppearance, Infragistics.UltraChart.Resources.Appearance.ScatterChartAppearance).ConnectWithLines = True
                CType(ChartLayerAppearance.ChartTypeAppearance, Infragistics.UltraChart.Resources.Appearance.ScatterChartAppearance).LineAppearance.SplineTension = 0.01F
                CType(ChartLayerAppearance.ChartTypeAppearance, Infragistics.UltraChart.Resources.Appearance.ScatterChartAppearance).LineAppearance.Thickness = 1
                CType(ChartLayerAppearance.ChartTypeAppearance, Infragistics.UltraChart.Resources.Appearance.ScatterChartAppearance).Icon = Infragistics.UltraChart.Shared.Styles.SymbolIcon.None

                ' 5.  Add CartLayerAppearance to chart
                chtMain.CompositeChart.ChartLayers.Add(ChartLayerAppearance)
                chtMain.TitleLeft.HorizontalAlign = StringAlignment.Center

                'Build components legend
                oCompLegend.ChartLayers.Add(ChartLayerAppearance)
                If sarrCompNames(lSeries).Length > sCompName.Length Then
                    sCompName = sarrCompNames(lSeries)
                End If
            End If
        Next lSeries
        'Legend stuff
        oCompLegend.Bounds = New System.Drawing.Rectangle(100 - sCompName.Length - 6 - 2, 2, sCompName.Length + 6, 5 * lNumComps)
        oCompLegend.BoundsMeasureType = Infragistics.UltraChart.Shared.Styles.MeasureType.Percentage
        oCompLegend.PE.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.Gradient
        oCompLegend.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Vertical
        oCompLegend.PE.Fill = Color.White
        oCompLegend.PE.FillStopColor = Color.Transparent
        oCompLegend.Border.CornerRadius = 0
        oCompLegend.Border.Thickness = 1
        chtMain.CompositeChart.Legends.Add(oCompLegend)

    End Sub
    Private Sub chtMain_DataItemOver(ByVal sender As Object, ByVal e As Infragistics.UltraChart.Shared.Events.ChartDataEventArgs) Handles chtMain.DataItemOver
        'This occurs when an object key is cached by charting function
        Try
            ' Value(0) of the hovered point is its time and Value(1) its concentration. The time
            ' is shown as given, followed by the time units.
            stbMain_Time.Text = e.Primitive.Value(0) & " " & sTimeUnits
            ' Keeps the text up to seven digits past the decimal point, e.g. "0.123456789" becomes
            ' "0.1234567"; a shorter text is kept whole. Any exception here leaves both labels at "-".
            stbMain_Conc.Text = e.Primitive.Value(1).ToString.Substring(0, Math.Min(e.Primitive.Value(1).ToString.Length, e.Primitive.Value(1).ToString.IndexOf(".") + 8)) & " " & sConcUnits
        Catch ex As Exception
            stbMain_Time.Text = "-"
            stbMain_Conc.Text = "-"
        End Try
    End Sub
    ''' <summary>
    ''' Resets both status labels to the same "-" placeholder used when hovering fails.
    ''' </summary>
    Private Sub chtMain_DataItemOut(ByVal sender As Object, ByVal e As Infragistics.UltraChart.Shared.Events.ChartDataEventArgs) Handles chtMain.DataItemOut
        'This occurs when the mouse moves out of object key is cached by charting function
        stbMain_Time.Text = "-"
        stbMain_Conc.Text = "-"
    End Sub
    Private Sub cboMain_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboMain.SelectedIndexChanged
        ' bUpdate is set while the code changes the combo box itself, so those changes cause no
        ' redisplay.
        If bUpdate Then Exit Sub
        ' Redisplays only when the chosen column differs from the one on screen. Hiding the chart
        ' and grid while Display runs keeps a half-built plot from being drawn.
        If Not sColumnIndex = cboMain.Text Then
            chtMain.Visible = False
            grdMain.Visible = False
            Display()
            chtMain.Visible = True
            grdMain.Visible = True
        End If
    End Sub
    Private Sub cboStream_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStream.SelectedIndexChanged
        If bUpdate Then Exit Sub
        ' The stream is compared by its item text with the cached sStreamIndex; the same hide,
        ' display, show sequence follows as for the column box.
        If Not sStreamIndex = GetItemString(cboStream, cboStream.SelectedIndex) Then
            chtMain.Visible = False
            grdMain.Visible = False
            Display()
            chtMain.Visible = True
            grdMain.Visible = True
        End If
    End Sub
    Private Sub Display()
        Dim oStrm As Object
        Dim bInConnected As Boolean
        Dim bOutConnected As Boolean
        Dim dEndTime As Double
        Dim dStartTime As Double
        Dim lCount As Integer
        Dim oVersionParts As Object
        Dim sVerMajor As String
        Dim sVerMinor As String
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim bWasUpdate As Boolean

        ' Nothing can be shown until the column box has entries.
        If cboMain.Items.Count = 0 Then Exit Sub
        ' The preferences key is built from the first two parts of the application version; for
        ' example, "12.1.0" reads "...\12.1\Settings\Preferences".
        oVersionParts = Split(oApp.Version, ".")
        sVerMajor = oVersionParts(0)
        sVerMinor = oVersionParts(1)
        oReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\AspenTech\AMSystem\" & sVerMajor & "." & sVerMinor & "\Settings\Preferences", False)
        If oReg IsNot Nothing Then
            lSigFigs = oReg.GetValue("SigFig")
            oReg.Close()
        Else
            ' A missing key gets a negative marker, so the next test applies the default of 6
            ' significant figures, just as it does for any stored value below 1.
            lSigFigs = -999999
        End If
        If lSigFigs < 1 Then lSigFigs = 6

        'Re-initialize everything if user has changed column or stream
        If Not sColumnIndex = cboMain.Text Or Not sStreamIndex = GetItemString(cboStream, cboStream.SelectedIndex) Then

            bInConnected = False
            bOutConnected = False

            'Get new in stream
            If Not oStrmIn Is Nothing Then
                oStrmIn = oFlow.Streams(GetItemString(cboStream, cboStream.SelectedIndex))
                oStrmIn.UpdateVariables()
                bInConnected = True
                sStreamIndex = GetItemString(cboStream, cboStream.SelectedIndex)
            Else
                For Each oStrm In oFlow.Streams
                    If Not bInConnected Then
                        If oStrm.OutputConnected Then
                            If oStrm.OutputBlockPort.Parent.GetPath Like GetItemString(cboMain, cboMain.SelectedIndex) Then
                                oStrmIn = oStrm
                                ' sStreamIndex is set before the combo box selection moves. When
                                ' cboStream_SelectedIndexChanged then fires, it finds no change
                                ' and does not re-enter Display.
                                sStreamIndex = oStrm.GetPath
                                For lCount = 1 To cboStream.Items.Count
                                    If GetItemString(cboStream, lCount - 1) Like sStreamIndex Then
                                        cboStream.SelectedIndex = lCount - 1
                                        cboStream.SelectionLength = 0
                                        Exit For
                                    End If
                                Next lCount
                                oStrmIn.UpdateVariables()
                                bInConnected = True
                            End If
                        End If
                    End If
                Next
            End If

            'Try to get out stream
            For Each oStrm In oFlow.Streams
                If Not bOutConnected Then
                    If oStrm.InputConnected Then
                        If oStrm.InputBlockPort.Parent.GetPath Like GetItemString(cboMain, cboMain.SelectedIndex) Then
                            oStrmOut = oStrm
                            oStrmOut.UpdateVariables()
                            bOutConnected = True
                            For lCount = 1 To cboStream.Items.Count
                                If GetItemString(cboStream, lCount - 1) Like oStrmOut.GetPath Then
                                    ' The column's outlet stream is taken out of the stream list,
                                    ' so only the other streams stay selectable.
                                    ' Mono raises SelectedIndexChanged on a removal: bUpdate keeps it
                                    ' from redisplaying in the middle of this display.
                                    bWasUpdate = bUpdate
                                    bUpdate = True
                                    cboStream.Items.RemoveAt(lCount - 1)
                                    bUpdate = bWasUpdate
                                    Exit For
                                End If
                            Next lCount
                        End If
                    End If
                End If
            Next

            ' Data is read only when both streams were found; otherwise the chart and grid are
            ' simply shown again.
            If bInConnected And bOutConnected Then

                Cursor = Cursors.WaitCursor
                sColumnIndex = cboMain.Text

                dEndTime = oSim.Time
                ' A cyclic run reports only its last cycle. For example, an end time of 500 and a
                ' cycle time of 120 give a start of 380. If less than one cycle has run, the start
                ' is clamped to 0.
                If oFlow.Global.Cyclic.Value Then
                    If dEndTime - oFlow.Global.Cycle_Time.Value >= 0 Then
                        dStartTime = dEndTime - oFlow.Global.Cycle_Time.Value
                    Else
                        dStartTime = 0.0#
                    End If
                Else
                    ' A continuous or batch run is reported from time 0, and a "simulated..."
                    ' strategy takes the last cycle as a cyclic run does. Any other strategy
                    ' leaves dStartTime at its initial 0.
                    If oFlow.Global.Simulation_Strategy.Value Like "continuous" Or _
                    oFlow.Global.Simulation_Strategy.Value Like "batch*" Then
                        dStartTime = 0.0#
                    ElseIf oFlow.Global.Simulation_Strategy.Value Like "simulated*" Then
                        If dEndTime - oFlow.Global.Cycle_Time.Value >= 0 Then
                            dStartTime = dEndTime - oFlow.Global.Cycle_Time.Value
                        Else
                            dStartTime = 0.0#
                        End If
                    End If
                End If

                'Make sure that a simulation has been run!
                If dEndTime <= dStartTime Then
                    MsgBox("The simulation has not been run!" & vbCrLf & vbCrLf & "Please run before opening.", MsgBoxStyle.Exclamation, "No Report Data")
                    chtMain.Visible = False
                    grdMain.Visible = False
                    Cursor = Cursors.Default
                    Exit Sub
                End If

                oApp.MSG("Start time: " & dStartTime & ", End time: " & dEndTime)

                'Get and plot data
                If GetData(dStartTime, dEndTime) Then

                    ' New data always starts unzoomed. bIsPlotted records whether BuildPlot
                    ' succeeded, which the else branch below relies on.
                    If bIsZoomed Then
                        bIsZoomed = False
                    End If

                    bIsPlotted = BuildPlot()
                    BuildReport()

                End If

                Cursor = Cursors.Default

            End If

            chtMain.Visible = True
            grdMain.Visible = True

        Else

            ' When the column and stream are unchanged, only the report is refreshed, and only if
            ' a plot already exists.
            If bIsPlotted = True Then
                BuildReport()
            End If

        End If

    End Sub
    ''' <summary>
    ''' All toolbar buttons share this handler and tell themselves apart by item name.
    ''' </summary>
    Private Sub tbrMain_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AllVar.Click, Copy.Click, Print.Click, Options.Click, Help.Click

        Dim Button As System.Windows.Forms.ToolStripItem = eventSender
        Dim frm As frmSelectItem
        Dim fro As frmOptionsIonX

        ' With Resume Next, a failing step is skipped and the rest of the case still runs, so the
        ' cursor is always reset.
        On Error Resume Next
        Select Case Button.Name
            Case "AllVar"
                ' Opens the results forms of both streams; nothing happens before Display has
                ' found them.
                If Not oStrmIn Is Nothing And Not oStrmOut Is Nothing Then
                    oSim.LaunchFormView(oStrmIn.GetPath & ".Results")
                    oSim.LaunchFormView(oStrmOut.GetPath & ".Results")
                End If
            Case "Copy"
                Cursor = Cursors.WaitCursor
                frm = New frmSelectItem
                With frm
                    ' The dialog starts with the grid choice selected. Choice 0 copies the chart,
                    ' 1 copies the whole grid and 2 copies an image of fraMain.
                    .SelectedItem = 1
                    .ShowDialog()
                    Application.DoEvents()
                    If Not .Cancel Then
                        Select Case .SelectedItem
                            Case 0
                                chtMain.CopyToClipboard()
                            Case 1
                                ' The grid copies only selected rows, so every row is selected for
                                ' the copy and the selection is cleared afterwards.
                                grdMain.Selected.Rows.AddRange(grdMain.Rows.All)
                                grdMain.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Copy)
                                grdMain.Selected.Rows.Clear()
                            Case 2
                                General.CopyWindow(fraMain.Handle.ToInt32)
                        End Select
                    End If
                    .Dispose()
                End With
                frm = Nothing
                Cursor = Cursors.Default
            Case "Print"
                Cursor = Cursors.WaitCursor
                PrintHelper.PrintWindow(fraMain.Handle.ToInt32)
                Cursor = Cursors.Default
            Case "Options"
                ' The unit choices are offered from the outlet stream's variables, so the options
                ' need a stream found by a previous Display.
                If Not oStrmOut Is Nothing Then
                    fro = New frmOptionsIonX
                    With fro
                        .SetZeroConc(dZeroConc)
                        .SetSolTol(dSolTol)
                        .SetMaxIt(lMaxIter)
                        .SetSimpInt(lNumIntStrips)
                        .SetMagOrder(lDispOrder)
                        .SetConcUnits(sConcUnits, oStrmOut.Total_Concentration)
                        .SetEqUnits(sEqUnits, oStrmOut.Total_Eq)
                        .SetVolumeUnits(sVolUnits, oStrmOut.Total_Material)
                        .SetFlowUnits(sFlowUnits, oStrmOut.F)
                        .SetIntPure(bIntegralPurity)
                        .SetPerturb(dPerturb)
                        .ShowDialog()
                        ' The settings are read back only if the dialog reports a change.
                        If .bDirty Then
                            dZeroConc = .GetZeroConc
                            dSolTol = .GetSolTol
                            lMaxIter = .GetMaxIt
                            lNumIntStrips = .GetSimpInt
                            lDispOrder = .GetMagOrder
                            sConcUnits = .GetConcUnits
                            sEqUnits = .GetEqUnits
                            sVolUnits = .GetVolumeUnits
                            sFlowUnits = .GetFlowUnits
                            bIntegralPurity = .GetIntPure
                            dPerturb = .GetPerturb
                            ' Resetting the cached column makes Display see a new column, so it
                            ' rereads the data and rebuilds the plot with the new settings.
                            sColumnIndex = 0
                            Display()
                        End If
                        .Dispose()
                    End With
                    fro = Nothing
                Else
                    MsgBox("No plot has been generated!" & vbCrLf & "Please generate before changing" & vbCrLf & "the numerical and display options", MsgBoxStyle.Exclamation, "Options")
                End If
            Case "Help"
                General.CallHelp2(ControlContext, sHelpFile, lHelpID, sHelpWin)
        End Select

    End Sub
    Public Sub PressKey(ByVal keyCode As Byte)
        'Used to press any key on the keyboard not just those with chars(unicode 32- 127)
        Const KEYEVENTF_EXTENDEDKEY As Integer = &H1
        Const KEYEVENTF_KEYUP As Integer = &H2
        ' Where user32 does not exist (Mono), the grid has already started the edit with the key.
        On Error Resume Next
        ' Sends a key-down and then a key-up event for the given virtual key, both flagged as an
        ' extended key, with a fixed scan code.
        keybd_event(keyCode, &H45, KEYEVENTF_EXTENDEDKEY, 0)
        keybd_event(keyCode, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
    End Sub
    ''' <summary>
    ''' Returns an all-string table of the given size whose cells are all empty. The DataTable gives
    ''' the blank column names defaults such as Column1, Column2 and so on.
    ''' </summary>
    Private Function GetUnderlyingDatatable(ByVal iRowCount As Integer, ByVal iColCount As Integer) As DataTable
        Dim dt As DataTable = New DataTable
        For iCol As Integer = 0 To iColCount - 1
            dt.Columns.Add("", GetType(System.String))
        Next
        For iRow As Integer = 0 To iRowCount - 1
            Dim dr As DataRow = dt.NewRow
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function
End Class
