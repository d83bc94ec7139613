Option Strict Off
Option Explicit On
''' <summary>
''' The function that NelderMead minimises for integral purity cut times. All arrays are used from
''' index 1, and index 0 is ignored.
''' </summary>
Class AreaFunction
    ' ********************************************************************
    '       SUBROUTINE Evaluate( X, F)
    ' PURPOSE:
    '   VALUE TO MINIMISE FOR THE CUT FROM X(1) TO X(2)
    ' A CUT IS FEASIBLE WHEN TimeBounds(1) <= X(1) <= X(2) <= TimeBounds(2)
    ' AND ITS INTEGRAL PURITY (AMOUNT OF CurrentComp OVER THE AMOUNT OF ALL
    ' INCLUDED COMPONENTS BETWEEN THE CUTS) REACHES UserPure(CurrentComp);
    ' AN EMPTY CUT COUNTS AS FEASIBLE.
    '   F = ( -WIDTH + PENALTY * MISS ) / WIDTH OF TimeBounds
    ' MISS IS THE TIME BY WHICH THE CUT LIES OUTSIDE THE BOUNDS OR REVERSED,
    ' PLUS THE LEAST SHORTENING (AT THE START, THE END OR BOTH ALIKE) THAT
    ' BRINGS IT TO THE PURITY. A FEASIBLE CUT GIVES MINUS ITS WIDTH, AND
    ' ANY OTHER CUT MORE THAN THE FEASIBLE CUT IT SHORTENS TO, SINCE
    ' PENALTY > 1: THE MINIMUM IS THE WIDEST FEASIBLE CUT. THE PENALTY
    ' GROWS ONLY WITH TIME, SO F HAS NO STEEP WALLS TO TRAP THE SIMPLEX.
    ' ********************************************************************
    Public NumComp As Integer ' number of components
    Public CurrentComp As Integer ' component whose purity is wanted
    Public RunData(,) As Double ' column 1 time, column i + 1 concentration of component i
    Public ExcludedComp() As Boolean ' True for components left out of the total
    Public UserPure() As Double ' required purity of each component as a fraction
    Public TimeBounds() As Double ' earliest start and latest end of the cut

    Private Const PENALTY As Double = 1.5

    Public Sub Evaluate(ByRef X() As Double, ByRef F As Double)
        Dim dSpan, dMiss As Double

        dSpan = TimeBounds(2) - TimeBounds(1)
        If dSpan <= 0 Then dSpan = 1
        dMiss = Math.Max(0, TimeBounds(1) - X(1)) + Math.Max(0, X(2) - TimeBounds(2)) + _
                Math.Max(0, X(1) - X(2)) + Shortening(X(1), X(2))
        F = (-(X(2) - X(1)) + PENALTY * dMiss) / dSpan
    End Sub

    ''' <summary>
    ''' The least shortening of T1..T2 that reaches the required purity: moving the start, the end,
    ''' or both by the same time, found by bisection; all of the width when none reaches it.
    ''' </summary>
    Private Function Shortening(ByVal T1 As Double, ByVal T2 As Double) As Double
        Dim dWidth, dShare, dLow, dHigh, dMid As Double
        Dim i As Integer

        If Purity(T1, T2) >= UserPure(CurrentComp) Then Return 0
        dWidth = Math.Max(0, T2 - T1)
        Shortening = dWidth
        For Each dShare In New Double() {0, 1, 0.5}
            ' dShare of the shortening is taken at the start, the rest at the end.
            If Purity(T1 + dShare * dWidth * 0.999999, T2 - (1 - dShare) * dWidth * 0.999999) >= UserPure(CurrentComp) Then
                dLow = 0
                dHigh = dWidth
                For i = 1 To 40
                    dMid = (dLow + dHigh) / 2
                    If Purity(T1 + dShare * dMid, T2 - (1 - dShare) * dMid) >= UserPure(CurrentComp) Then
                        dHigh = dMid
                    Else
                        dLow = dMid
                    End If
                Next i
                If dHigh < Shortening Then Shortening = dHigh
            End If
        Next
    End Function

    ''' <summary>
    ''' Amount of CurrentComp over the amount of all included components between T1 and T2; 0 for
    ''' an empty cut.
    ''' </summary>
    Private Function Purity(ByVal T1 As Double, ByVal T2 As Double) As Double
        Dim i As Integer
        Dim dAmount, dTotal As Double

        Purity = 0
        If T2 <= T1 Then Exit Function
        For i = 1 To NumComp
            If Not ExcludedComp(i) Then
                dAmount = Amount(i, T1, T2)
                dTotal = dTotal + dAmount
                If i = CurrentComp Then Purity = dAmount
            End If
        Next i
        If dTotal > 0 Then Purity = Purity / dTotal Else Purity = 0
    End Function

    ''' <summary>
    ''' Integral over T1..T2 of component i's concentration, with straight lines between the
    ''' data points.
    ''' </summary>
    Private Function Amount(ByRef i As Integer, ByRef T1 As Double, ByRef T2 As Double) As Double
        Dim k As Integer
        Dim A, B As Double

        Amount = 0
        For k = 1 To UBound(RunData, 1) - 1
            ' The part of the interval between points k and k + 1 that lies inside T1..T2.
            A = Math.Max(T1, RunData(k, 1))
            B = Math.Min(T2, RunData(k + 1, 1))
            If B > A Then Amount = Amount + (Interp(k, i, A) + Interp(k, i, B)) / 2 * (B - A)
        Next k
    End Function

    Private Function Interp(ByRef k As Integer, ByRef i As Integer, ByRef T As Double) As Double
        Interp = RunData(k, i + 1) + (RunData(k + 1, i + 1) - RunData(k, i + 1)) * _
                 (T - RunData(k, 1)) / (RunData(k + 1, 1) - RunData(k, 1))
    End Function
End Class
