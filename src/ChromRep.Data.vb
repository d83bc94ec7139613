' Samples simulation stream histories into the shared control arrays and then finds concentration
' peaks. GetData snaps the requested time window to whole communication intervals, then reads the
' inlet stream (Z=1) and the outlet stream (Z=2) into darrData, one column per quantity. While it
' reads outlet component concentrations, it records rough peak bounds in darrPeak. It then refines
' each bound with GoldenSection and hands off to BuildArea and BuildPurity. Those two read the
' arrays this method fills, so this method must run first.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ChromShared.General
Imports System.ComponentModel

Partial Public Class ChromRep
	Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True only when capture, peak area and purity building all succeed. The ByRef times
    ''' are read but not written.
    ''' </summary>
    Private Function GetData(ByRef dStartTime As Double, ByRef dEndTime As Double) As Boolean
        Try

            oApp.MSG("  Data capture...")
            ' Lets the form repaint so the status message shows before the long capture starts.
            System.Windows.Forms.Application.DoEvents()

            GetData = False
            ' The function returns False without touching the arrays when either stream is missing
            ' or the interval is zero. The zero check also keeps the divisions below from dividing
            ' by zero.
            If oStrmIn Is Nothing Or oStrmOut Is Nothing Then Exit Function
            lNumComps = oFlow.ComponentList.Components.Count
            dComInt = oSim.CommunicationInterval
            If dComInt = 0 Then Exit Function
            ' Both ends are rounded down to a whole multiple of the interval. For example, start
            ' 7.3, end 12.2 and interval 0.5 give 7.0 and 12.0, so the point count is Int(5/0.5)+1
            ' = 11.
            dCStartTime = dComInt * (Int(dStartTime / dComInt))
            dCEndTime = dComInt * (Int(dEndTime / dComInt))
            lNumPoints = Int((dCEndTime - dCStartTime) / dComInt) + 1
            ' Layout of darrData(point, column, stream): points start at 1; column 0 is time, 1 is
            ' total mass, 2 is total volume and 3 is total concentration. Columns 4..3+N hold
            ' component mass, 4+N..3+2N component concentration, 4+2N..3+3N component purity, and
            ' 4+3N flow, where N is the component count.
            ReDim darrData(lNumPoints, 4 + 3 * lNumComps, 2)
            ReDim sarrCompNames(lNumComps)
            Dim lCount As Integer
            Dim oItem As Object
            Dim oStream As Object
            Dim oReportProperty As Object
            Dim I, C, Z As Integer
            Dim dTempVal1 As Double
            Dim dTempVal2 As Double
            Dim bNow As Boolean
            Dim bNext As Boolean
            Dim darrTempData(lNumPoints, 2) As Double
            Dim darrTempPeak(2) As Double
            ' For darrPeak(k, j, p), element (k,1,0) holds component k's peak count. Elements
            ' (k,1,p) and (k,2,p) hold the start and end times of peak p, and the third dimension
            ' grows as peaks are found.
            ReDim darrPeak(lNumComps, 2, 0)
            ReDim darrCompPurity(lNumComps)
            ReDim barrExComp(lNumComps)

            'check export comps
            lCount = 0
            ' Fills the per-component settings 1..N in component-list order. Every later loop
            ' walks the list in the same order, so lCount lines up with these flags.
            For Each oItem In oFlow.ComponentList.Components
                lCount = lCount + 1
                darrCompPurity(lCount) = ControlContext.ReportPurity(oItem).Value
                barrExComp(lCount) = ControlContext.ReportExComp(oItem).Value
            Next

            oApp.MSG("    Start time = " & dCStartTime)
            oApp.MSG("    End time = " & dCEndTime)
            oApp.MSG("    Communication interval = " & dComInt)
            oApp.MSG("    Number points = " & lNumPoints)
            oApp.MSG("    Column block = " & sColumnIndex)
            oApp.MSG("    Input stream = " & oStrmIn.GetPath)
            oApp.MSG("    Output stream = " & oStrmOut.GetPath)
            System.Windows.Forms.Application.DoEvents() 'allow Windows to process events

            'loop around for in/out streams
            Z = 1
            ' Z=1 reads the inlet stream, Z=2 the outlet, and the third pass leaves the loop.
            Do
                If Z = 1 Then
                    oStream = oStrmIn
                ElseIf Z = 2 Then
                    oStream = oStrmOut
                Else
                    oStream = Nothing
                    oReportProperty = Nothing
                    Exit Do
                End If
                System.Windows.Forms.Application.DoEvents() 'allow Windows to process events
                C = 0
                For I = 1 To lNumPoints
                    ' Sample times are recomputed from the snapped start, so every column of a row
                    ' refers to the same instant.
                    darrData(I, C, Z) = dCStartTime + (I - 1) * dComInt
                Next

                'get total mass
                C = C + 1
                ' Units are set on the history object before sampling, so values arrive in the
                ' control's chosen units.
                oReportProperty = oStream.Total_Mass.History
                oReportProperty.Units = sMassUnits
                For I = 1 To lNumPoints
                    darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                    ' Values above 9.9E+27 mark a missing sample. The previous sample is held
                    ' instead, or 0 at the first point.
                    If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                        If I = 1 Then 'no previous available
                            darrData(I, C, Z) = 0
                        Else
                            darrData(I, C, Z) = darrData(I - 1, C, Z)
                        End If
                    End If
                Next

                'get total volume
                C = C + 1
                oReportProperty = oStream.Total_Material.History
                oReportProperty.Units = sVolUnits
                For I = 1 To lNumPoints
                    darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                    If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                        If I = 1 Then 'no previous available
                            darrData(I, C, Z) = 0
                        Else
                            darrData(I, C, Z) = darrData(I - 1, C, Z)
                        End If
                    End If
                Next

                'get total concentration (mass based)
                C = C + 1
                oReportProperty = oStream.Total_Concentration.History
                oReportProperty.Units = sConcUnits
                dTempVal1 = 0
                dTempVal2 = 0
                bNow = False
                bNext = False
                darrPeak(0, 1, 0) = 0
                For I = 1 To lNumPoints
                    darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                    If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                        If I = 1 Then 'no previous available
                            darrData(I, C, Z) = 0
                        Else
                            darrData(I, C, Z) = darrData(I - 1, C, Z)
                        End If
                    End If
                Next

                'get individual component mass flow
                lCount = 0
                For Each oItem In oFlow.ComponentList.Components
                    lCount = lCount + 1
                    ' Names are captured only on the inlet pass, since both streams share the same
                    ' component list.
                    If Z = 1 Then sarrCompNames(lCount) = oItem
                    C = C + 1
                    ' Excluded components are not read, so their columns keep the zeros set by
                    ' ReDim.
                    If Not barrExComp(lCount) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oItem. Click for more: 'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        oReportProperty = oStream.Total_Component(oItem).History
                        oReportProperty.Units = sMassUnits
                        For I = 1 To lNumPoints
                            darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                            If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                                If I = 1 Then 'no previous available
                                    darrData(I, C, Z) = 0
                                Else
                                    darrData(I, C, Z) = darrData(I - 1, C, Z)
                                End If
                            End If
                        Next
                    End If
                Next

                'get individual component conc
                lCount = 0
                For Each oItem In oFlow.ComponentList.Components
                    lCount = lCount + 1
                    C = C + 1
                    If Not barrExComp(lCount) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oItem. Click for more: 'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        oReportProperty = oStream.C(oItem).History
                        oReportProperty.Units = sConcUnits
                        dTempVal1 = 0
                        For I = 1 To lNumPoints
                            darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                            If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                                If I = 1 Then 'no previous available
                                    darrData(I, C, Z) = 0
                                Else
                                    darrData(I, C, Z) = darrData(I - 1, C, Z)
                                End If
                            End If
                            ' dTempVal1 tracks this component's maximum concentration so the tail
                            ' can be blanked below.
                            If darrData(I, C, Z) > dTempVal1 Then dTempVal1 = darrData(I, C, Z)
                        Next
                        'blank mass info from tailings in chromatograms
                        For I = 1 To lNumPoints
                            ' Values below a fraction dZeroConc of the maximum are zeroed. With a
                            ' maximum of 40 and dZeroConc of 0.01, anything under 0.4 becomes 0.
                            If darrData(I, C, Z) < dTempVal1 * dZeroConc Then darrData(I, C, Z) = 0
                        Next
                        'reset peak info
                        dTempVal1 = 0 'true dip
                        dTempVal2 = 0 'next inflection point
                        bNow = False 'set to true when we are moving up in conc.
                        bNext = False 'set to true when moving down in conc
                        ' C-(4+N-1) maps a concentration column back to its 1-based component
                        ' index. With N=3, the second component's column 8 gives 8-6 = 2.
                        darrPeak(C - (4 + lNumComps - 1), 1, 0) = 0
                        For I = 1 To lNumPoints
                            If Z = 2 Then 'only do outgoing stream
                                ' A two-state scan runs only on the outlet. bNow means
                                ' concentration is rising, bNext means it is falling, dTempVal1
                                ' holds the current extreme and dTempVal2 its time. Trace with
                                ' interval 1 and start 0 over values 0,2,5,3,1,4: it starts rising
                                ' at 2 and moves the maximum to 5 at time 2. At 3 a peak closes,
                                ' then it falls to 1 and starts a new rise at 4.
                                If darrData(I, C, Z) > dTempVal1 And Not bNow And Not bNext Then '1st inflection
                                    bNow = True
                                    dTempVal2 = dCStartTime + (I - 1) * dComInt
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf darrData(I, C, Z) > dTempVal1 And bNow And Not bNext Then 'new inflection
                                    dTempVal2 = dCStartTime + (I - 1) * dComInt
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf bNow And darrData(I, C, Z) < dTempVal1 And darrData(I, C, Z) > dZeroConc And Not bNext Then 'end of a peak - save bounds
                                    darrPeak(C - (4 + lNumComps - 1), 1, 0) = darrPeak(C - (4 + lNumComps - 1), 1, 0) + 1
                                    'check array size
                                    If UBound(darrPeak, 3) < darrPeak(C - (4 + lNumComps - 1), 1, 0) Then
                                        ' Only the last dimension can change under Preserve, so
                                        ' the peak slots grow while the component and bound
                                        ' dimensions stay fixed.
                                        ReDim Preserve darrPeak(lNumComps, 2, darrPeak(C - (4 + lNumComps - 1), 1, 0))
                                    End If
                                    ' Bounds are widened around the maximum's time. In the trace
                                    ' above, a maximum at time 2 gives a window from 1 to 4.
                                    darrPeak(C - (4 + lNumComps - 1), 1, darrPeak(C - (4 + lNumComps - 1), 1, 0)) = _
                                     dTempVal2 - dComInt
                                    darrPeak(C - (4 + lNumComps - 1), 2, darrPeak(C - (4 + lNumComps - 1), 1, 0)) = _
                                     dTempVal2 + 2 * dComInt
                                    bNow = False
                                    bNext = True
                                    dTempVal2 = dCStartTime + (I - 1) * dComInt
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf darrData(I, C, Z) < dTempVal1 And bNext And Not bNow Then 'change next inflection point
                                    dTempVal2 = dCStartTime + (I - 1) * dComInt
                                    dTempVal1 = darrData(I, C, Z)
                                ElseIf darrData(I, C, Z) > dTempVal1 And bNext And Not bNow Then 'begin new set
                                    bNext = False
                                    bNow = True
                                    dTempVal2 = dCStartTime + (I - 1) * dComInt
                                    dTempVal1 = darrData(I, C, Z)
                                End If
                            End If
                        Next 'I
                    End If
                Next

                'get individual component purity
                lCount = 0
                For Each oItem In oFlow.ComponentList.Components
                    lCount = lCount + 1
                    C = C + 1
                    If Not barrExComp(lCount) Then
                        For I = 1 To lNumPoints
                            Dim oComp As Object
                            Dim lTempCount As Integer
                            Dim dTempTotal As Double
                            lTempCount = 0
                            dTempTotal = 0
                            For Each oComp In oFlow.ComponentList.Components
                                ' The denominator sums the concentration columns of non-excluded
                                ' components at this point. lTempCount starts at 0, so the flag
                                ' index is offset by one.
                                If Not (barrExComp(lTempCount + 1)) Then _
                                 dTempTotal = dTempTotal + darrData(I, 4 + lNumComps + lTempCount, Z)
                                lTempCount = lTempCount + 1
                            Next
                            If dTempTotal > 0 Then
                                ' C-N is the same component's concentration column. Two included
                                ' components at 2 and 6 give purities 0.25 and 0.75, and a zero
                                ' total gives 0 rather than dividing by zero.
                                darrData(I, C, Z) = darrData(I, C - lNumComps, Z) / dTempTotal
                            Else
                                darrData(I, C, Z) = 0
                            End If
                        Next
                    Else
                        For I = 1 To lNumPoints
                            darrData(I, C, Z) = 0
                        Next
                    End If
                Next

                'get flow rate
                C = C + 1
                ' Flow lands in the last column, 4+3N.
                oReportProperty = oStream.F.History
                oReportProperty.Units = sFlowUnits
                For I = 1 To lNumPoints
                    darrData(I, C, Z) = oReportProperty.AtTime((dCStartTime + (I - 1) * dComInt))
                    If darrData(I, C, Z) > 9.9E+27 Then 'SuperPro Designer returned NA value
                        If I = 1 Then 'no previous available
                            darrData(I, C, Z) = 0
                        Else
                            darrData(I, C, Z) = darrData(I - 1, C, Z)
                        End If
                    End If
                Next
                Z = Z + 1
            Loop 'Z

            'find maximum number of peaks for any component
            lMaxNumPeak = 0
            ' Only outlet data (stream 2) is used here. lMaxNumPeak ends as the largest peak count
            ' among non-excluded components.
            For C = 1 To lNumComps
                If C <> 0 And Not barrExComp(C) Then
                    If darrPeak(C, 1, 0) > lMaxNumPeak Then lMaxNumPeak = darrPeak(C, 1, 0)
                    'populate temporary arrays with Time/Conc data
                    If C = 0 Then
                        For I = 1 To lNumPoints
                            darrTempData(I, 1) = darrData(I, 0, 2)
                            darrTempData(I, 2) = darrData(I, 3, 2)
                        Next
                    Else
                        For I = 1 To lNumPoints
                            darrTempData(I, 1) = darrData(I, 0, 2)
                            darrTempData(I, 2) = darrData(I, 4 + lNumComps + (C - 1), 2)
                        Next
                    End If
                    'take care of true peaks with mimium and maximum data values
                    If darrPeak(C, 1, 0) > lMaxNumPeak Then lMaxNumPeak = darrPeak(C, 1, 0)
                    ' Each rough window is passed to GoldenSection with half its width, the outlet
                    ' time/concentration pairs, and the tolerance and iteration limits. Refined
                    ' bounds replace the rough ones on success; otherwise both bounds of that peak
                    ' are zeroed.
                    For I = 1 To darrPeak(C, 1, 0)
                        If GoldenSection(darrPeak(C, 1, I), (darrPeak(C, 2, I) - darrPeak(C, 1, I)) / 2, _
                         darrPeak(C, 2, I), darrTempData, dSolTol, lMaxIter, True, False, darrTempPeak) Then
                            darrPeak(C, 1, I) = darrTempPeak(1)
                            darrPeak(C, 2, I) = darrTempPeak(2)
                        Else
                            darrPeak(C, 1, I) = 0
                            darrPeak(C, 2, I) = 0
                        End If
                    Next
                End If
            Next
            oApp.MSG("  Data capture completed")
            ' The return value is then BuildArea() And BuildPurity(). Because And does not
            ' short-circuit, both run even when the first fails.
            System.Windows.Forms.Application.DoEvents()

            'calculate peak areas (only Z=2)
            GetData = BuildArea() And BuildPurity()

            Exit Function

        Catch ex As Exception
            ' Any exception is reported by DisplayError. The function then returns False, since
            ' GetData was set False early and is not reassigned unless the final line completes.
            DisplayError("GetData")
        End Try
    End Function
	
	
End Class
