Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Collections.Generic

Imports Microsoft.VisualBasic.Compatibility

Imports Infragistics.Win.UltraWinGrid

Imports ChromShared.SharedFunctions
Imports ChromShared.Enumerations

Imports ChromShared.DSTCommon

Imports System.Environment
Imports System.Math


''' <summary>
''' All arrays here are used from index 1, and index 0 is ignored.
''' </summary>
Friend Class CSpline

    Public Function CubicSpline(ByRef X() As Double, ByRef y() As Double, _
           ByRef Nknown As Integer, ByRef Xs() As Double, _
           ByRef Ys() As Double, ByRef Nget As Integer) As Boolean
        ' Calculats cubic spline values between two bounding grid knowns to
        ' predict nget values required between the two knowns
        '
        ' In-> X,y are x and y values of grid knowns
        '      Nknown: number of known grid points
        ' In-> Xs() Vector of spline X values not available
        ' In-> Nget : Number of spline values to calculate
        ' Out-> Y() Cubic values spline values
        '
        ' Vector "Y2" is an intermediate value stack not required
        ' beyond subroutine
        Dim Y2() As Double
        Dim i As Integer

        ' Y2 gets indices 1 to Nknown, one second derivative per known point.
        ReDim Y2(Nknown)
        CubicSpline = False

        ' Passing 1.0E+30 for both ends gives a natural spline, with zero second derivative at the
        ' first and last points.
        If Spline(X, y, Nknown, Y2, Yb1:=1.0E+30, Ybn:=1.0E+30) Then

            ' Xs and Ys are read and written from 1 to Nget.
            For i = 1 To Nget

                If Not SplInt(X, y, Y2, Nknown, Xs(i), Ys(i)) Then Exit Function

            Next i

            CubicSpline = True

        End If

    End Function

    Function Spline(ByRef X() As Double, ByRef y() As Double, _
                    ByRef n As Integer, ByRef Y2() As Double, _
                    Optional ByRef Yb1 As Double = 1.0E+30, _
                    Optional ByRef Ybn As Double = 1.0E+30) As Boolean
        ' Calculates second derivatives of a cubic spline to control
        ' the interpolation error.
        '
        ' INPUT vectors  X()-> Grid points at which function is known
        '                Y()->Function values at x
        '                n -> Number of grid points
        '                Y1-> Boundary values of the first derivative
        '                     default to 1 e + 30 (zero)
        ' OUTPUTS        Y2()->Second derivatives at each grid point
        ' VARIABLES      u()-> Temporary variable
        '
        On Error GoTo SplineErr

        Dim u() As Double
        Dim qn As Double, un As Double, p As Double, sig As Double
        Dim i As Integer

        ' Only u(1) to u(n-1) are used. With n = 1 the write to u(1) fails and Spline returns
        ' False.
        ReDim u(n - 1)

        Spline = True
        ' Put in lower boundary for first derivative
        If Yb1 > 0.99E+30 Then
            Y2(1) = 0.0#
            u(1) = 0.0#
        Else
            'Top boundary for first derivative
            Y2(1) = -0.5
            u(1) = (3.0 / (X(2) - X(1))) * ((y(2) - y(1)) / (X(2) - X(1)) - Yb1)
        End If

        ' Now do general case
        For i = 2 To n - 1
            ' Part in equation between i -1 & i TI of 1st derivative
            sig = (X(i) - X(i - 1)) / (X(i + 1) - X(i - 1))
            p = sig * Y2(i - 1) + 2.0#
            ' Now calculate values for point i
            Y2(i) = (sig - 1.0#) / p
            u(i) = 1.0#
            u(i) = (6.0# * ((y(i + 1) - y(i)) / (X(i + 1) - X(i)) - (y(i) - y(i - 1)) / (X(i) - X(i - 1))) / (X(i + 1) - X(i - 1)) - sig * u(i - 1)) / p
            ' Do next i
        Next i

        ' Now work out top 2nd derivative
        If Ybn > 0.99E+30 Then
            qn = 0.0#
            un = 0.0
        Else
            qn = 0.5
            un = (3.0 / (X(n) - X(n - 1))) * (Ybn - (y(n) - y(n - 1)) / (X(n) - X(n - 1)))
        End If
        ' The last point is solved first, and the loop below substitutes back down to point 1.
        Y2(n) = (un - qn * u(n - 1)) / (qn * Y2(n - 1) + 1.0#)

        For i = n - 1 To 1 Step -1
            Y2(i) = Y2(i) * Y2(i + 1) + u(i)
        Next i

        ' This leaves before the error label, so a normal run keeps Spline = True.
        Exit Function

SplineErr:
        Spline = False

    End Function


    Public Function SplInt(ByRef X0() As Double, ByRef Y0() As Double, _
                           ByRef Y2() As Double, ByRef n As Integer, _
                           ByRef X As Double, ByRef y As Double) As Boolean
        ' In-> X0() array of grid point columns
        ' In-> Y0() array of concentration at X0
        ' In-> Y2() array of derivatives at X0
        ' In-> n number of X0, Y0, Y2 points
        ' In-> X value of column to calculate Y
        ' Out-> Y interpolated Y values

        On Error GoTo SplInt_Err
        SplInt = True
        Dim klo As Integer, khi As Integer, a As Double, bex As Double

        ' Are we bounded by grid points
        klo = 1
        ' This bisection keeps X0(klo) <= X < X0(khi). An X outside the grid uses the end
        ' interval.
        khi = n

        'Binary search for bounding grid points
        While ((khi - klo) > 1)
            Dim k As Int32 = (khi + klo) \ 2
            If (X0(k) > X) Then
                khi = k
            Else
                klo = k
            End If
        End While

        ' Interpolate between grid points
        Dim h As Double = X0(khi) - X0(klo)
        'If No separation error
        If (h = 0.0#) Then
            SplInt = False
            Exit Function
        End If

        ' With X0(klo) = 2, X0(khi) = 4 and X = 3, h = 2, a = 0.5 and bex = 0.5.
        a = (X0(khi) - X) / h
        bex = (X - X0(klo)) / h

        ' When both Y2 values are zero, this is plain linear interpolation.
        y = a * Y0(klo) + bex * Y0(khi) + ((a ^ 3 - a) * Y2(klo) + (bex ^ 3 - bex) * Y2(khi)) * h ^ 2 / 6

        Exit Function

SplInt_Err:
        SplInt = False

    End Function
End Class
