Option Compare Text

Imports ChromShared
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinGrid

Partial Public Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl

#Region "Class Declarations"

    ' Defines whether to display yes or no
    Private Const YES As String = "Yes"
    Private Const NO As String = "No"

    'row, series, col
    ' col1 Identifier   
    'Identifier 1 = chrom data
    'Identifier 2 = purity data      

    'component, row,substance
    ' code 1  = identifier
    ' code 2  = area              all data is in total amount column 2
    ' code 3  = purity            purity reported by CPM
    ' code 4  = new purity        purity reported by chromrep based on original Cprod which can be to much or to less because of numerical inaccuracy of CPM

    'component, point, col
    ' col 1 = retention time
    ' col 2 = peak height

    'component, point, column
    ' column 1 = time
    ' column 2 = area of the then CPM time

    'component, point, column
    ' column 1 = threshold value
    ' column 2 = sigma2
    ' column 3 = mean
    ' column 4 = remaining mass at a certain time
    ' column 5 = mre based on number of cut off points
    ' column 6 = mre based on the threshold
    ' column 7 = time at this detector
    ' column 8 = peak width (sigmaW)
    ' column 9 = threshold area

    '//Used to determine the significant digit display control
    '//Changes as defined in Options window

#End Region

#Region "Grid Code"

    '---------------------------------------------------------------------------------------
    ' Procedure : PopulateOtherColumn
    ' Purpose   : When a different other column is selected, runs this code
    '---------------------------------------------------------------------------------------
    '
    Private Sub PopulateOtherColumn()

        Dim lCompCnt As Integer
        Dim lIndex As Integer
        Dim lCnt As Integer

        ' Copy data from subcontrol back into main grid and update it
        ' variable for updates
        Dim dTwoDarr(,) As Double
        Dim dLowerEnd(,) As Double
        Dim dUpperEnd(,) As Double

        Dim dArea As Double
        Dim dSigma As Double

        ReDim dTwoDarr(lNumPoints, 2)
        ReDim dLowerEnd(1, 2)
        ReDim dUpperEnd(1, 2)

        dArea = 0
        dSigma = 0

        ' cycle through each component
        For lCompCnt = 1 To lNumComps

            ' Each component restarts at the top row, one column to the right.
            ResetRowIndex()
            ' first column e.g. for each component
            IncreaseColumnIndex()
            ' The name is looked up by grid column, not by lCompCnt.
            DecorateCurrentCells(sarrCompNames(iCol), True, HAlign.Center)

            ' second row buttons
            DecorateCellsForNextRow(CType(IIf(barrExComp(lCompCnt), YES, NO), String), HAlign.Center)

            ' create drop down BUTTON
            CreateDropDownList()

            ' Third row output
            If barrExComp(lCompCnt) = False Then

                ' The purity row
                DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrCompPurity(lCompCnt)), HAlign.Center)

            Else

                '//just entire row blank first column
                'others will be repainted next line
                DecorateCellsForNextRow("", True, HAlign.Center)

            End If

            '---------------------------------------------------------------------------------------
            ' Purity data
            '---------------------------------------------------------------------------------------

            For lIndex = 1 To lMaxNumPurity

                ' Element 0 of row 1 holds how many purity entries this component has. Missing
                ' entries still emit 4 blank rows, so every component column keeps the same row
                ' layout.
                If lIndex <= darrPurity(lCompCnt, 1, 0) Then

                    ' Actual data found for component
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 1, lIndex)), False, True, HAlign.Center)
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 2, lIndex)), False, True, HAlign.Center)
                    ' A row-3 value at index 0 of zero or less would divide by zero, so the raw
                    ' entry is shown and its percentage becomes "-".
                    If darrPurity(lCompCnt, 3, 0) > 0.0# Then
                        ' When the row-2 value at index 0 exceeds the row-3 value at index 0, each
                        ' entry is scaled by row 3 / row 2. Example: row 2 = 12, row 3 = 10, entry
                        ' 5 shows 5 * 10 / 12 = 4.167.
                        If darrPurity(lCompCnt, 2, 0) / darrPurity(lCompCnt, 3, 0) > 1.0# Then
                            DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 3, lIndex) * (darrPurity(lCompCnt, 3, 0) / darrPurity(lCompCnt, 2, 0))), False, True, HAlign.Center)
                        Else
                            DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 3, lIndex)), False, True, HAlign.Center)
                        End If
                    Else
                        DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 3, lIndex)), False, True, HAlign.Center)
                    End If
                    If darrPurity(lCompCnt, 3, 0) > 0.0# Then
                        If darrPurity(lCompCnt, 2, 0) / darrPurity(lCompCnt, 3, 0) > 1.0# Then
                            ' This reduces to 100 * entry / row-2 value. Example: entry 5 with row
                            ' 2 = 12 gives 41.67, where the unscaled branch below gives 5 / 10 =
                            ' 50.
                            DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, 100.0# * darrPurity(lCompCnt, 3, lIndex) * (darrPurity(lCompCnt, 3, 0) / darrPurity(lCompCnt, 2, 0)) / darrPurity(lCompCnt, 3, 0)), False, True, HAlign.Center)
                        Else
                            DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, 100.0# * darrPurity(lCompCnt, 3, lIndex) / darrPurity(lCompCnt, 3, 0)), False, True, HAlign.Center)
                        End If
                    Else
                        DecorateCellsForNextRow("-", False, True, HAlign.Center)
                    End If

                Else
                    ' leave the remainder of the purity rows blank
                    For lCnt = 1 To 4
                        DecorateCellsForNextRow("", True, HAlign.Center)
                    Next lCnt

                End If

            Next lIndex

            '---------------------------------------------------------------------------------------
            ' Total Purity
            '---------------------------------------------------------------------------------------

            If barrExComp(lCompCnt) = False Then
                ' Component Purity
                If darrPurity(lCompCnt, 3, 0) > 0.0# Then
                    If darrPurity(lCompCnt, 2, 0) / darrPurity(lCompCnt, 3, 0) > 1.0# Then
                        ' The scaling cancels out to the row-3 value, so the shown purity never
                        ' exceeds it. Example: 12 against 10 shows 10, while 8 against 10 shows 8.
                        DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 2, 0) * (darrPurity(lCompCnt, 3, 0) / darrPurity(lCompCnt, 2, 0))), False, True, HAlign.Center)
                    Else
                        DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPurity(lCompCnt, 2, 0)), False, True, HAlign.Center)
                    End If
                Else
                    DecorateCellsForNextRow("-", False, True, HAlign.Center)
                End If
                ' Total Purity
                If darrPurity(lCompCnt, 3, 0) > 0.0# Then
                    ' The percentage is capped at 100. Example: 12 / 10 shows 100 and 8 / 10 shows
                    ' 80.
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, 100 * General.Min(1, darrPurity(lCompCnt, 2, 0) / darrPurity(lCompCnt, 3, 0))), False, True, HAlign.Center)
                Else
                    DecorateCellsForNextRow("-", False, True, HAlign.Center)
                End If
            Else
                DecorateCellsForNextRow("", True, HAlign.Center)
                DecorateCellsForNextRow("", True, HAlign.Center)
            End If

            '---------------------------------------------------------------------------------------
            ' Peak Heights
            '---------------------------------------------------------------------------------------
            DecorateCellsForNextRow("", True, HAlign.Center)

            For lIndex = 1 To lMaxNumPeak

                ' Element 0 of row 1 holds the entry count. Each entry, filled or blank, takes
                ' exactly 2 rows, which keeps the columns aligned.
                If lIndex <= darrPeak(lCompCnt, 1, 0) Then

                    ' Actual data found
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPeak(lCompCnt, 1, lIndex)), False, True, HAlign.Center)
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrPeak(lCompCnt, 2, lIndex)), False, True, HAlign.Center)

                Else

                    ' leave the remainder of the rows blank
                    For lCnt = 1 To 2
                        DecorateCellsForNextRow("", True, HAlign.Center)
                    Next lCnt

                End If

            Next lIndex

            '---------------------------------------------------------------------------------------
            ' Areas
            '---------------------------------------------------------------------------------------
            DecorateCellsForNextRow("", True, HAlign.Center)

            For lIndex = 1 To lMaxNumArea

                If lIndex <= darrArea(lCompCnt, 1, 0) Then

                    ' Actual data found
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrArea(lCompCnt, 1, lIndex)), False, True, HAlign.Center)
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrArea(lCompCnt, 2, lIndex)), False, True, HAlign.Center)

                Else

                    ' leave the remainder of the rows blank
                    For lCnt = 1 To 2
                        DecorateCellsForNextRow("", True, HAlign.Center)
                    Next lCnt

                End If

            Next lIndex

            '---------------------------------------------------------------------------------------
            ' Moment analysis
            '---------------------------------------------------------------------------------------
            DecorateCellsForNextRow("", True, HAlign.Center)

            For lIndex = 1 To lMaxNumArea

                ' Each entry, filled or blank, takes exactly 3 rows. The loop bound is the same
                ' one used for the areas.
                If lIndex <= darrMomAnal(lCompCnt, 1, 0) Then

                    ' Actual data found

                    ' column 3 = mean
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(lCompCnt, 3, lIndex)), False, True, HAlign.Center)
                    ' column 5 = mre cut off
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(lCompCnt, 5, lIndex)), False, True, HAlign.Center)
                    ' column 6 = mre threshold
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, darrMomAnal(lCompCnt, 6, lIndex)), False, True, HAlign.Center)

                Else

                    ' leave the remainder of the rows blank
                    For lCnt = 1 To 3
                        DecorateCellsForNextRow("", True, HAlign.Center)
                    Next lCnt

                End If

            Next lIndex

            '---------------------------------------------------------------------------------------
            ' Total and Sigma2
            '---------------------------------------------------------------------------------------
            DecorateCellsForNextRow("", True, HAlign.Center)

            ' Component sigma 2
            If barrExComp(lCompCnt) = False Then
                dSigma = 0
                If lCompCnt <= lNumComps Then
                    ' This is the spread of series 4 + (c - 1) between the last and first point.
                    ' Example: with 3 components, component 2 reads series 5 here, while the plot
                    ' reads series 4 + 3 + 1 = 8.
                    dSigma = darrData(lNumPoints, 4 + (lCompCnt - 1), 1) - darrData(1, 4 + (lCompCnt - 1), 1)
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, dSigma), False, True, HAlign.Center)
                Else
                    dSigma = darrData(lNumPoints, 1, 1) - darrData(1, 1, 1)
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, dSigma), False, True, HAlign.Center)
                End If

                ' MinTime and MaxTime are set only by ConvertArrayToDataTable, so the range here
                ' is that of the last plot build. Before any plot build both are zero and both
                ' ends fall at the same time.
                dArea = 0

                ' Loop through the points <=> we do a simpson for a certain series, for every point
                For lPoint = 1 To lNumPoints
                    ' Fill the first column showing time
                    dTwoDarr(lPoint, 1) = darrData(lPoint, 0, 2)
                    ' Fill the second column with the dependent data
                    dTwoDarr(lPoint, 2) = darrData(lPoint, 4 + (lCompCnt - 1), 2)
                Next lPoint

                ' Set the one data entity lowerbound
                dLowerEnd(1, 1) = MinTime
                ' Set the one data entity upperbound
                dUpperEnd(1, 1) = MaxTime

                ' Compute the function values and its derivatives at the boundery points
                ' Set them also in the lower and upper end of the array
                If General.CubicSpline(dTwoDarr, dLowerEnd) = True And General.CubicSpline(dTwoDarr, dUpperEnd) = True Then

                    ' In case everything went well
                    ' Calculate sigmatotal
                    dArea = (dUpperEnd(1, 2) - dLowerEnd(1, 2))

                End If

                If dArea > 0.0# Then
                    ' The total is capped at dSigma. Example: dSigma 4 and dArea 5 show 4, with RE
                    ' 100. dArea 3 shows 3, with RE 75.
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, General.Min(dSigma, dArea)), False, True, HAlign.Center)
                Else
                    DecorateCellsForNextRow("-", False, True, HAlign.Center)
                End If

                ' RE when using total area
                If dSigma > 0.0# And dArea > 0.0# Then
                    ' This is never above 100, because the numerator is capped at dSigma.
                    DecorateCellsForNextRow(General.SigFigFormat(lSigFigs, lDispOrder, (100 * General.Min(dSigma, dArea)) / dSigma), False, True, HAlign.Center)
                Else
                    DecorateCellsForNextRow("-", False, True, HAlign.Center)
                End If

            Else

                '//just entire row blank first column
                'others will be repainted next line
                DecorateCellsForNextRow("", True, HAlign.Center)
                DecorateCellsForNextRow("", True, HAlign.Center)
                DecorateCellsForNextRow("", True, HAlign.Center)

            End If

            ' This lets the grid repaint between components. Pending user input and events can
            ' also run before the build finishes.
            Application.DoEvents()
        Next lCompCnt

    End Sub

    ''' <summary>
    ''' Gives the current cell a Yes/No drop-down list. The list is keyed by column header caption,
    ''' so columns sharing a caption share one list, which is cleared and refilled on every call.
    ''' </summary>
    Private Sub CreateDropDownList()

        Dim drpDwn As ValueList
        Dim ColumnHead As String = String.Empty
            ColumnHead = grdMain.DisplayLayout.Bands(0).Columns(iCol).Header.Caption

            ' if the value list already exists then get the existing.
            ' new value lists cause memory leak
            If grdMain.DisplayLayout.ValueLists.Exists(ColumnHead) = True Then
                drpDwn = grdMain.DisplayLayout.ValueLists(ColumnHead)
            Else
                drpDwn = grdMain.DisplayLayout.ValueLists.Add(ColumnHead)
            End If

            drpDwn.ValueListItems.Clear()
            drpDwn.ValueListItems.Add(YES, YES)
            drpDwn.ValueListItems.Add(NO, NO)

            grdMain.Rows(iRow).Cells(iCol).ValueList = drpDwn
            grdMain.Rows(iRow).Cells(iCol).Style = ColumnStyle.DropDownList
            grdMain.DisplayLayout.Bands(0).Columns(iCol).ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.OnCellActivate

    End Sub

    ''' <summary>
    ''' Handles purity edits. The column index doubles as the component index into darrCompPurity.
    ''' </summary>
    Private Sub grdMain_AfterCellUpdate(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdMain.AfterCellUpdate

        Dim sNewValue As String = String.Empty

        ' Column index indicates component
        Dim lColIndex As Integer
        Dim lRowIndex As Integer
        Dim lCol As Integer
        Dim oComponent As Object

        ' Must not be in purity edit mode
        ' and not for purity header
        If bInitialised = True Then
            Exit Sub
        End If

        sNewValue = e.Cell.Text

        ' Get row & column indexes
        lColIndex = e.Cell.Column.Index
        lRowIndex = e.Cell.Row.Index

        ' Row 1 holds the Yes/No exclusion list, which is handled on list close-up instead.
        If (lRowIndex = 1) Then
            Exit Sub
        End If

        ' If purity escape = true then set to false
        If (bPureEscape = True) Then
            ' This is a one-shot flag: it swallows exactly one update and then clears itself.
            bPureEscape = False
            Exit Sub
        End If

        ' Accepts only values from 0 to 100. ValidDouble writes the accepted value into
        ' darrCompPurity for this column.
        If General.ValidDouble(e.Cell, 0.0#, 100.0#, darrCompPurity(lColIndex), "Purity") = True Then

            ' Also update CPM 
            ' OMIT PURITY LINE OF CPM
            lCol = 0
            ' The counter is advanced only for components that are not the counter ion. The k-th
            ' array entry therefore pairs with the k-th non-counter-ion component, and reordering
            ' this loop would misassign purities.
            For Each oComponent In oFlow.ComponentList.Components

                ' Must not update CPM purity for counter ion
                If Not oComponent Like sCounterIon Then
                    lCol = lCol + 1
                    ControlContext.ReportPurity(oComponent).Value = darrCompPurity(lCol)
                End If
            Next

            Cursor = Cursors.WaitCursor

            ' Normal purity update code
            ' ----------------------------------
            If BuildPurity() = True Then
                ' Draw report
                BuildReport()
            End If

            Cursor = Cursors.Default

        Else

            ' Not valid
            bInitialised = True
            e.Cell.Value = e.Cell.OriginalValue
            bInitialised = False

        End If

    End Sub

    ''' <summary>
    ''' Handles the Yes/No exclusion list in row 1. The column index is the component index.
    ''' </summary>
    Private Sub grdMain_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdMain.AfterCellListCloseUp
        Dim oComponent As Object

        Dim lCompCnt As Integer

        Dim lRow As Integer
        Dim lCol As Integer
        Dim lCount As Integer

        Dim sNewValue As String = String.Empty
        Dim sOldValue As String = String.Empty

        If bInitialised = True Then
            Exit Sub
        End If

        lRow = e.Cell.Row.Index
        lCol = e.Cell.Column.Index

        sNewValue = e.Cell.Text
        sOldValue = e.Cell.OriginalValue.ToString

        '//Do nothing if no change in value
        If sNewValue Like sOldValue = False And bPureEscape = False Then

            '//at least 1 component must always be included
            lCount = 0
            For lCompCnt = 1 To lNumComps
                If barrExComp(lCompCnt) = False Then
                    lCount = lCount + 1
                End If
            Next

            '//we dont want you to exclude the last component
            If lCount < 2 And sNewValue Like "yes" Then
                MsgBox("Must have at least 1" & vbCrLf & "included component!" & vbCrLf & vbCrLf & "Change ignored.", MsgBoxStyle.Exclamation, "Excluded Component")
                e.Cell.CancelUpdate()
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor
            '//update purity window
            barrExComp(lCol) = IIf(sNewValue Like "yes", True, False)

            '//Update Purity Column of CPM
            '//omit purity line of CPM
            lCount = 0
            ' This uses the same non-counter-ion numbering as the purity update, so barrExComp(k)
            ' goes to the k-th such component.
            For Each oComponent In oFlow.ComponentList.Components

                If Not oComponent Like sCounterIon Then
                    lCount = lCount + 1

                    ControlContext.ReportExComp(oComponent).Value = barrExComp(lCount)
                End If
            Next

            ' Set column index back to "", because we return from the other column row
            sColumnIndex = ""

            ' Make the grid ready for the other column
            Display()

            Cursor = Cursors.Default
        End If

    End Sub

    Private Sub grdMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdMain.KeyDown
        Dim oGrid As UltraGrid

        oGrid = sender

        If Not oGrid.ActiveCell Is Nothing Then
            ' The first key press on a cell that is not being edited opens the editor. The key is
            ' then sent again so the typed character is not lost.
            If Not oGrid.ActiveCell.IsInEditMode Then
                oGrid.PerformAction(UltraGridAction.EnterEditMode)
                PressKey(CByte(e.KeyCode))
            End If

            If e.KeyData = Keys.Enter Then
                ' Enter leaves edit mode, which commits the value and so raises the update
                ' handlers.
                oGrid.PerformAction(UltraGridAction.ExitEditMode)
            End If
        End If
    End Sub

    Private Sub grdMain_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles grdMain.DoubleClickCell
        If grdMain.Selected.Cells.Count > 0 Then
            ' Only the first selected cell is checked for editability.
            If grdMain.Selected.Cells(0).Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit Then
                grdMain.PerformAction(UltraGridAction.EnterEditMode)
            End If
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : BuildPlot
    '---------------------------------------------------------------------------------------
    '
    Private Function BuildPlot() As Boolean

        Dim dMaxStream As Double
        Dim dMinStream As Double
        Dim dtTable As DataTable

        oApp.MSG("  Plot drawing...")
        Application.DoEvents()

        ' Default no display
        BuildPlot = False

        ' it could be possible that someone changed to view graph before result view is built
        ' during purity reporting. not likely
        bIsZoomed = False

        ' We can plot only if arrays are filled in and the ouptut stream exists
        If oStrmIn Is Nothing Or oStrmOut Is Nothing Or dComInt = 0.0# Then
            ' Returns False and leaves the chart as it was, since clearing happens only after this
            ' check.
            Exit Function
        Else
            ' Ok we can plot it

            Try
                With chtMain

                    ' This must run before SetChartArea. It sets MaxTime, MinTime and the stream
                    ' range that the axes use.
                    dtTable = ConvertArrayToDataTable(dMaxStream, dMinStream)

                    ' properties for the whole chart
                    .ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.Composite
                    ' Everything is cleared first, so repeated builds do not stack areas, layers
                    ' or legends.
                    .CompositeChart.ChartAreas.Clear()
                    .Series.Clear()
                    .CompositeChart.ChartLayers.Clear()
                    .CompositeChart.Legends.Clear()

                    Dim MyArea As New ChartArea
                    Dim axisX As New AxisItem
                    Dim axisY As New AxisItem

                    SetChartArea(MyArea, axisX, axisY, dMaxStream, dMinStream)

                    SetXYSeriesAndChartLayerAppearance(dtTable, MyArea, axisX, axisY)

                    ' titles
                    .TitleBottom.Visible = True
                    .TitleBottom.Text = "Time (" & sTimeUnits & ")"
                    .TitleBottom.HorizontalAlign = StringAlignment.Center
                    .TitleLeft.Visible = True
                    .TitleLeft.Text = "Concentration (" & sConcUnits & ")"
                    .TitleLeft.HorizontalAlign = StringAlignment.Center

                    .Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:0.00e+00>"

                End With

                oApp.MSG("  Plot drawing completed")
                Application.DoEvents()
                BuildPlot = True
            Catch ex As Exception
                General.DisplayError("BuildPlot")
            End Try
        End If

    End Function

    ''' <summary>
    ''' Builds one row per point: a Time column plus one column per included component, named after
    ''' it. It returns the concentration range through the ByRef arguments and sets MaxTime and
    ''' MinTime as a side effect.
    ''' </summary>
    Private Function ConvertArrayToDataTable(ByRef MaxStream As Double, ByRef MinStream As Double) As DataTable
        Dim tempTable As DataTable
        Dim tempRow As DataRow
        Dim ColumnLabel As String = String.Empty
        Dim FirstColumn As Boolean = True

        ' Both bounds start from point 1, so the ElseIf below cannot miss the first value.
        MaxTime = darrData(1, 0, 2)
        MinTime = darrData(1, 0, 2)

        tempTable = New DataTable

        ' put time grid into the time column of our table
        ColumnLabel = "Time"
        ' Columns are typed String. The comparisons below convert the stored text back to numbers.
        tempTable.Columns.Add(ColumnLabel, GetType(String))
        For lPoint = 1 To lNumPoints
            ' one row per point
            tempRow = tempTable.NewRow
            ' the first column ("time") in this row contains the time grid data
            tempRow(ColumnLabel) = darrData(lPoint, 0, 2)

            tempTable.Rows.Add(tempRow)

            If tempRow(ColumnLabel) > MaxTime Then
                MaxTime = tempRow(ColumnLabel)
            ElseIf tempRow(ColumnLabel) < MinTime Then
                MinTime = tempRow(ColumnLabel)
            End If
        Next lPoint

        ' cycle through each series
        For lSeries = 1 To lNumComps
            ' Excluded components get no column and do not affect the Y range. If every component
            ' is excluded, MaxStream and MinStream keep their incoming values.
            If barrExComp(lSeries) = False Then

                ' If this is the first column then find the maximum value to define the axis later
                If FirstColumn = True Then
                    ' For this column (the first column), read all the data and
                    ' find the maximum.
                    ' Do place a 'minimum'
                    MaxStream = darrData(1, 4 + lNumComps + (lSeries - 1), 2)
                    MinStream = darrData(1, 4 + lNumComps + (lSeries - 1), 2)
                    FirstColumn = False
                End If

                ' point as label for x axis
                ' we know the name of column
                ' our first column is stream so always second col on grid
                ColumnLabel = sarrCompNames(lSeries)

                ' Columns are keyed by name, so two components with the same name would make
                ' Columns.Add throw.
                tempTable.Columns.Add(ColumnLabel, GetType(String))

                ' values for this series
                For lPoint = 1 To lNumPoints
                    ' value in the series' incremented column data and in the current row     
                    ' column data starts from 4
                    ' row data starts from 0
                    ' y-axis = series
                    tempTable.Rows(lPoint - 1)(ColumnLabel) = darrData(lPoint, 4 + lNumComps + (lSeries - 1), 2)
                    If tempTable.Rows(lPoint - 1)(ColumnLabel) > MaxStream Then
                        MaxStream = tempTable.Rows(lPoint - 1)(ColumnLabel)
                    ElseIf tempTable.Rows(lPoint - 1)(ColumnLabel) < MinStream Then
                        MinStream = tempTable.Rows(lPoint - 1)(ColumnLabel)
                    End If
                Next lPoint

            End If
        Next lSeries

        ConvertArrayToDataTable = tempTable
    End Function

    Private Sub SetChartArea(ByRef AArea As ChartArea, ByRef axisX As AxisItem, ByRef axisY As AxisItem, ByVal MaxValue As Double, ByVal MinValue As Double)

        Me.chtMain.CompositeChart.ChartAreas.Add(AArea)

        axisX.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.X_Axis
        axisX.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.Numeric
        axisX.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.GridIndex
        axisX.Labels.ItemFormatString = "<DATA_VALUE:0.##>"
        axisX.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalRightFacing
        ' month day & year based on datetime; time based on double
        axisX.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
        ' The X range comes from MinTime and MaxTime, which are set by ConvertArrayToDataTable.
        axisX.RangeMax = MaxTime
        axisX.RangeMin = MinTime
        axisX.Extent = 40

        'readjust
        axisX.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        axisX.TickmarkPercentage = 25.0
        axisX.ScrollScale.Visible = True

        axisY.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.Y_Axis
        axisY.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.Numeric
        axisY.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.GridIndex
        axisY.Labels.ItemFormatString = "<DATA_VALUE:00.00e+00>"
        axisY.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
        axisY.RangeMax = MaxValue
        axisY.RangeMin = MinValue
        axisY.Extent = 100
        'readjust
        axisY.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        axisY.TickmarkPercentage = 25.0
        axisY.ScrollScale.Visible = True

        ' Two more unlabelled axes with extent 15 are added to the same area.
        Dim axisY2 As New AxisItem
        axisY2.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.Y2_Axis
        axisY2.Extent = 15
        axisY2.Margin.Far.Value = 100.0
        axisY2.Visible = True
        axisY2.Labels.Visible = False

        Dim axisX2 As New AxisItem
        axisX2.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.X2_Axis
        axisX2.Extent = 15
        axisX2.Margin.Far.Value = 100.0
        axisX2.Visible = True
        axisX2.Labels.Visible = False

        AArea.Axes.Add(axisX)
        AArea.Axes.Add(axisY)
        AArea.Axes.Add(axisY2)
        AArea.Axes.Add(axisX2)
    End Sub

    Private Function GetColor(ByVal iline As Integer) As Color

        Select Case iline
            Case 1
                GetColor = Color.Red
            Case 2
                GetColor = Color.Blue
            Case 3
                GetColor = Color.Green
            Case 4
                GetColor = Color.Black
            Case 5
                GetColor = Color.Orange
            Case 6
                GetColor = Color.Purple
            Case 7
                GetColor = Color.Gray
            Case 8
                GetColor = Color.Brown
            Case 9
                GetColor = Color.Olive
            Case 10
                GetColor = Color.Yellow
            Case 11
                GetColor = Color.Cyan
            Case 12
                GetColor = Color.Azure
            Case Else
                GetColor = Color.White
        End Select

    End Function

#End Region

End Class
