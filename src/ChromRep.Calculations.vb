Option Strict Off
Option Explicit On

Imports System.Math
Imports ChromShared.General
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System
Imports System.Windows.Forms
Imports System.Drawing

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart
Partial Public Class ChromRep
    Inherits System.Windows.Forms.UserControl

#Region "Class variable declarations"

#End Region

#Region "Private helper functions"

#Region "Purity calculations"
    Private Function BuildPurity() As Boolean
        ' Inputs
        '   arrData(i,j,1)      is the independent variable values
        '   arrData(i,p+j,2)    is the dependent variable values, where j is a component (1 to NumComps)
        '                       and p = 4 is the number of preamble columns to the data array 
        '   NumPoints           is number of rows in the data array
        '   NumComps            is number of columns of component data in the data array
        '   barrExComp(j)       array used to exclude components from evaluation
        ' Outputs
        '   arrPurity(j,1,k)    is the lower bound in the independent variable of the kth region
        '                       of peak j with purity greater than user-input purity value
        '   arrPurity(j,2,k)    is the upper bound in the independent variable of the kth region
        '                       of peak j with purity greater than user-input purity value
        '   arrPurity(j,3,k)    is the value of the prediction error variance of the kth region
        '                       of peak j with purity greater than user-input purity value
        ' Notes
        '   arrPurity(j,1,0)    is the maximum number of regions in peak j as varibales calculated 
        '   arrPurity(j,2,0)    is the purity weighted variance in the prediction error of peak j
        '   arrPurity(j,3,0)    is the maximum independent variable difference between the lower and
        '                       upper bounds for peak j
        Dim i, j, k, p As Integer
        Dim bIsStart, bIsEnd As Boolean
        Dim dStart, dEnd As Double
        Dim dPredVar As Double
        Dim arrDataTemp(,) As Double
        Dim arrDataTemp1(,) As Double
        Dim arrTemp(,) As Double
        Dim arrTempX(,) As Double
        Dim arrSecantParam() As Double
        Dim arrTimeBounds() As Double
        Dim dIncrement, dTemp As Double
        Dim dTemp1() As Double

        Dim oArea As New AreaFunction
        Dim oNelderMead As New NelderMead

        oApp.MSG("  Purity calculations...")
        Application.DoEvents()
        BuildPurity = False
        Try
            ReDim darrPurity(lNumComps, 4 - 1, 1 - 1)
            lMaxNumPurity = 0
            For k = 1 To lNumComps
                If barrExComp(k) = False Then
                    If bIntegralPurity = False Then
                        ' Allocate copy of x-values and dependent variable values (rows are data points) of peak j
                        ReDim arrTemp(lNumPoints, 2)
                        ' Allocate copy of y-values and dependent variable values (rows are data points) of sum over all peaks excluding peak j
                        ReDim arrTempX(lNumPoints, 2)
                        ' Allocate interval id and predition error coordinates of the purity threshold in the kth peak
                        ReDim arrDataTemp(2 - 1, 3 - 1)
                        ReDim arrDataTemp1(2 - 1, 3 - 1)
                        ReDim arrSecantParam(3 - 1)
                        For i = 1 To lNumPoints
                            arrTemp(i, 1) = darrData(i, 0, 2)
                            arrTemp(i, 2) = darrData(i, 4 + (k - 1), 2)
                            arrTempX(i, 1) = darrData(i, 0, 2)
                            arrTempX(i, 2) = darrData(i, 4 + 2 * lNumComps + (k - 1), 2)
                        Next i
                        bIsStart = False
                        bIsEnd = False
                        ' 2011_0719
                        darrPurity(k, 1, 0) = 0
                        For j = 1 To lNumPoints - 1

                            If bIsStart = False And bIsEnd = False And darrData(j, 4 + 2 * lNumComps + (k - 1), 2) <= darrCompPurity(k) / 100 And darrData(j + 1, 4 + 2 * lNumComps + (k - 1), 2) >= darrCompPurity(k) / 100 Then
                                bIsStart = True
                                darrPurity(k, 1, 0) = darrPurity(k, 1, 0) + 1

                                    If UBound(darrPurity, 3) < darrPurity(k, 1, 0) Then
                                        ReDim Preserve darrPurity(lNumComps, 4 - 1, darrPurity(k, 1, 0))
                                    End If

                                arrSecantParam(2) = darrCompPurity(k) / 100
                                If Secant(darrData(j, 0, 2), darrData(j + 1, 0, 2), arrTempX, dSolTol, lMaxIter, arrSecantParam) Then
                                    dStart = arrSecantParam(1)
                                Else
                                    dStart = (darrData(j, 0, 2) + darrData(j + 1, 0, 2)) / 2
                                End If
                                darrPurity(k, 1, darrPurity(k, 1, 0)) = dStart
                            ElseIf bIsStart = False And bIsEnd = False And darrData(j, 4 + 2 * lNumComps + (k - 1), 2) >= darrCompPurity(k) / 100 And darrData(j + 1, 4 + 2 * lNumComps + (k - 1), 2) >= darrCompPurity(k) / 100 Then
                                bIsStart = True
                                darrPurity(k, 1, 0) = darrPurity(k, 1, 0) + 1

                                If UBound(darrPurity, 3) < darrPurity(k, 1, 0) Then
                                    ReDim Preserve darrPurity(lNumComps, 4 - 1, darrPurity(k, 1, 0))
                                End If
                                arrSecantParam(2) = darrCompPurity(k) / 100
                                If j > 1 Then
                                    If Secant(darrData(j - 1, 0, 2), darrData(j, 0, 2), arrTempX, dSolTol, lMaxIter, arrSecantParam) Then
                                        dStart = arrSecantParam(1)
                                    Else
                                        dStart = (darrData(j - 1, 0, 2) + darrData(j, 0, 2)) / 2
                                    End If
                                Else
                                    dStart = darrData(j, 0, 2)
                                End If
                                darrPurity(k, 1, darrPurity(k, 1, 0)) = dStart
                            ElseIf bIsStart = True And bIsEnd = False And darrData(j, 4 + 2 * lNumComps + (k - 1), 2) >= darrCompPurity(k) / 100 And darrData(j + 1, 4 + 2 * lNumComps + (k - 1), 2) <= darrCompPurity(k) / 100 Then
                                bIsEnd = True
                                arrSecantParam(2) = darrCompPurity(k) / 100
                                If Secant(darrData(j, 0, 2), darrData(j + 1, 0, 2), arrTempX, dSolTol, lMaxIter, arrSecantParam) Then
                                    dEnd = arrSecantParam(1)
                                Else
                                    dEnd = (darrData(j, 0, 2) + darrData(j + 1, 0, 2)) / 2
                                End If
                                darrPurity(k, 2, darrPurity(k, 1, 0)) = dEnd
                            ElseIf bIsStart = True And bIsEnd = False And darrData(j, 4 + 2 * lNumComps + (k - 1), 2) <= darrCompPurity(k) / 100 And darrData(j + 1, 4 + 2 * lNumComps + (k - 1), 2) <= darrCompPurity(k) / 100 Then
                                bIsEnd = True
                                arrSecantParam(2) = darrCompPurity(k) / 100
                                If j > 1 Then
                                    If Secant(darrData(j - 1, 0, 2), darrData(j, 0, 2), arrTempX, dSolTol, lMaxIter, arrSecantParam) Then
                                        dEnd = arrSecantParam(1)
                                    Else
                                        dEnd = (darrData(j - 1, 0, 2) + darrData(j, 0, 2)) / 2
                                    End If
                                Else
                                    dEnd = darrData(j, 0, 2)
                                End If
                                darrPurity(k, 2, darrPurity(k, 1, 0)) = dEnd
                            End If
                            If j = lNumPoints - 1 And bIsStart = True And bIsEnd = False Then
                                bIsEnd = True
                                dEnd = darrData(lNumPoints, 0, 2)
                                darrPurity(k, 2, darrPurity(k, 1, 0)) = dEnd
                            End If
                            If bIsStart = True And bIsEnd = True Then
                                bIsStart = False
                                bIsEnd = False
                                arrDataTemp1(1, 1) = dStart
                                arrDataTemp(1, 1) = dEnd
                                If CubicSpline(arrTemp, arrDataTemp1) And CubicSpline(arrTemp, arrDataTemp) Then
                                    dPredVar = arrDataTemp(1, 2) - arrDataTemp1(1, 2)
                                    If dPredVar > 0 Then
                                        darrPurity(k, 3, darrPurity(k, 1, 0)) = dPredVar
                                    Else
                                        darrPurity(k, 3, darrPurity(k, 1, 0)) = 0
                                    End If
                                Else
                                    darrPurity(k, 1, darrPurity(k, 1, 0)) = 0
                                    darrPurity(k, 2, darrPurity(k, 1, 0)) = 0
                                    darrPurity(k, 3, darrPurity(k, 1, 0)) = 0
                                End If
                            End If
                            If lMaxNumPurity < darrPurity(k, 1, 0) Then
                                lMaxNumPurity = darrPurity(k, 1, 0)
                            End If
                        Next j
                    Else
                        ReDim arrTemp(lNumPoints, lNumComps + 1)
                        ReDim arrTimeBounds(2)
                        ReDim arrTempX(lNumPoints, 2)
                        ReDim arrSecantParam(3 - 1)
                        ReDim dTemp1(lNumComps)

                        ReDim arrDataTemp1(1, 2)
                        ReDim arrDataTemp(1, 2)

                        ' 2011_0706
                        For i = 1 To lNumComps + 1
                            If i = 1 Or barrExComp(i - 1) = False Then
                                For j = 1 To lNumPoints
                                    If i = 1 Then
                                        arrTemp(j, i) = darrData(j, 0, 2)
                                    Else
                                        arrTemp(j, i) = darrData(j, 4 + lNumComps + (i - 2), 2)
                                    End If

                                Next j
                            End If
                        Next i


                        dIncrement = arrTemp(2, 1) - arrTemp(1, 1)

                        oArea.NumComp = lNumComps
                        oArea.CurrentComp = k
                        oArea.RunData = CopyArray(arrTemp)
                        oArea.ExcludedComp = CopyArray(barrExComp)
                        For i = 1 To lNumComps
                            dTemp1(i) = darrCompPurity(i) / 100
                        Next i
                        oArea.UserPure = CopyArray(dTemp1)

                        oNelderMead.UserFunc = oArea
                        oNelderMead.H = dPerturb
                        oNelderMead.iters = lMaxIter
                        oNelderMead.errTol = dSolTol

                        For j = 1 To lNumPoints
                            arrTempX(j, 1) = darrData(j, 0, 2)
                        Next j

                        For j = 1 To darrArea(k, 1, 0)
                            arrTimeBounds(1) = darrArea(k, 1, j) + dIncrement / 2
                            arrTimeBounds(2) = darrArea(k, 2, j) - dIncrement / 2
                            oArea.TimeBounds = CopyArray(arrTimeBounds)
                            arrSecantParam(1) = darrArea(k, 1, j)
                            arrSecantParam(2) = darrArea(k, 2, j)
                            arrDataTemp1(1, 1) = arrSecantParam(1)
                            arrDataTemp(1, 1) = arrSecantParam(2)

                            dTemp = 0
                            For i = 1 To lNumComps
                                If barrExComp(i) = False Then
                                    For p = 1 To lNumPoints
                                        arrTempX(p, 2) = darrData(p, 4 + (i - 1), 2)
                                    Next p
                                    CubicSpline(arrTempX, arrDataTemp1)
                                    CubicSpline(arrTempX, arrDataTemp)
                                    dTemp = dTemp + (arrDataTemp(1, 2) - arrDataTemp1(1, 2))
                                    If i = k Then
                                        dPredVar = arrDataTemp(1, 2) - arrDataTemp1(1, 2)
                                    End If
                                End If
                            Next i

                            For p = 1 To lNumPoints
                                arrTempX(p, 2) = darrData(p, 4 + (k - 1), 2)
                            Next p

                            If dPredVar / dTemp >= darrCompPurity(k) / 100 Then
                                darrPurity(k, 1, 0) = darrPurity(k, 1, 0) + 1
                                    If UBound(darrPurity, 3) < darrPurity(k, 1, 0) Then
                                        ReDim Preserve darrPurity(lNumComps, 4 - 1, darrPurity(k, 1, 0))
                                    End If
                                darrPurity(k, 1, darrPurity(k, 1, 0)) = arrSecantParam(1)
                                darrPurity(k, 2, darrPurity(k, 1, 0)) = arrSecantParam(2)
                                If dPredVar > 0 Then
                                    darrPurity(k, 3, darrPurity(k, 1, 0)) = dPredVar
                                Else
                                    ' 2006_1204
                                    darrPurity(k, 3, darrPurity(k, 1, 0)) = 0
                                End If
                                oApp.MSG("  !!Sufficiently resolved comp " & k & " peak " & j & ", above purity!")
                            Else
                                ' 2011_0719
                                Select Case oNelderMead.Evaluate(arrSecantParam, 2)
                                    Case True
                                        ' 2006_1215
                                        If arrSecantParam(1) < arrSecantParam(2) Then
                                            darrPurity(k, 1, 0) = darrPurity(k, 1, 0) + 1
                                                If UBound(darrPurity, 3) < darrPurity(k, 1, 0) Then
                                                    ReDim Preserve darrPurity(lNumComps, 4 - 1, darrPurity(k, 1, 0))
                                                End If
                                            darrPurity(k, 1, darrPurity(k, 1, 0)) = arrSecantParam(1)
                                            darrPurity(k, 2, darrPurity(k, 1, 0)) = arrSecantParam(2)
                                            arrDataTemp1(1, 1) = arrSecantParam(1)
                                            arrDataTemp(1, 1) = arrSecantParam(2)
                                            If CubicSpline(arrTempX, arrDataTemp1) And CubicSpline(arrTempX, arrDataTemp) Then
                                                dPredVar = arrDataTemp(1, 2) - arrDataTemp1(1, 2)
                                                If dPredVar > 0 Then
                                                    darrPurity(k, 3, darrPurity(k, 1, 0)) = dPredVar
                                                Else
                                                    darrPurity(k, 3, darrPurity(k, 1, 0)) = 0
                                                End If
                                            Else
                                                darrPurity(k, 1, darrPurity(k, 1, 0)) = 0
                                                darrPurity(k, 2, darrPurity(k, 1, 0)) = 0
                                                darrPurity(k, 3, darrPurity(k, 1, 0)) = 0
                                            End If
                                        Else
                                            oApp.MSG("  !!No available cuts for comp " & k & " peak " & j & "!")
                                        End If
                                        Application.DoEvents()
                                    Case False
                                        oApp.MSG("  !!Failed to find integral purity for comp " & k & " peak " & j & "! Increase interations or reduce purity")
                                End Select

                            End If

                        Next j
                        If lMaxNumPurity < darrPurity(k, 1, 0) Then
                            lMaxNumPurity = darrPurity(k, 1, 0)
                        End If
                    End If
                    If darrPurity(k, 1, 0) > 0 Then
                        ' Sum the prediction error variance over all regions of the peak
                        darrPurity(k, 2, 0) = 0
                        For j = 1 To darrPurity(k, 1, 0)
                            darrPurity(k, 2, 0) = darrPurity(k, 2, 0) + darrPurity(k, 3, j)
                        Next j
                        ' Assign the independent variable difference between the last and first data points
                        ' of the peak to position (k,3,0)
                        If darrData(lNumPoints, 4 + k - 1, 1) - darrData(1, 4 + k - 1, 1) > 0 Then
                            darrPurity(k, 3, 0) = darrData(lNumPoints, 4 + k - 1, 1) - darrData(1, 4 + k - 1, 1)
                        Else
                            darrPurity(k, 3, 0) = 0
                        End If
                    Else
                        darrPurity(k, 2, 0) = 0
                        darrPurity(k, 3, 0) = 0
                    End If
                End If
            Next k

            oArea = Nothing
            oNelderMead = Nothing
            oApp.MSG("  Purity calculations completed")
            Application.DoEvents()
            BuildPurity = True
        Catch ex As Exception
            Call DisplayError("BuildPurity")
        End Try
    End Function
