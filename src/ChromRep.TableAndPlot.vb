Option Compare Text
Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win
Imports Infragistics.UltraChart
Imports Infragistics
Imports ChromShared.General


Partial Public Class ChromRep
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Column 0 sets the row layout. PopulateOtherColumn must write exactly the same number of rows
    ''' in the same order, or values land against the wrong labels. The row count is 12 + 4 *
    ''' lMaxNumPurity + 2 * lMaxNumPeak + 5 * lMaxNumArea. For example, 2 purity ranges, 1 peak and
    ''' 1 area give 27 rows.
    ''' </summary>
    Private Sub PopulateFirstColumn()

        'Populate Grid
        'Column 0 - Data Name

        Dim iPurity As Integer
        Dim iPeak As Integer
        Dim iArea As Integer

        'Reset number of rows displayed
        Call ResetRowIndex()

        'Reset number of columns displayed
        Call ResetColumnIndex()

        'Row 0 - Empty
        Call DecorateCurrentCells("", True, HAlign.Left)

        'Row 1 - Exclude
        Call DecorateCellsForNextRow("Excluded", True, HAlign.Left)

        'Purity
        Call DecorateCellsForNextRow("Required purity (%)", True, HAlign.Left)

        For iPurity = 1 To lMaxNumPurity
            Call DecorateCellsForNextRow("Pure " & iPurity & " start (" & sTimeUnits & ")", True, HAlign.Left) 'pure start time
            Call DecorateCellsForNextRow("Pure " & iPurity & " end (" & sTimeUnits & ")", True, HAlign.Left) 'pure end time
            Call DecorateCellsForNextRow("Pure " & iPurity & " quantity (" & sMassUnits & ")", True, HAlign.Left) 'pure mass
            Call DecorateCellsForNextRow("Pure " & iPurity & " yield (%)", True, HAlign.Left) 'pure recovery
        Next iPurity

        Call DecorateCellsForNextRow("Total pure quantity (" & sMassUnits & ")", True, HAlign.Left) 'total pure quantity
        Call DecorateCellsForNextRow("Total pure yield (%)", True, HAlign.Left) 'total pure recovery

        Call DecorateCellsForNextRow("", True, HAlign.Left)
        For iPeak = 1 To lMaxNumPeak
            Call DecorateCellsForNextRow("Peak " & iPeak & " time (" & sTimeUnits & ")", True, HAlign.Left) 'peak time
            Call DecorateCellsForNextRow("Peak " & iPeak & " concentration (" & sConcUnits & ")", True, HAlign.Left) 'peak concentration
        Next iPeak

        Call DecorateCellsForNextRow("", True, HAlign.Left)
        For iArea = 1 To lMaxNumArea
            Call DecorateCellsForNextRow("Area " & iArea & " start time (" & sTimeUnits & ")", True, HAlign.Left) 'area start time
            Call DecorateCellsForNextRow("Area " & iArea & " end time (" & sTimeUnits & ")", True, HAlign.Left) 'area end time
        Next iArea

        Call DecorateCellsForNextRow("", True, HAlign.Left)
        For iArea = 1 To lMaxNumArea
            Call DecorateCellsForNextRow("1st moment of area " & iArea & " (" & sTimeUnits & ")", True, HAlign.Left) 'area moment
            Call DecorateCellsForNextRow("2nd central moment of area " & iArea, True, HAlign.Left) 'area central moment
            Call DecorateCellsForNextRow("NTP of area " & iArea, True, HAlign.Left) 'area NTP
        Next iArea

        Call DecorateCellsForNextRow("", True, HAlign.Left)
        Call DecorateCellsForNextRow("Total material in (" & sMassUnits & ")", True, HAlign.Left) 'range total material in
        Call DecorateCellsForNextRow("Range material out (" & sMassUnits & ")", True, HAlign.Left) 'range material out
        Call DecorateCellsForNextRow("Range recovery (%)", True, HAlign.Left) 'total pure recovery

    End Sub


    Private Sub PopulateOtherColumn()

        'Column 1-? - Component data

        Dim iPurity As Integer
        Dim iPeak As Integer
        Dim iArea As Integer
        Dim iComp As Integer
        Dim iPoint As Integer

        Dim dTotalMaterial As Double 'total amount of material
        Dim dTrapzArea As Double 'area of trapezoid

        Dim darrStream(lNumPoints, 2) As Double 'array containing y data of one substream
        Dim darrStartPoint(1, 2) As Double 'array containing the x and y data of the start point of a portion of data
        Dim darrEndPoint(1, 2) As Double 'array containing the x and y data of the end point of a portion of data


        For iComp = 1 To lNumComps

            Call ResetRowIndex()

            Call IncreaseColumnIndex()

            'Row 0 - component name
            Call DecorateCurrentCells(sarrCompNames(iCol), True, HAlign.Right)

            'Row 1 - Exclude
            Call DecorateCellsForNextRow(CStr(IIf(barrExComp(iComp), YES, NO)), HAlign.Right)

            'Dropdown list for exclude row
            Call CreateDropDownList()


            'Purity
            If barrExComp(iComp) = False Then
                Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrCompPurity(iComp)), HAlign.Right)
            Else
                Call DecorateCellsForNextRow("", True, HAlign.Right)
            End If

            ' Each purity range writes four rows, and a missing range writes four blanks, so the
            ' rows below stay aligned with column 0.
            For iPurity = 1 To lMaxNumPurity
                ' Slot 0 of dimension 1 holds the number of ranges for this component. Slots 1 to
                ' n hold start (1), end (2) and mass (3).
                If iPurity <= darrPurity(iComp, 1, 0) Then 'we still had a purity range

                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 1, iPurity)), False, True, HAlign.Right) 'pure start time
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 2, iPurity)), False, True, HAlign.Right) 'pure end time
                    If darrPurity(iComp, 3, 0) > 0 Then
                        If darrPurity(iComp, 2, 0) / darrPurity(iComp, 3, 0) > 1 Then
                            ' When the range masses add up to more than the reference total in
                            ' darrPurity(iComp, 3, 0), each range is scaled down so their sum
                            ' equals that total. For example, a total pure quantity of 12 against
                            ' a total of 10 turns a range of 6 into 6 * 10 / 12 = 5.
                            Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 3, iPurity) * (darrPurity(iComp, 3, 0) / darrPurity(iComp, 2, 0))), False, True, HAlign.Right) 'pure mass
                        Else
                            Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 3, iPurity)), False, True, HAlign.Right) 'pure mass 
                        End If
                    Else
                        Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 3, iPurity)), False, True, HAlign.Right) 'pure mass 
                    End If
                    If darrPurity(iComp, 3, 0) > 0 Then
                        If darrPurity(iComp, 2, 0) / darrPurity(iComp, 3, 0) > 1 Then
                            ' This uses the same scaling as the quantity row, so the yields of all
                            ' ranges add up to at most 100%. With the numbers above, the range
                            ' shows 100 * 5 / 10 = 50%.
                            Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, 100 * darrPurity(iComp, 3, iPurity) * (darrPurity(iComp, 3, 0) / darrPurity(iComp, 2, 0)) / darrPurity(iComp, 3, 0)), False, True, HAlign.Right) 'pure recovery
                        Else
                            Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, 100 * darrPurity(iComp, 3, iPurity) / darrPurity(iComp, 3, 0)), False, True, HAlign.Right) 'pure recovery
                        End If
                    Else
                        Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'pure recovery
                    End If
                Else 'the range had already been declared continuous

                    For iPoint = 1 To 4
                        Call DecorateCellsForNextRow("", True, HAlign.Right)
                    Next iPoint

                End If
            Next iPurity

            If barrExComp(iComp) = False Then
                If darrPurity(iComp, 3, 0) > 0 Then
                    If darrPurity(iComp, 2, 0) / darrPurity(iComp, 3, 0) > 1 Then
                        ' Scaling by total / pure total makes this row show darrPurity(iComp, 3,
                        ' 0) whenever the pure quantity exceeds it.
                        Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 2, 0) * (darrPurity(iComp, 3, 0) / darrPurity(iComp, 2, 0))), False, True, HAlign.Right) 'total pure quantity
                    Else
                        Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPurity(iComp, 2, 0)), False, True, HAlign.Right) 'total pure quantity
                    End If
                Else
                    Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'total pure quantity
                End If
                If darrPurity(iComp, 3, 0) > 0 Then
                    ' Min caps the total yield at 100%. Without it, 12 against 10 would show 120%.
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, 100 * (Min(1, darrPurity(iComp, 2, 0) / darrPurity(iComp, 3, 0)))), False, True, HAlign.Right) 'total pure recovery
                Else
                    Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'total pure recovery
                End If
            Else
                Call DecorateCellsForNextRow("", True, HAlign.Right) 'total pure quantity
                Call DecorateCellsForNextRow("", True, HAlign.Right) 'total pure recovery
            End If

            'Empty row
            Call DecorateCellsForNextRow("", True, HAlign.Right)

            For iPeak = 1 To lMaxNumPeak
                If iPeak <= darrPeak(iComp, 1, 0) Then 'we still had at least an extra peak
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPeak(iComp, 1, iPeak)), False, True, HAlign.Right) 'time
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrPeak(iComp, 2, iPeak)), False, True, HAlign.Right) 'concentration
                Else 'all the peaks had already been reported
                    For iPoint = 1 To 2
                        Call DecorateCellsForNextRow("", True, HAlign.Right)
                    Next
                End If
            Next iPeak

            'Empty row
            Call DecorateCellsForNextRow("", True, HAlign.Right)

            For iArea = 1 To lMaxNumArea
                If iArea <= darrArea(iComp, 1, 0) Then 'we still had at least an extra peak
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrArea(iComp, 1, iArea)), False, True, HAlign.Right) 'start time
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrArea(iComp, 2, iArea)), False, True, HAlign.Right) 'end time
                Else 'all the peaks had already been reported
                    For iPoint = 1 To 2
                        Call DecorateCellsForNextRow("", True, HAlign.Right)
                    Next
                End If
            Next iArea

            'Empty row
            Call DecorateCellsForNextRow("", True, HAlign.Right)

            For iArea = 1 To lMaxNumArea

                If iArea <= darrMomAnal(iComp, 1, 0) Then 'we still had at least an extra peak
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(iComp, 3, iArea)), False, True, HAlign.Right) 'moment
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(iComp, 5, iArea)), False, True, HAlign.Right) 'central moment
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(iComp, 6, iArea)), False, True, HAlign.Right) 'NTP
                Else 'all the peaks had already been reported
                    For iPoint = 1 To 3
                        Call DecorateCellsForNextRow("", True, HAlign.Right)
                    Next
                End If

            Next iArea

            Call DecorateCellsForNextRow("", True, HAlign.Right)

            If barrExComp(iComp) = False Then

                'Find the amount of material in the distribution
                dTotalMaterial = 0
                ' Cumulative columns start at index 4, one per component, in slice 1. The total is
                ' the last value minus the first.
                dTotalMaterial = (darrData(lNumPoints, 4 + iComp - 1, 1) - darrData(1, 4 + iComp - 1, 1))

                Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, dTotalMaterial), False, True, HAlign.Right) 'total amount of material


                'Find the amount of material out over the chosen range
                dTrapzArea = 0
                For lPoint = 1 To lNumPoints
                    darrStream(lPoint, 1) = darrData(lPoint, 0, 2) 'time
                    darrStream(lPoint, 2) = darrData(lPoint, 4 + iComp - 1, 2) 'this stream
                Next lPoint
                ' MinTime and MaxTime are set by ConvertArrayToDataTable, so the range rows
                ' reflect whatever the last plot build found.
                darrStartPoint(1, 1) = MinTime
                darrEndPoint(1, 1) = MaxTime

                ' And does not short-circuit, so both interpolations always run. Material out is
                ' the difference between the interpolated values at the two times.
                If CubicSpline(darrStream, darrStartPoint) = True And CubicSpline(darrStream, darrEndPoint) = True Then 'found interpolation values
                    dTrapzArea = darrEndPoint(1, 2) - darrStartPoint(1, 2)
                    ' dTrapzArea stays 0 when interpolation fails, which also makes the recovery
                    ' row below show "-".
                    If dTrapzArea > 0 Then
                        ' The range amount is capped at the total material in.
                        Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, Min(dTotalMaterial, dTrapzArea)), False, True, HAlign.Right) 'total amount of material processed
                    Else
                        Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'total amount of material processed
                    End If
                Else 'couldn't find interpolation values
                    Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'total amount of material
                End If

                'Find the recovery over the chosen range
                If dTotalMaterial > 0 And dTrapzArea > 0 Then
                    ' For example, 10 out against 8 in is capped to 8 and shows 100%.
                    Call DecorateCellsForNextRow(SigFigFormat(lSigFigs, lDispOrder, 100 * Min(dTotalMaterial, dTrapzArea) / dTotalMaterial), False, True, HAlign.Right) 'total recovery
                Else
                    Call DecorateCellsForNextRow("-", False, True, HAlign.Right) 'total recovery
                End If
            Else
                Call DecorateCellsForNextRow("", True, HAlign.Right) 'total amount of material
                Call DecorateCellsForNextRow("", True, HAlign.Right) 'total amount of material
                Call DecorateCellsForNextRow("", True, HAlign.Right) 'total recovery

            End If

            ' Pending messages are processed after each component, so grid and chart events can
            ' fire while the report is only partly built.
            System.Windows.Forms.Application.DoEvents()

        Next iComp

    End Sub

    Private Sub CreateDropDownList()

        Dim vlValList As ValueList
        Dim sCaption As String = String.Empty

        'Set caption to the column caption if it exists
        With grdMain
            ' The value list is keyed by the column caption. An existing list is reused and
            ' emptied, so repeated builds do not add Yes and No twice.
            sCaption = .DisplayLayout.Bands(0).Columns(iCol).Header.Caption
        End With

        With grdMain
            If .DisplayLayout.ValueLists.Exists(sCaption) = True Then
                vlValList = .DisplayLayout.ValueLists(sCaption)
            Else
                vlValList = .DisplayLayout.ValueLists.Add(sCaption)
            End If
            vlValList.ValueListItems.Clear()
            vlValList.ValueListItems.Add(YES, YES)
            vlValList.ValueListItems.Add(NO, NO)

            .Rows(iRow).Cells(iCol).ValueList = vlValList
            ' The style is set per cell, so only the Exclude cell in each column becomes a
            ' drop-down.
            .Rows(iRow).Cells(iCol).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
            .DisplayLayout.Bands(0).Columns(iCol).ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.OnCellActivate
        End With

    End Sub

    ''' <summary>
    ''' Handles edits to target purity. The value is checked, all purities are written back to the
    ''' flowsheet, and the purity envelope and report are rebuilt.
    ''' </summary>
    Private Sub grdMain_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdMain.AfterCellUpdate

        Dim oComponent As Object 'component loop object
        Dim iCount As Integer 'temporary counter
        Dim strNewValue As String = String.Empty 'text for the event row/col
        Dim iCol As Integer 'col of the displayed datum
        Dim iRow As Integer 'row of the displayed datum

        ' While bInitialised is True, edits come from code rather than the user and are ignored.
        ' The restore at the end of this handler depends on that.
        If bInitialised = True Then
            'Control Set up in progress
            Exit Sub
        End If

        strNewValue = e.Cell.Text

        'Get location of cell
        iCol = e.Cell.Column.Index
        iRow = e.Cell.Row.Index
        ' Row 1 is the Exclude row, which AfterCellListCloseUp handles.
        If iRow = 1 Then Exit Sub

        'Check whether process required
        If bPureEscape = True Then
            ' The Escape flag is cleared here, so it suppresses only one update.
            bPureEscape = False
            Exit Sub
        End If
        ' Purity must lie between 0 and 100. The column index is used as the component index.
        If ValidDouble(e.Cell, 0, 100, darrCompPurity(iCol), "Purity") = True Then

            'Update ValueList in Sequential Modular
            iCount = 0
            ' The whole array is written back in flowsheet component order, which must match the
            ' 1-based order of darrCompPurity.
            For Each oComponent In oFlow.ComponentList.Components
                iCount = iCount + 1
                ControlContext.ReportPurity(oComponent).Value = darrCompPurity(iCount)
            Next
            Cursor = Cursors.WaitCursor
            'Recalculate purity parameters if purity changed
            If BuildPurity() = True Then
                'Rebuild Report
                Call BuildReport()
            End If
            Cursor = Cursors.Default
        Else
            ' Restoring the original value raises AfterCellUpdate again. Setting the flag stops
            ' that second call from validating again.
            bInitialised = True
            e.Cell.Value = e.Cell.OriginalValue
            bInitialised = False
        End If
    End Sub

    ''' <summary>
    ''' Handles Yes/No changes in the Exclude row. It updates barrExComp, writes it to the flowsheet
    ''' and redisplays the control.
    ''' </summary>
    Private Sub grdMain_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdMain.AfterCellListCloseUp

        Dim oComponent As Object 'component loop object
        Dim strNewValue As String = String.Empty 'user input
        Dim strOldValue As String = String.Empty 'original value
        Dim iComponent As Integer 'counters
        Dim lDispComp As Integer
        Dim iRow As Integer 'row of the displayed datum
        Dim iCol As Integer 'col of the displayed datum

        'Control Set up in progress
        If bInitialised = True Then
            Exit Sub
        End If

        'Get location of cell
        iRow = e.Cell.Row.Index
        iCol = e.Cell.Column.Index

        'Get values
        strNewValue = e.Cell.Text
        ' Under Option Compare Text, Like compares case-insensitively. An unchanged choice
        ' therefore returns without rebuilding.
        strOldValue = e.Cell.OriginalValue.ToString


        'Check whether process required
        If strNewValue Like strOldValue Or bPureEscape = True Then
            Exit Sub
        End If

        'Check that new data is valid
        lDispComp = 0
        ' This counts the components still included.
        For iComponent = 1 To lNumComps
            If barrExComp(iComponent) = False Then
                lDispComp = lDispComp + 1
            End If
        Next

        ' With one component included, setting it to Yes would leave none, so the change is
        ' cancelled.
        If lDispComp < 2 And strNewValue Like "yes" Then
            MsgBox("Must have at least 1" & vbCrLf & "included component!" & vbCrLf & vbCrLf & "Change ignored.", MsgBoxStyle.Exclamation, "Excluded Component")
            e.Cell.CancelUpdate()
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        'Update component data on passed dataset
        barrExComp(iCol) = IIf(strNewValue Like "yes", True, False)

        'Update ValueList in Sequential Modular
        iComponent = 0
        For Each oComponent In oFlow.ComponentList.Components
            iComponent = iComponent + 1
            ' All exclusion flags are written back in flowsheet component order.
            ControlContext.ReportExComp(oComponent).Value = barrExComp(iComponent)
        Next

        'Rebuild purity environment
        sColumnIndex = ""
        Call Me.Display()
        Cursor = Cursors.Default

    End Sub

    Private Sub grdMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdMain.KeyDown

        Dim grdCtrl As UltraGrid 'grid control which has focus

        grdCtrl = CType(sender, UltraGrid)
        If Not grdCtrl.ActiveCell Is Nothing Then
            If grdCtrl.ActiveCell.IsInEditMode = False Then
                'Enter EditMode and Capture Input KeyCode
                grdCtrl.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                ' The key that triggered edit mode is passed on, so the first keystroke is not
                ' lost.
                Call PressKey(CByte(e.KeyCode))
            End If
            If e.KeyData = Keys.Enter Then
                'Select Cell Text
                grdCtrl.PerformAction(CType(44, Infragistics.Win.UltraWinGrid.UltraGridAction))
            End If
        End If

    End Sub

    Private Sub grdMain_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles grdMain.DoubleClickCell

        'Enter editmode
        If grdMain.Selected.Cells.Count > 0 Then
            ' Double-click enters edit mode only on cells that allow editing.
            If grdMain.Selected.Cells(0).Activation = Activation.AllowEdit Then
                grdMain.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the concentration chart. It returns False when a stream is missing, the integration
    ''' interval is 0, or an error is raised.
    ''' </summary>
    Private Function BuildPlot() As Boolean

        Dim dMaxStream As Double
        Dim dMinStream As Double 'max and min stream value
        Dim dtPlotData As DataTable

        On Error GoTo BuildPlot_Err
        oApp.MSG("  Plot drawing...") : System.Windows.Forms.Application.DoEvents()

        BuildPlot = False
        bIsZoomed = False 'reset zoom flag

        ' Nothing on the chart is cleared in this case, so the previous plot stays on screen.
        If oStrmIn Is Nothing Or oStrmOut Is Nothing Or dComInt = 0 Then Exit Function

        'got to draw plot
        With chtMain

            'instance chart with data
            dtPlotData = ConvertArrayToDataTable(dMaxStream, dMinStream)

            'set mschart properties
            .ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.CompositeChart
            ' Areas, series, layers and legends are cleared so repeated builds do not stack old
            ' content.
            .CompositeChart.ChartAreas.Clear()
            .Series.Clear()
            .CompositeChart.ChartLayers.Clear()
            .CompositeChart.Legends.Clear()

            Dim oChartArea1 As New Infragistics.UltraChart.Resources.Appearance.ChartArea
            Dim oAxisX1 As New Infragistics.UltraChart.Resources.Appearance.AxisItem
            Dim oAxisY1 As New Infragistics.UltraChart.Resources.Appearance.AxisItem
            ' dMaxStream and dMinStream are filled by reference in ConvertArrayToDataTable, which
            ' must run first.
            Call SetChartArea(oChartArea1, oAxisX1, oAxisY1, dMaxStream, dMinStream)
            Call SetXYSeriesAndChartLayerAppearance(dtPlotData, oChartArea1, oAxisX1, oAxisY1)


            .TitleBottom.Visible = True
            .TitleBottom.Text = "Time (" & sTimeUnits & ")"
            .TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center
            .TitleLeft.Visible = True
            .TitleLeft.Text = "Concentration (" & sConcUnits & ")"
            .TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center

            'Exponential Form for Y Axis Labels
            .Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:0.00e+00>"

        End With

        oApp.MSG("  Plot drawing completed") : System.Windows.Forms.Application.DoEvents()
        'Got to end well.
        BuildPlot = True
        Exit Function

