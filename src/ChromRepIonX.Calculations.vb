Imports ChromShared.General
Imports Infragistics.Win
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Captures the inlet and outlet histories over the communication interval into darrData, in
    ''' the same layout as ChromRep but in equivalents. The column's counter ion is left out, so
    ''' the k-th component here is the k-th component that is not the counter ion.
    ''' </summary>
    Private Function GetData(ByRef dStartTime As Double, ByRef dEndTime As Double) As Boolean
        Try

            oApp.MSG("  Data capture...")
            System.Windows.Forms.Application.DoEvents()

            GetData = False
            If oStrmIn Is Nothing Or oStrmOut Is Nothing Then Exit Function
            sCounterIon = oFlow.Blocks(sColumnIndex).Counter_Ion.Value
            Dim oItem As Object
            Dim oComps As New Collection
            For Each oItem In oFlow.ComponentList.Components
                If Not oItem Like sCounterIon Then oComps.Add(oItem)
            Next
            lNumComps = oComps.Count
            dComInt = oSim.CommunicationInterval
            ' A zero interval would divide by zero below, so capture stops and returns False.
            If dComInt = 0 Then Exit Function
            dCStartTime = dComInt * (Int(dStartTime / dComInt))
            dCEndTime = dComInt * (Int(dEndTime / dComInt))
            lNumPoints = Int((dCEndTime - dCStartTime) / dComInt) + 1
            ' Column 0 is time, then quantity, volume and total concentration, lNumComps columns
            ' each of component quantity, concentration and purity, and last the flow rate. The
            ' third index is 1 for inlet and 2 for outlet.
            ReDim darrData(lNumPoints, 4 + 3 * lNumComps, 2)
            ReDim sarrCompNames(lNumComps)
            Dim oStream As Object
            Dim I, C, Z, K As Integer
            Dim dTempVal1 As Double
            Dim dTempVal2 As Double
            Dim dTempTotal As Double
            Dim bNow As Boolean
            Dim bNext As Boolean
            Dim darrTempData(lNumPoints, 2) As Double
            Dim darrTempPeak(2) As Double
            ReDim darrPeak(lNumComps, 2, 0)
            ReDim darrCompPurity(lNumComps)
            ReDim barrExComp(lNumComps)

            For K = 1 To lNumComps
                sarrCompNames(K) = oComps(K)
                darrCompPurity(K) = ControlContext.ReportPurity(oComps(K)).Value
                barrExComp(K) = ControlContext.ReportExComp(oComps(K)).Value
            Next

            oApp.MSG("    Start time = " & dCStartTime)
            oApp.MSG("    End time = " & dCEndTime)
            oApp.MSG("    Communication interval = " & dComInt)
            oApp.MSG("    Number points = " & lNumPoints)
            oApp.MSG("    Column block = " & sColumnIndex)
            oApp.MSG("    Counter ion = " & sCounterIon)
            oApp.MSG("    Input stream = " & oStrmIn.GetPath)
            oApp.MSG("    Output stream = " & oStrmOut.GetPath)
            System.Windows.Forms.Application.DoEvents()

            For Z = 1 To 2
                oStream = IIf(Z = 1, oStrmIn, oStrmOut)
                System.Windows.Forms.Application.DoEvents()
                For I = 1 To lNumPoints
                    darrData(I, 0, Z) = dCStartTime + (I - 1) * dComInt
                Next
                CaptureHistory(oStream.Total_Eq.History, sEqUnits, 1, Z)
                CaptureHistory(oStream.Total_Material.History, sVolUnits, 2, Z)
                CaptureHistory(oStream.Total_Concentration.History, sConcUnits, 3, Z)

                For K = 1 To lNumComps
                    ' Excluded components keep the zeros from ReDim in their quantity,
                    ' concentration and purity columns.
                    If Not barrExComp(K) Then
                        CaptureHistory(oStream.Total_Component(oComps(K)).History, sEqUnits, 3 + K, Z)
                        C = 3 + lNumComps + K
                        CaptureHistory(oStream.C(oComps(K)).History, sConcUnits, C, Z)
                        'blank tailings below a fraction of the component's own maximum
                        dTempVal1 = 0
                        For I = 1 To lNumPoints
                            If darrData(I, C, Z) > dTempVal1 Then dTempVal1 = darrData(I, C, Z)
                        Next
                        For I = 1 To lNumPoints
                            If darrData(I, C, Z) < dTempVal1 * dZeroConc Then darrData(I, C, Z) = 0
                        Next
                        ' Peak bounds come only from the outlet: bNow while rising, bNext while
                        ' falling, dTempVal1 the running extreme and dTempVal2 its time.
                        dTempVal1 = 0
                        dTempVal2 = 0
                        bNow = False
                        bNext = False
                        darrPeak(K, 1, 0) = 0
                        If Z = 2 Then
                            For I = 1 To lNumPoints
                                If darrData(I, C, Z) > dTempVal1 And Not bNext Then 'rising
                                    bNow = True
                                    dTempVal2 = darrData(I, 0, Z)
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf bNow And darrData(I, C, Z) < dTempVal1 And darrData(I, C, Z) > dZeroConc Then 'end of a peak - save bounds
                                    darrPeak(K, 1, 0) = darrPeak(K, 1, 0) + 1
                                    If UBound(darrPeak, 3) < darrPeak(K, 1, 0) Then
                                        ReDim Preserve darrPeak(lNumComps, 2, darrPeak(K, 1, 0))
                                    End If
                                    darrPeak(K, 1, darrPeak(K, 1, 0)) = dTempVal2 - dComInt
                                    darrPeak(K, 2, darrPeak(K, 1, 0)) = dTempVal2 + 2 * dComInt
                                    bNow = False
                                    bNext = True
                                    dTempVal2 = darrData(I, 0, Z)
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf bNext And darrData(I, C, Z) < dTempVal1 Then 'still falling
                                    dTempVal2 = darrData(I, 0, Z)
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf bNext And darrData(I, C, Z) > dTempVal1 Then 'begin new set
                                    bNext = False
                                    bNow = True
                                    dTempVal2 = darrData(I, 0, Z)
                                    dTempVal1 = darrData(I, C, Z)
                                End If
                            Next
                        End If
                    End If
                Next

                'purity: each included component's share of the included concentrations
                For I = 1 To lNumPoints
                    dTempTotal = 0
                    For K = 1 To lNumComps
                        If Not barrExComp(K) Then dTempTotal = dTempTotal + darrData(I, 3 + lNumComps + K, Z)
                    Next
                    For K = 1 To lNumComps
                        If Not barrExComp(K) And dTempTotal > 0 Then
                            darrData(I, 3 + 2 * lNumComps + K, Z) = darrData(I, 3 + lNumComps + K, Z) / dTempTotal
                        End If
                    Next
                Next

                CaptureHistory(oStream.F.History, sFlowUnits, 4 + 3 * lNumComps, Z)
            Next Z

            'refine the peaks of the included components to their tops
            lMaxNumPeak = 0
            For K = 1 To lNumComps
                If Not barrExComp(K) Then
                    If darrPeak(K, 1, 0) > lMaxNumPeak Then lMaxNumPeak = darrPeak(K, 1, 0)
                    For I = 1 To lNumPoints
                        darrTempData(I, 1) = darrData(I, 0, 2)
                        darrTempData(I, 2) = darrData(I, 3 + lNumComps + K, 2)
                    Next
                    For I = 1 To darrPeak(K, 1, 0)
                        ' Coarse lower bound, half the width between the bounds, coarse upper bound.
                        If GoldenSection(darrPeak(K, 1, I), (darrPeak(K, 2, I) - darrPeak(K, 1, I)) / 2, _
                         darrPeak(K, 2, I), darrTempData, dSolTol, lMaxIter, True, False, darrTempPeak) Then
                            darrPeak(K, 1, I) = darrTempPeak(1)
                            darrPeak(K, 2, I) = darrTempPeak(2)
                        Else
                            darrPeak(K, 1, I) = 0
                            darrPeak(K, 2, I) = 0
                        End If
                    Next
                End If
            Next
            oApp.MSG("  Data capture completed")
            System.Windows.Forms.Application.DoEvents()

            'calculate peak areas (only Z=2)
            GetData = BuildArea() And BuildPurity()

        Catch ex As Exception
            DisplayError("GetData")
        End Try
    End Function

    ''' <summary>
    ''' Reads one history in the given units into column C of darrData for stream Z. Values above
    ''' 9.9E+27 are not available: they take the previous point's value, or 0 at the first point.
    ''' </summary>
    Private Sub CaptureHistory(ByVal oReportProperty As Object, ByVal sUnits As String, ByVal C As Integer, ByVal Z As Integer)
        Dim I As Integer
        oReportProperty.Units = sUnits
        For I = 1 To lNumPoints
            darrData(I, C, Z) = oReportProperty.AtTime(darrData(I, 0, Z))
            If darrData(I, C, Z) > 9.9E+27 Then
                darrData(I, C, Z) = IIf(I = 1, 0, darrData(I - 1, C, Z))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True on success. Any exception is reported through DisplayError and leaves the
    ''' result False. darrData, darrCompPurity (in percent) and barrExComp must already be filled.
    ''' </summary>
    Private Function BuildPurity() As Boolean

        'Integration function by either linear interpolation or numerical minimisation of integral purity
        ' bIntegralPurity determines the method
        Dim i As Integer, j As Integer, k As Integer, m As Integer, n As Integer
        Dim CrossedStart As Boolean
        Dim CrossedEnd As Boolean
        Dim dStartTime As Double, dEndTime As Double
        Dim dPurity As Double
        Dim CStart(,) As Double
        Dim CEnd(,) As Double
        Dim CurrData(,) As Double
        Dim QStart(,) As Double
        Dim QEnd(,) As Double
        Dim ThisPure() As Double
        Dim dTimeStep As Double, dCountPurity As Double
        Dim CurrentPurities() As Double
        Dim AreaFn As New AreaFunction
        Dim NelderMeadPurityFunc As New NelderMead

        oApp.MSG("  Purity calculations...")
        Application.DoEvents()

        BuildPurity = False

        Try

            ' Redim the purity array
            ReDim darrPurity(lNumComps, 3, 0)
            ' Layout per component m: (m,1,0) is the portion count, (m,1,j) the start, (m,2,j) the
            ' end and (m,3,j) the quantity. (m,2,0) is the total pure quantity and (m,3,0) the
            ' total material. lMaxNumPurity is the largest count over all components and sets how
            ' many purity row groups the report has.
            lMaxNumPurity = 0

            For m = 1 To lNumComps

                ' Excluded components keep the zero counts set by the ReDim.
                If barrExComp(m) = False Then

                    If bIntegralPurity = False Then

                        'Use strict definition of purity

                        'Resize the CStart and CEnd arrays
                        ReDim CStart(lNumPoints, 2)
                        ReDim CEnd(lNumPoints, 2)
                        ReDim QStart(1, 2)
                        ReDim QEnd(1, 2)
                        ReDim ThisPure(2)

                        'Copy over the data
                        For j = 1 To lNumPoints

                            CStart(j, 1) = darrData(j, 0, 2)
                            CStart(j, 2) = darrData(j, 4 + (m - 1), 2)
                            CEnd(j, 1) = darrData(j, 0, 2)
                            ' Column 4 + 2 * lNumComps + (m - 1) holds the purity fraction that is
                            ' compared with the target.
                            CEnd(j, 2) = darrData(j, 4 + 2 * lNumComps + (m - 1), 2)
                        Next j

                        'Initializing purity locators
                        CrossedStart = False
                        CrossedEnd = False
                        darrPurity(m, 1, 0) = 0

                        For j = 1 To lNumPoints - 1

                            ' Strict rule: each pure portion starts where the purity fraction
                            ' rises to the target and ends where it falls back. CrossedStart and
                            ' CrossedEnd track the open portion, and both are cleared once it is
                            ' stored.
                            If CrossedStart = False And _
                            CrossedEnd = False And _
                            darrData(j, 4 + 2 * lNumComps + (m - 1), 2) <= darrCompPurity(m) / 100 And _
                            darrData(j + 1, 4 + 2 * lNumComps + (m - 1), 2) >= darrCompPurity(m) / 100 Then

                                'Purity fraction increases above required purity

                                'Start of a new pure portion

                                CrossedStart = True

                                'One more purity result
                                darrPurity(m, 1, 0) = darrPurity(m, 1, 0) + 1

                                'Resize the purity array if necessary
                                If UBound(darrPurity, 3) < darrPurity(m, 1, 0) Then
                                    ' ReDim Preserve can only grow the last dimension, which is
                                    ' why the portion index is the third one and the count sits at
                                    ' index 0 of it.
                                    ReDim Preserve darrPurity(lNumComps, 3, darrPurity(m, 1, 0))
                                End If

                                ' The required purity is a percentage, so 99 becomes a target
                                ' fraction of 0.99.
                                ThisPure(2) = darrCompPurity(m) / 100
                                ' Secant looks for the time inside this interval where the purity
                                ' column of CEnd equals ThisPure(2). If it fails, the interval
                                ' midpoint is used, e.g. 2.0 and 2.5 give 2.25.
                                If Secant(darrData(j, 0, 2), darrData(j + 1, 0, 2), CEnd, dSolTol, lMaxIter, ThisPure) Then

                                    dStartTime = ThisPure(1)

                                Else

                                    dStartTime = (darrData(j, 0, 2) + darrData(j + 1, 0, 2)) / 2

                                End If

                                darrPurity(m, 1, darrPurity(m, 1, 0)) = dStartTime

                            ElseIf CrossedStart = False And CrossedEnd = False And darrData(j, 4 + 2 * lNumComps + (m - 1), 2) >= darrCompPurity(m) / 100 And _
                            darrData(j + 1, 4 + 2 * lNumComps + (m - 1), 2) >= darrCompPurity(m) / 100 Then

                                'We are already above the required purity at the start of the integration: assume the start is at the zero data time (NOT the area zero exit time)

                                'Start of a new pure portion

                                CrossedStart = True

                                'One more purity result
                                darrPurity(m, 1, 0) = darrPurity(m, 1, 0) + 1

                                'Resize the purity array if necessary
                                If UBound(darrPurity, 3) < darrPurity(m, 1, 0) Then
                                    ReDim Preserve darrPurity(lNumComps, 3, darrPurity(m, 1, 0))
                                End If

                                'Use the zero based start time (or failing that the first data point)
                                ThisPure(2) = darrCompPurity(m) / 100
                                ' A run that is already pure at the first point starts at the
                                ' first data time. Later starts use the interval before this one.
                                If j > 1 Then

                                    If Secant(darrData(j - 1, 0, 2), darrData(j, 0, 2), CEnd, dSolTol, lMaxIter, ThisPure) Then

                                        dStartTime = ThisPure(1)

                                    Else

                                        dStartTime = (darrData(j - 1, 0, 2) + darrData(j, 0, 2)) / 2

                                    End If

                                Else

                                    dStartTime = darrData(j, 0, 2)

                                End If

                                darrPurity(m, 1, darrPurity(m, 1, 0)) = dStartTime

                            ElseIf CrossedStart = True And CrossedEnd = False And darrData(j, 4 + 2 * lNumComps + (m - 1), 2) >= darrCompPurity(m) / 100 And _
                            darrData(j + 1, 4 + 2 * lNumComps + (m - 1), 2) <= darrCompPurity(m) / 100 Then

                                'Purity drops below required purity

                                'The end of a purity portion has been reached

                                CrossedEnd = True

                                ThisPure(2) = darrCompPurity(m) / 100
                                If Secant(darrData(j, 0, 2), darrData(j + 1, 0, 2), CEnd, dSolTol, lMaxIter, ThisPure) Then

                                    dEndTime = ThisPure(1)

                                Else

                                    dEndTime = (darrData(j, 0, 2) + darrData(j + 1, 0, 2)) / 2

                                End If

                                darrPurity(m, 2, darrPurity(m, 1, 0)) = dEndTime

                            ElseIf CrossedStart = True And CrossedEnd = False And darrData(j, 4 + 2 * lNumComps + (m - 1), 2) <= darrCompPurity(m) / 100 And _
                           darrData(j + 1, 4 + 2 * lNumComps + (m - 1), 2) <= darrCompPurity(m) / 100 Then

                                'We have not met the required purity before the end of the data

                                CrossedEnd = True

                                ThisPure(2) = darrCompPurity(m) / 100
                                If j > 1 Then
                                    If Secant(darrData(j - 1, 0, 2), darrData(j, 0, 2), CEnd, dSolTol, lMaxIter, ThisPure) Then

                                        dEndTime = ThisPure(1)

                                    Else

                                        dEndTime = (darrData(j - 1, 0, 2) + darrData(j, 0, 2)) / 2

                                    End If
                                Else

                                    dEndTime = darrData(j, 0, 2)

                                End If

                                darrPurity(m, 2, darrPurity(m, 1, 0)) = dEndTime

                            End If

                            ' A portion still open at the last interval is closed at the last data
                            ' time.
                            If j = lNumPoints - 1 And CrossedStart = True And CrossedEnd = False Then

                                'We have not met the required purity before the end of the data
                                'and the peak is cut off before the end.

                                CrossedEnd = True
                                dEndTime = darrData(lNumPoints, 0, 2)
                                darrPurity(m, 2, darrPurity(m, 1, 0)) = dEndTime

                            End If

                            If CrossedStart = True And CrossedEnd = True Then

                                'If we are here, we have identified the start and end of a
                                ' pure portion. Calculate the mass of this portion.
                                CrossedStart = False
                                CrossedEnd = False

                                QStart(1, 1) = dStartTime
                                QEnd(1, 1) = dEndTime

                                ' Column 2 of CStart is read as a running quantity, so the portion
                                ' quantity is the spline value at the end minus the value at the
                                ' start. A negative result is stored as 0. If either spline fails,
                                ' the entry keeps its slot in the count but holds zeros.
                                If CubicSpline(CStart, QStart) = True And CubicSpline(CStart, QEnd) Then

                                    dPurity = QEnd(1, 2) - QStart(1, 2)

                                    If dPurity > 0 Then

                                        darrPurity(m, 3, darrPurity(m, 1, 0)) = dPurity

                                    Else

                                        darrPurity(m, 3, darrPurity(m, 1, 0)) = 0

                                    End If

                                Else

                                    'Could not find cubic spline

                                    darrPurity(m, 1, darrPurity(m, 1, 0)) = 0
                                    darrPurity(m, 2, darrPurity(m, 1, 0)) = 0
                                    darrPurity(m, 3, darrPurity(m, 1, 0)) = 0

                                End If

                            End If

                        Next j

                        If lMaxNumPurity < darrPurity(m, 1, 0) Then

                            lMaxNumPurity = darrPurity(m, 1, 0)

                        End If

                    Else

                        'Use integral definition of purity

                        'Use the optimisation algorithms to adjust the start and end points of the areas

                        'Resize the data, time bound and purity arrays
                        ReDim CurrData(lNumPoints, lNumComps + 1)
                        Dim TimeBounds(2) As Double
                        ReDim CStart(lNumPoints, 2)
                        ReDim ThisPure(2)
                        ReDim QStart(1, 2)
                        ReDim QEnd(1, 2)

                        'Copy over the time and the data of all included components
                        For i = 1 To lNumComps + 1
                            ' Column 1 holds time. Columns of excluded components are left at
                            ' zero.
                            If i = 1 Or barrExComp(i - 1) = False Then
                                For k = 1 To lNumPoints
                                    If i = 1 Then
                                        CurrData(k, i) = darrData(k, 0, 2)
                                    Else
                                        CurrData(k, i) = darrData(k, 4 + lNumComps + (i - 2), 2)
                                    End If
                                Next k
                            End If
                        Next i

                        'Use the time step to determine when starting to move the starting/end points
                        dTimeStep = CurrData(2, 1) - CurrData(1, 1)

                        'Send the objective function,
                        'number of components for the first data (time)
                        'current component index
                        'the data itself
                        'and the excluded components

                        With AreaFn
                            .NumComp = lNumComps
                            .CurrentComp = m
                            .RunData = Support.CopyArray(CurrData)
                            .ExcludedComp = Support.CopyArray(barrExComp)
                        End With

                        'Copy the required purities
                        ReDim CurrentPurities(lNumComps)
                        For i = 1 To lNumComps
                            CurrentPurities(i) = darrCompPurity(i) / 100
                        Next i

                        With AreaFn
                            .UserPure = Support.CopyArray(CurrentPurities)
                        End With

                        'Send the Nelder mead options and attach this instance of the obj function
                        'Link the user defined function to the Nelder Mead method

                        With NelderMeadPurityFunc
                            .UserFunc = AreaFn
                            .H = dPerturb
                            .iters = lMaxIter
                            .errTol = dSolTol
                        End With

                        'Copy the time data
                        For i = 1 To lNumPoints
                            CStart(i, 1) = darrData(i, 0, 2)
                        Next i

                        ' The integral rule refines the areas found by BuildArea, so BuildArea
                        ' must run before this; a component with no areas gets no integral purity
                        ' portions.
                        For j = 1 To darrArea(m, 1, 0)

                            ' The optimiser's search window is the area widened by half a time
                            ' step on each side, e.g. area 3.0 to 5.0 with a step of 0.1 gives
                            ' 2.95 to 5.05.
                            TimeBounds(1) = darrArea(m, 1, j) - dTimeStep / 2
                            TimeBounds(2) = darrArea(m, 2, j) + dTimeStep / 2
                            AreaFn.TimeBounds = Support.CopyArray(TimeBounds)

                            ThisPure(1) = darrArea(m, 1, j)
                            ThisPure(2) = darrArea(m, 2, j)

                            QStart(1, 1) = ThisPure(1)
                            QEnd(1, 1) = ThisPure(2)

                            'Sum the quantities of all included components over this area
                            dCountPurity = 0
                            ' Total quantity of every included component over the area. The ratio
                            ' of the current component's share to this total is checked against
                            ' the required purity before any optimisation.
                            For i = 1 To lNumComps

                                If barrExComp(i) = False Then

                                    'Copy the data
                                    For n = 1 To lNumPoints
                                        CStart(n, 2) = darrData(n, 4 + (i - 1), 2)
                                    Next n

                                    CubicSpline(CStart, QStart)
                                    CubicSpline(CStart, QEnd)

                                    dCountPurity = dCountPurity + (QEnd(1, 2) - QStart(1, 2))

                                    If i = m Then

                                        'This is the purity of the current component
                                        dPurity = QEnd(1, 2) - QStart(1, 2)

                                    End If

                                End If

                            Next i

                            'Copy the data for the current component
                            For i = 1 To lNumPoints
                                ' The summing loop left CStart holding the last included
                                ' component, so it is reloaded with the current one before the
                                ' splines after optimisation.
                                CStart(i, 2) = darrData(i, 4 + (m - 1), 2)
                            Next i

                            'Search for the start and end time of a pure portion
                            If (dPurity / dCountPurity) >= darrCompPurity(m) / 100 Then
                                'Add a new entry for purity
                                darrPurity(m, 1, 0) = darrPurity(m, 1, 0) + 1

                                'Resize the purity array if necessary
                                If UBound(darrPurity, 3) < darrPurity(m, 1, 0) Then
                                    ReDim Preserve darrPurity(lNumComps, 3, darrPurity(m, 1, 0))
                                End If

                                darrPurity(m, 1, darrPurity(m, 1, 0)) = ThisPure(1)
                                darrPurity(m, 2, darrPurity(m, 1, 0)) = ThisPure(2)
                                If dPurity > 0 Then
                                    darrPurity(m, 3, darrPurity(m, 1, 0)) = dPurity
                                Else
                                    darrPurity(m, 3, darrPurity(m, 1, 0)) = 0
                                End If

                                ' The whole area already meets the required purity, so its own
                                ' bounds are recorded unchanged.
                                oApp.MSG("  !!Sufficiently resolved comp " & m & " peak " & j & ", above purity!")

                            Else

                                ' Only reached when the whole area is below the required purity.
                                ' On success ThisPure is read back as the new start and end times;
                                ' on failure no entry is added.
                                If NelderMeadPurityFunc.Evaluate(ThisPure, 2) Then

                                    'Start of a new pure portion
                                    'Add a new entry for purity
                                    darrPurity(m, 1, 0) = darrPurity(m, 1, 0) + 1

                                    'Resize the purity array if necessary
                                    If UBound(darrPurity, 3) < darrPurity(m, 1, 0) Then
                                        ReDim Preserve darrPurity(lNumComps, 3, darrPurity(m, 1, 0))
                                    End If

                                    darrPurity(m, 1, darrPurity(m, 1, 0)) = ThisPure(1)
                                    darrPurity(m, 2, darrPurity(m, 1, 0)) = ThisPure(2)

                                    QStart(1, 1) = ThisPure(1)
                                    QEnd(1, 1) = ThisPure(2)
                                    If CubicSpline(CStart, QStart) And CubicSpline(CStart, QEnd) Then

                                        dPurity = QEnd(1, 2) - QStart(1, 2)

                                        If dPurity > 0 Then

                                            darrPurity(m, 3, darrPurity(m, 1, 0)) = dPurity

                                        Else

                                            darrPurity(m, 3, darrPurity(m, 1, 0)) = 0

                                        End If

                                    Else

                                        'Could not find cubic spline
                                        darrPurity(m, 1, darrPurity(m, 1, 0)) = 0
                                        darrPurity(m, 2, darrPurity(m, 1, 0)) = 0
                                        darrPurity(m, 3, darrPurity(m, 1, 0)) = 0

                                    End If

                                    System.Windows.Forms.Application.DoEvents()

                                Else

                                    oApp.MSG("  !!Failed to find integral purity for comp " & m & " peak " & j & "! Increase interations or reduce purity")

                                End If

                            End If

                        Next j

                        If lMaxNumPurity < darrPurity(m, 1, 0) Then

                            lMaxNumPurity = darrPurity(m, 1, 0)

                        End If

                    End If

                    If darrPurity(m, 1, 0) > 0 Then
                        darrPurity(m, 2, 0) = 0
                        For j = 1 To darrPurity(m, 1, 0)
                            darrPurity(m, 2, 0) = darrPurity(m, 2, 0) + darrPurity(m, 3, j)
                        Next j
                        ' Total material is the last minus the first value of the running quantity
                        ' column, with index 1 in the third dimension, clamped at zero.
                        If (darrData(lNumPoints, 4 + m - 1, 1) - darrData(1, 4 + m - 1, 1)) > 0 Then
                            darrPurity(m, 3, 0) = darrData(lNumPoints, 4 + m - 1, 1) - darrData(1, 4 + m - 1, 1)
                        Else
                            darrPurity(m, 3, 0) = 0
                        End If
                    Else
                        darrPurity(m, 2, 0) = 0
                        darrPurity(m, 3, 0) = 0
                    End If

                End If

            Next m

            'Unsure if this manual de-allocation releases memory, but w/e
            AreaFn = Nothing

            NelderMeadPurityFunc = Nothing

            oApp.MSG("  Purity calculations completed")
            System.Windows.Forms.Application.DoEvents()

            BuildPurity = True

        Catch ex As Exception

            DisplayError("BuildPurity")

        End Try

    End Function
    ''' <summary>
    ''' Finds the areas above dZeroConc for each included component and their moments. darrPeak must
    ''' already be filled, because only areas that contain a peak are kept.
    ''' </summary>
    Private Function BuildArea() As Boolean

        'Area analysis by simple numerical integration

        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim CrossedStart As Boolean
        Dim CrossedEnd As Boolean
        Dim bConstraints As Boolean
        Dim exStartTime As Double
        Dim exEndTime As Double
        Dim dEndTime As Double
        Dim dExitStartTime As Double
        Dim dExitEndTime As Double
        Dim dZeroBaselineTime As Double
        ' These arrays are sized from lNumPoints when the method is entered, so lNumPoints must be
        ' set before the call.
        Dim CurrentComp(lNumPoints, 2) As Double
        Dim ThisPure(2) As Double
        Dim CStart(lNumPoints, 2) As Double
        Dim CStart2(lNumPoints, 2) As Double

        Try

            oApp.MSG("  Area and moment analysis calculations...")
            Application.DoEvents()

            BuildArea = False

            ' Redim the area arrays
            ReDim darrArea(lNumComps, 2, 0)
            ' darrMomAnal per area j: 1 is the zeroth moment, 2 the first raw moment, 3 the mean
            ' time, 4 the integral of the squared deviation, 5 the variance and 6 the plate
            ' number.
            ReDim darrMomAnal(lNumComps, 6, 0)
            lMaxNumArea = 0

            For k = 1 To lNumComps

                If barrExComp(k) = False Then

                    'Re-copy the data and shift in Zero centered time
                    'this is done so that the variance is calculated without
                    'the arbitrary elution time constant
                    For l = 1 To lNumPoints

                        CurrentComp(l, 1) = darrData(l, 0, 2)
                        CurrentComp(l, 2) = darrData(l, 4 + lNumComps + (k - 1), 2)

                        'Copy this in the array to compute the variance time shifted by the initial elution time
                        CStart(l, 1) = CurrentComp(l, 1) - dCStartTime
                        ' Times are shifted by dCStartTime, so the integration limits are shifted
                        ' the same way and the mean time is relative to it. For example, with
                        ' dCStartTime = 1.0 an area from 3.0 to 5.0 is integrated from 2.0 to 4.0.
                        CStart(l, 2) = CurrentComp(l, 2)
                    Next l

                    'Do the analysis
                    CrossedStart = False
                    CrossedEnd = False
                    ' The comparisons use the concentration column 4 + lNumComps + (k - 1) against
                    ' dZeroConc.
                    darrArea(k, 1, 0) = 0

                    'Data are already GRAND zero shifted
                    For j = 1 To lNumPoints - 1

                        'Check for crossing of the zero points
                        If CrossedStart = False And _
                        CrossedEnd = False And _
                        darrData(j, 4 + lNumComps + (k - 1), 2) <= dZeroConc And _
                        darrData(j + 1, 4 + lNumComps + (k - 1), 2) >= dZeroConc Then

                            'An entry greater than the zero will follow an entry that is lower
                            '- allowing for zero corrected data (use the second column which is zero corrected)

                            'Start of a new area portion

                            'Change the locators
                            CrossedStart = True

                            'Assume the exit time to be the one we leave
                            dExitStartTime = darrData(j, 0, 2)
                            dExitEndTime = darrData(j + 1, 0, 2)

                        ElseIf CrossedStart = False And CrossedEnd = False And j > 1 And _
                        darrData(j, 4 + lNumComps + (k - 1), 2) >= dZeroConc And _
                        darrData(j + 1, 4 + lNumComps + (k - 1), 2) >= dZeroConc Then

                            'Both entries are already above the zero
                            '- allowing for zero corrected data (use the second column which is zero corrected)

                            'Start of a new area portion

                            'Change the locators
                            CrossedStart = True

                            'Assume the exit time to be the one we leave
                            dExitStartTime = darrData(j - 1, 0, 2)
                            ' The start bracket is the interval before j, so this branch needs j >
                            ' 1. At j = 1 with both points above zero, the area starts at j = 2.
                            dExitEndTime = darrData(j, 0, 2)

                        ElseIf CrossedStart = True And CrossedEnd = False And _
                        darrData(j, 4 + lNumComps + (k - 1), 2) >= dZeroConc And _
                        darrData(j + 1, 4 + lNumComps + (k - 1), 2) <= dZeroConc Then

                            'An entry lower than the zero will follow an entry that is greater
                            '- allowing for zero corrected data (use the second column which is zero corrected)

                            'The end of an area portion has been reached

                            CrossedEnd = True

                            'Assume the exit time to be the one we leave
                            dEndTime = darrData(j, 0, 2)
                            dZeroBaselineTime = darrData(j + 1, 0, 2)

                        ElseIf CrossedStart = True And CrossedEnd = False And _
                         darrData(j, 4 + lNumComps + (k - 1), 2) <= dZeroConc And _
                        darrData(j + 1, 4 + lNumComps + (k - 1), 2) <= dZeroConc Then

                            'Both entries are already below the zero
                            '- allowing for zero corrected data (use the second column which is zero corrected)

                            'The end of an area portion has been reached

                            CrossedEnd = True

                            'Assume the exit time to be the one we leave
                            dEndTime = darrData(j - 1, 0, 2)
                            ' Both points are already below zero, so the crossing lies in the
                            ' interval before j.
                            dZeroBaselineTime = darrData(j, 0, 2)

                        ElseIf j = lNumPoints - 1 And CrossedStart = True Then

                            'The end of the data has been reached inside an area portion

                            CrossedEnd = True

                            'Assume the exit time to be the one we leave
                            dEndTime = darrData(j, 0, 2)
                            ' The end and the baseline time are equal here, so no search for the
                            ' exit end time is done later.
                            dZeroBaselineTime = darrData(j, 0, 2)

                        End If

                        ' An area is kept only if some peak time in darrPeak lies strictly between
                        ' the start of the entry bracket and the baseline time. Other areas are
                        ' dropped without being counted.
                        If CrossedStart = True And CrossedEnd = True Then

                            'If we are here, we have identified the start and end of a
                            ' valid area portion. Only consider areas with legit peaks
                            CrossedStart = False
                            CrossedEnd = False
                            bConstraints = False

                            'Make sure we are not looking at a random residual area.
                            For l = 1 To darrPeak(k, 1, 0)

                                'In order to accept an area, there must be a peak top residing
                                'between the start and the end, because every area must have a peak!!
                                If dExitStartTime < darrPeak(k, 1, l) And _
                                dZeroBaselineTime > darrPeak(k, 1, l) Then

                                    bConstraints = True

                                    Exit For

                                End If

                            Next l

                            If bConstraints = True Then

                                'Add a new entry for area
                                darrArea(k, 1, 0) = darrArea(k, 1, 0) + 1

                                'Resize the area array if necessary
                                If UBound(darrArea, 3) < darrArea(k, 1, 0) Then
                                    ReDim Preserve darrArea(lNumComps, 2, darrArea(k, 1, 0))
                                End If

                                ThisPure(2) = dZeroConc
                                ' Secant searches CurrentComp for the time where the concentration
                                ' equals dZeroConc within the bracket. If it fails, the midpoint
                                ' is used.
                                If Secant(dExitStartTime, dExitEndTime, CurrentComp, dSolTol, lMaxIter, ThisPure) Then

                                    exStartTime = ThisPure(1)

                                Else

                                    exStartTime = (dExitStartTime + dExitEndTime) / 2

                                End If

                                darrArea(k, 1, darrArea(k, 1, 0)) = exStartTime

                                'If they match, there is no need to search for the exit end time
                                If dZeroBaselineTime = dEndTime Then

                                    'Copy the baseline time in the end time because they are the same: ie the
                                    ' lower end is already at the zero level
                                    darrArea(k, 2, darrArea(k, 1, 0)) = dZeroBaselineTime

                                Else

                                    'If not, search for the exit end time
                                    ThisPure(2) = dZeroConc
                                    ' Second search, for the time where the concentration returns
                                    ' to the zero level, between the last time above it and the
                                    ' baseline time.
                                    If Secant(dEndTime, dZeroBaselineTime, CurrentComp, dSolTol, lMaxIter, ThisPure) Then

                                        exEndTime = ThisPure(1)

                                    Else

                                        exEndTime = (dEndTime + dZeroBaselineTime) / 2

                                    End If

                                    'Record the exit end time
                                    darrArea(k, 2, darrArea(k, 1, 0)) = exEndTime

                                End If

                            End If

                        End If

                    Next j

                    If lMaxNumArea < darrArea(k, 1, 0) Then

                        lMaxNumArea = darrArea(k, 1, 0)

                    End If

                    ' Redim the moment array
                    If lMaxNumArea > UBound(darrMomAnal, 3) Then
                        ' Only the last dimension can be preserved, so the moment array grows
                        ' along the area index.
                        ReDim Preserve darrMomAnal(lNumComps, 6, lMaxNumArea)
                    End If
                    darrMomAnal(k, 1, 0) = lMaxNumArea

                    For j = 1 To darrArea(k, 1, 0)

                        For l = 1 To lNumPoints

                            CStart2(l, 1) = CStart(l, 1)
                            ' Integrand c * t for the first raw moment.
                            CStart2(l, 2) = CStart(l, 2) * CStart(l, 1)

                        Next l

                        ' Zeroth moment (the area) over the shifted limits. If it fails, all six
                        ' moments for this area are zeroed.
                        If Simpson(CStart, darrArea(k, 1, j) - dCStartTime, darrArea(k, 2, j) - dCStartTime, lNumIntStrips, darrMomAnal(k, 1, j)) Then

                            ' Second moment of area

                            If Simpson(CStart2, darrArea(k, 1, j) - dCStartTime, darrArea(k, 2, j) - dCStartTime, lNumIntStrips, darrMomAnal(k, 2, j)) Then

                                ' Calculate the NTP

                                'Check the area for shifting precision errors
                                If darrMomAnal(k, 1, j) <> 0 Then

                                    ' Mean time = first moment / area. A zero area would divide by
                                    ' zero, so all derived moments are set to 0 instead.
                                    darrMomAnal(k, 3, j) = darrMomAnal(k, 2, j) / darrMomAnal(k, 1, j)

                                    For l = 1 To lNumPoints

                                        CStart2(l, 1) = CStart(l, 1)
                                        ' Integrand c * (t - mean)^2 for the second central
                                        ' moment.
                                        CStart2(l, 2) = CStart(l, 2) * ((CStart(l, 1) - darrMomAnal(k, 3, j)) ^ 2)

                                    Next l

                                    ' Variance = central moment / area, and plate number = mean^2
                                    ' / variance. For example, a mean of 4 and a variance of 0.5
                                    ' give 32.
                                    If Simpson(CStart2, darrArea(k, 1, j) - dCStartTime, darrArea(k, 2, j) - dCStartTime, lNumIntStrips, darrMomAnal(k, 4, j)) Then

                                        'Now compute the variance
                                        darrMomAnal(k, 5, j) = darrMomAnal(k, 4, j) / darrMomAnal(k, 1, j)

                                        'Compute the NTP, a measure of the broadening of the peaks due to dispersion
                                        darrMomAnal(k, 6, j) = ((darrMomAnal(k, 3, j)) ^ 2) / darrMomAnal(k, 5, j)

                                    Else

                                        darrMomAnal(k, 5, j) = 0
                                        darrMomAnal(k, 6, j) = 0

                                    End If

                                Else

                                    darrMomAnal(k, 3, j) = 0
                                    darrMomAnal(k, 4, j) = 0
                                    darrMomAnal(k, 5, j) = 0
                                    darrMomAnal(k, 6, j) = 0

                                End If

                            Else

                                'If this is a null area skip the comp
                                darrMomAnal(k, 1, j) = 0
                                darrMomAnal(k, 2, j) = 0
                                darrMomAnal(k, 3, j) = 0
                                darrMomAnal(k, 4, j) = 0
                                darrMomAnal(k, 5, j) = 0
                                darrMomAnal(k, 6, j) = 0

                            End If

                        Else

                            'If this is a null area skip the comp
                            darrMomAnal(k, 1, j) = 0
                            darrMomAnal(k, 2, j) = 0
                            darrMomAnal(k, 3, j) = 0
                            darrMomAnal(k, 4, j) = 0
                            darrMomAnal(k, 5, j) = 0
                            darrMomAnal(k, 6, j) = 0

                        End If

                    Next j

                End If

            Next k

            oApp.MSG("  Area and moment analysis calculations completed")
            Application.DoEvents()

            BuildArea = True

        Catch ex As Exception

            DisplayError("BuildArea")

        End Try

    End Function
    Private Function BuildReport() As Boolean

        oApp.MSG("  Table generation...")
        Application.DoEvents()

        BuildReport = False

        ' Exits without building a table unless both streams are set, dComInt is non-zero and the
        ' plot exists. The result stays False.
        If oStrmIn Is Nothing Or oStrmOut Is Nothing Or dComInt = 0 Or bIsPlotted = False Then
            Exit Function
        End If

        Try

            ' Turn off the grid visibility
            With grdMain

                ' The grid is hidden while it is filled. bInitialised is True only during filling.
                .Visible = False
                bInitialised = True

                'Fill the grid datasource
                Dim nR As Integer = 3 + (lMaxNumPurity * 4) + 2 + (lMaxNumPeak * 2) + (lMaxNumArea * 2) + (lMaxNumArea * 3) + 3 + 4
                ' The row count above must equal the rows written by PopulateFirstColumn. There
                ' are 3 heading rows, 4 per purity portion, 2 purity totals, 2 per peak, 2 per
                ' area, 3 moment rows per area, 3 closing rows and 4 blank separators. For
                ' example, 1 portion, 2 peaks and 1 area give 25 rows. nC is one label column plus
                ' one column per component.
                Dim nC As Integer = 1 + lNumComps

                .DataSource = GetUnderlyingDatatable(nR, nC)
                PresetGrid(1, 1)

                'Populate the first column
                PopulateFirstColumn()

                'Populate all other columns
                PopulateOtherColumn()

                'Display the grid
                .Visible = True

                bInitialised = False

            End With

            ' Load the grid formatting and dimensions
            ResizeGrid()
            oApp.MSG("  Table generation completed")
            Application.DoEvents()

            BuildReport = True

        Catch ex As Exception
            DisplayError("BuildReport")
            ' The grid was hidden before filling, so it is shown again after a failure.
            grdMain.Visible = True
            bInitialised = False
        End Try

    End Function

    ''' <summary>
    ''' The labels written here fix the row order. The row counts in BuildReport must change with
    ''' it.
    ''' </summary>
    Private Sub PopulateFirstColumn()

        ResetRowIndex()
        ResetColumnIndex()

        ' Write the extra information in the first column
        DecorateCurrentCells("", True, HAlign.Left)
        ' The first label goes in the current cell and each later call moves down one row.
        DecorateCellsForNextRow("Excluded", True, HAlign.Left)
        DecorateCellsForNextRow("Required purity (%)", True, HAlign.Left)

        Dim j As Integer

        ' Every component column gets lMaxNumPurity groups. Components with fewer portions have
        ' rows to spare.
        For j = 1 To lMaxNumPurity
            DecorateCellsForNextRow("Pure " & j & " start (" & sTimeUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("Pure " & j & " end (" & sTimeUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("Pure " & j & " quantity (" & sEqUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("Pure " & j & " yield (%)", True, HAlign.Left)
        Next j

        DecorateCellsForNextRow("Total pure quantity (" & sEqUnits & ")", True, HAlign.Left)
        DecorateCellsForNextRow("Total pure yield (%)", True, HAlign.Left)

        DecorateCellsForNextRow("", True, HAlign.Left)

        For j = 1 To lMaxNumPeak
            DecorateCellsForNextRow("Peak " & j & " time (" & sTimeUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("Peak " & j & " concentration (" & sConcUnits & ")", True, HAlign.Left)
        Next j


        DecorateCellsForNextRow("", True, HAlign.Left)

        For j = 1 To lMaxNumArea
            DecorateCellsForNextRow("Area " & j & _
                    " start time (" & sTimeUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("Area " & j & _
                    " end time (" & sTimeUnits & ")", True, HAlign.Left)
        Next j

        DecorateCellsForNextRow("", True, HAlign.Left)

        For j = 1 To lMaxNumArea
            DecorateCellsForNextRow("1st moment of area " & _
                    j & " (" & sTimeUnits & ")", True, HAlign.Left)
            DecorateCellsForNextRow("2nd central moment of area " & j, True, HAlign.Left)
            DecorateCellsForNextRow("NTP of area " & j, True, HAlign.Left)
        Next j

        DecorateCellsForNextRow("", True, HAlign.Left)

        DecorateCellsForNextRow("Total material in (" & sEqUnits & ")", True, HAlign.Left)
        DecorateCellsForNextRow("Range material out (" & sEqUnits & ")", True, HAlign.Left)
        DecorateCellsForNextRow("Range recovery (%)", True, HAlign.Left)

    End Sub

End Class