#End Region

#Region "Area and moment analysis calculation"
    Private Function BuildArea() As Boolean
        ' Inputs
        '   arrData(i,j,1)          is the independent variable values
        '   arrData(i,p+j,2)        is the dependent variable values, where j is a component (1 to NumComps)
        '                           and p = 4 is the number of preamble columns to the data array 
        '   NumPoints               is number of rows in the data array
        '   NumComps                is number of columns of component data in the data array
        '   dCStartTime             is the time offset value of the gas chromatograph
        '   dZeroConc               is the concentration value below which integration is suppressed
        '   lNumIntStrips           is the number of Simpson's rule intervals used to perform the integration
        ' Outputs
        '   arrArea(j,1,k)          is the start time of the kth above-zero area in peak j 
        '   arrArea(j,2,k)          is the end time of the kth above-zero area in peak j
        '   arrMomAnal(j,1,k)       is the zeroth moment of the kth above-zero area in the jth peak
        '   arrMomAnal(j,2,k)       is the first moment of the kth above-zero area in the jth peak
        '   arrMomAnal(j,3,k)       is the mean residance time of the kth above-zero area in the jth peak
        '   arrMomAnal(j,4,k)       is the second moment of the kth above-zero area in the jth peak
        '   arrMomAnal(j,5,k)       is the variance of the kth above-zero area in the jth peak
        '   arrMomAnal(j,6,k)       is the reduced variance of the kth above-zero area in the jth peak
        ' Notes
        '   arrArea(j,1,0)          is the maximum number of regions in peak j as varibales calculated 
        '   arrMomAnal(j,1,0)       is the maximum number of regions calculated in the area analysis
        Dim j, k, l, p As Integer
        Dim bIsStart, bIsEnd, bFlag As Boolean
        Dim dAreaMidTime As Double
        Dim dLowerBound, dUpperBound, dStart, dEnd As Double
        Dim arrDataTemp(,) As Double
        Dim arrSecantParam() As Double
        Dim arrTemp(,) As Double
        Dim arrTemp1(,) As Double

        ReDim arrDataTemp(lNumPoints, 2)
        ReDim arrSecantParam(2)
        ReDim arrTemp(lNumPoints, 2)
        ReDim arrTemp1(lNumPoints, 2)
        Try
            oApp.MSG("  Area and moment analysis calculations...")
            Application.DoEvents()
            BuildArea = False
            ReDim darrArea(lNumComps, 3 - 1, 1 - 1)
            ReDim darrMomAnal(lNumComps, 7 - 1, 1 - 1)
            lMaxNumArea = 0
            For k = 1 To lNumComps
                If barrExComp(k) = False Then
                    For j = 1 To lNumPoints
                        arrDataTemp(j, 1) = darrData(j, 0, 2)
                        arrDataTemp(j, 2) = darrData(j, 4 + lNumComps + (k - 1), 2)
                        arrTemp(j, 1) = arrDataTemp(j, 1) - dCStartTime
                        arrTemp(j, 2) = arrDataTemp(j, 2)
                    Next j

                    ' Start finding peak end times using the thresholds defined by the Instrumental User Information dialog.
                    ' 2011_0719
                    bIsStart = False
                    bIsEnd = False
                    darrArea(k, 1, 0) = 0
                    For j = 1 To lNumPoints - 1
                        If bIsStart = False And bIsEnd = False And darrData(j, 4 + lNumComps + (k - 1), 2) <= dZeroConc And darrData(j + 1, 4 + lNumComps + (k - 1), 2) >= dZeroConc Then
                            bIsStart = True
                            dLowerBound = darrData(j, 0, 2)
                            dUpperBound = darrData(j + 1, 0, 2)
                        ElseIf bIsStart = False And bIsEnd = False And j > 1 And darrData(j, 4 + lNumComps + (k - 1), 2) >= dZeroConc And darrData(j + 1, 4 + lNumComps + (k - 1), 2) >= dZeroConc Then
                            bIsStart = True
                            dLowerBound = darrData(j - 1, 0, 2)
                            dUpperBound = darrData(j, 0, 2)
                        ElseIf bIsStart = True And bIsEnd = False And darrData(j, 4 + lNumComps + (k - 1), 2) >= dZeroConc And darrData(j + 1, 4 + lNumComps + (k - 1), 2) <= dZeroConc Then
                            bIsEnd = True
                            dStart = darrData(j, 0, 2)
                            dEnd = darrData(j + 1, 0, 2)
                        ElseIf bIsStart = True And bIsEnd = False And darrData(j, 4 + lNumComps + (k - 1), 2) <= dZeroConc And darrData(j + 1, 4 + lNumComps + (k - 1), 2) <= dZeroConc Then
                            bIsEnd = True
                            dStart = darrData(j - 1, 0, 2)
                            dEnd = darrData(j, 0, 2)
                        ElseIf j = lNumPoints - 1 And bIsStart = True Then
                            bIsEnd = True
                            dStart = darrData(j, 0, 2)
                            dEnd = darrData(j, 0, 2)
                        End If
                        ' End finding peak end times

                        ' Start area analysis.
                        If bIsStart = True And bIsEnd = True Then
                            bIsStart = False
                            bIsEnd = False
                            bFlag = False
                            For p = 1 To darrPeak(k, 1, 0)
                                If dLowerBound < darrPeak(k, 1, p) And dEnd > darrPeak(k, 1, p) Then
                                    bFlag = True
                                    Exit For
                                End If
                            Next p
                            If bFlag = True Then
                                darrArea(k, 1, 0) = darrArea(k, 1, 0) + 1
                                If UBound(darrArea, 3) < darrArea(k, 1, 0) Then
                                    ReDim Preserve darrArea(lNumComps, 3 - 1, darrArea(k, 1, 0))
                                End If

                                arrSecantParam(2) = dZeroConc
                                If Secant(dLowerBound, dUpperBound, arrDataTemp, dSolTol, lMaxIter, arrSecantParam) Then
                                    dAreaMidTime = arrSecantParam(1)
                                Else
                                    dAreaMidTime = (dLowerBound + dUpperBound) / 2
                                End If
                                darrArea(k, 1, darrArea(k, 1, 0)) = dAreaMidTime

                                If dStart = dEnd Then
                                    darrArea(k, 2, darrArea(k, 1, 0)) = dStart
                                Else
                                    arrSecantParam(2) = dZeroConc
                                    If Secant(dStart, dEnd, arrDataTemp, dSolTol, lMaxIter, arrSecantParam) Then
                                        dAreaMidTime = arrSecantParam(1)
                                    Else
                                        dAreaMidTime = (dStart + dEnd) / 2
                                    End If
                                    darrArea(k, 2, darrArea(k, 1, 0)) = dAreaMidTime
                                End If

                            End If
                        End If
                        If lMaxNumArea < darrArea(k, 1, 0) Then
                            lMaxNumArea = darrArea(k, 1, 0)
                        End If
                    Next j

                    If lMaxNumArea > UBound(darrMomAnal, 3) Then
                        ReDim Preserve darrMomAnal(lNumComps, 7 - 1, lMaxNumArea)
                    End If
                    darrMomAnal(k, 1, 0) = lMaxNumArea
                    ' Calculate various physical quantities for each of the peaks and, within each peak, each of the jth 
                    ' above zero labeled area found above.
                    For j = 1 To darrArea(k, 1, 0)
                        ' Populate the abscissa with data from each peak within the jth approximate boundaries.
                        For l = 1 To lNumPoints
                            arrTemp1(l, 1) = arrTemp(l, 1)
                            arrTemp1(l, 2) = arrTemp(l, 2) * arrTemp(l, 1)
                        Next l

                        ' Perform statisitical analysis on the ordinate.
                        dLowerBound = darrArea(k, 1, j) - dCStartTime
                        dUpperBound = darrArea(k, 2, j) - dCStartTime
                        ' Calculate the zeroth moment.
                        If Simpson(arrTemp, dLowerBound, dUpperBound, lNumIntStrips, darrMomAnal(k, 1, j)) Then
                            ' Calculate the first moment.
                            dLowerBound = darrArea(k, 1, j) - dCStartTime
                            dUpperBound = darrArea(k, 2, j) - dCStartTime
                            If Simpson(arrTemp1, dLowerBound, dUpperBound, lNumIntStrips, darrMomAnal(k, 2, j)) Then
                                ' Calculate the mean residence time and the second moment.
                                If darrMomAnal(k, 1, j) Then
                                    darrMomAnal(k, 3, j) = darrMomAnal(k, 2, j) / darrMomAnal(k, 1, j)
                                    For l = 1 To lNumPoints
                                        arrTemp1(l, 1) = arrTemp(l, 1)
                                        arrTemp1(l, 2) = arrTemp(l, 2) * (arrTemp(l, 1) - darrMomAnal(k, 3, j)) ^ 2
                                    Next
                                    dLowerBound = darrArea(k, 1, j) - dCStartTime
                                    dUpperBound = darrArea(k, 2, j) - dCStartTime
                                    ' Calculate the second moment.
                                    If Simpson(arrTemp1, dLowerBound, dUpperBound, lNumIntStrips, darrMomAnal(k, 4, j)) Then
                                        ' Calculate the variance and the reduce variance.
                                        darrMomAnal(k, 5, j) = darrMomAnal(k, 4, j) / darrMomAnal(k, 1, j)
                                        darrMomAnal(k, 6, j) = darrMomAnal(k, 3, j) ^ 2 / darrMomAnal(k, 5, j)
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
                            End If
                        Else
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
            Call DisplayError("BuildArea")
        End Try
    End Function