BuildPlot_Err:
        Call DisplayError("BuildPlot")
        Exit Function

    End Function

    ''' <summary>
    ''' Builds one row per time point, with a Time column and one column per included component. It
    ''' also sets MinTime and MaxTime, and returns the concentration range through MaxStream and
    ''' MinStream.
    ''' </summary>
    Private Function ConvertArrayToDataTable(ByRef MaxStream As Double, ByRef MinStream As Double) As DataTable

        Dim sColumnName As String = String.Empty
        Dim bFirst As Boolean = True

        ' Seeding both values from the first point lets the ElseIf below cover every later point.
        MaxTime = darrData(1, 0, 2)
        MinTime = darrData(1, 0, 2)


        Dim dt As New DataTable
        Dim dr As DataRow

        ' Time is stored as String. Comparisons with it rely on late-bound conversion under Option
        ' Strict Off.
        sColumnName = "Time"
        'Add Time Column
        dt.Columns.Add(sColumnName, GetType(String))

        'Load time column-------------------------------------------
        'Add new row in table for each time value in timescale
        'Enter value into column one beloging to dummy array variable column
        For lPoint = 1 To lNumPoints

            dr = dt.NewRow
            dr(sColumnName) = darrData(lPoint, 0, 2)
            dt.Rows.Add(dr)

            If dr(sColumnName) > MaxTime Then
                MaxTime = CDbl(dr(sColumnName))
            ElseIf dr(sColumnName) < MinTime Then
                MinTime = CDbl(dr(sColumnName))
            End If

        Next

        '---------------------------------------------------
        'Load species variables into columns
        '---------------------------------------------------
        For lSeries = 1 To lNumComps
            If barrExComp(lSeries) = False Then
                If bFirst = True Then
                    ' Concentration columns follow the cumulative ones, starting at 4 + lNumComps.
                    ' For example, component 2 of 3 uses column 8. If every component is excluded,
                    ' MaxStream and MinStream keep the caller's values.
                    MaxStream = darrData(1, 4 + lNumComps + lSeries - 1, 2)
                    MinStream = darrData(1, 4 + lNumComps + lSeries - 1, 2)
                    bFirst = False
                End If
                'Don't include the excluded components
                sColumnName = sarrCompNames(lSeries)
                ' Columns.Add throws on a duplicate name, so component names must be distinct.
                dt.Columns.Add(sColumnName, GetType(String))

                'Add new row in table for each time value in timescale
                'Enter all values into relevant column of varaible name
                For lPoint = 1 To lNumPoints
                    ' DataTable rows are 0-based while the data points are 1-based.
                    dt.Rows(lPoint - 1)(sColumnName) = darrData(lPoint, 4 + lNumComps + lSeries - 1, 2)
                    'Find the current max and min
                    If dt.Rows(lPoint - 1)(sColumnName) > MaxStream Then
                        MaxStream = dt.Rows(lPoint - 1)(sColumnName)
                    ElseIf dt.Rows(lPoint - 1)(sColumnName) < MinStream Then
                        MinStream = dt.Rows(lPoint - 1)(sColumnName)
                    End If

                Next lPoint
            End If
        Next lSeries

        ConvertArrayToDataTable = dt

    End Function

End Class