#End Region

#Region "Table generation"
    Private Function BuildReport() As Boolean
        On Error GoTo ErrorHandler
        Dim arrDataTemp(,) As Double
        Dim arrLimit(,) As Double
        Dim arrSpline(,) As Double


        ReDim arrDataTemp(lNumPoints, 2)
        ReDim arrLimit(1, 2)
        ReDim arrSpline(1, 2)

        oApp.MSG("  Table generation...")
        Application.DoEvents()
        BuildReport = False

        If oStrmIn Is Nothing Or oStrmOut Is Nothing Or dComInt = Nothing Or bIsPlotted = False Then
            Exit Function
        End If

        grdMain.Visible = False
        bInitialised = True
        Dim nColumnsCount As Integer
        Dim nRowCount As Integer
        nRowCount = (3 + (lMaxNumPurity * 4) + 2 + (lMaxNumPeak * 2) + (lMaxNumArea * 2) + (lMaxNumArea * 3) + 3 + 4)
        nColumnsCount = (1 + lNumComps)
        grdMain.DataSource = GetUnderlyingDatatable(nRowCount, nColumnsCount)
        PresetGrid(1, 1)
        PopulateFirstColumn()
        PopulateOtherColumn()
        grdMain.Visible = True
        bInitialised = False
        ResizeGrid()
        oApp.MSG("  Table generation completed")
        Application.DoEvents()
        BuildReport = True
        Exit Function
ErrorHandler:
        Call DisplayError("BuildReport")
        grdMain.Visible = True
        bInitialised = False
    End Function
#End Region
#End Region

End Class
