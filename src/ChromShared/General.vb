Option Strict Off
Option Explicit On

Namespace Global.ChromShared

    ''' <summary>
    ''' Shared numerics, entry checks and window helpers of both report controls. Data arrays are
    ''' 1-based as in CSpline: rows 1 to n, x (time) in column 1 and y in column 2; row and column
    ''' 0 are never used. "The interpolated data" is the natural cubic spline through those rows.
    ''' </summary>
    Public Module General

        Private oSpline As New Global.ChromRep.CSpline

        ''' <summary>
        ''' For each row i of points, puts the spline value at points(i, 1) into points(i, 2).
        ''' </summary>
        Public Function CubicSpline(ByRef data(,) As Double, ByRef points(,) As Double) As Boolean
            Dim X() As Double, Y() As Double, Xs() As Double, Ys() As Double
            Dim n As Integer, m As Integer, i As Integer

            n = UBound(data, 1)
            m = UBound(points, 1)
            ReDim X(n), Y(n), Xs(m), Ys(m)
            For i = 1 To n
                X(i) = data(i, 1)
                Y(i) = data(i, 2)
            Next i
            For i = 1 To m
                Xs(i) = points(i, 1)
            Next i

            CubicSpline = oSpline.CubicSpline(X, Y, n, Xs, Ys, m)
            If CubicSpline Then
                For i = 1 To m
                    points(i, 2) = Ys(i)
                Next i
            End If
        End Function

        ''' <summary>
        ''' Secant method: the time where the interpolated data equals param(2), started from
        ''' dX1 and dX2, goes into param(1). False when the steps do not settle within dTol
        ''' (relative) in lMaxIter steps, or the time found lies outside the data.
        ''' </summary>
        Public Function Secant(ByVal dX1 As Double, ByVal dX2 As Double, ByRef data(,) As Double, _
                               ByVal dTol As Double, ByVal lMaxIter As Integer, ByRef param() As Double) As Boolean
            Dim X() As Double = Nothing, Y() As Double = Nothing, Y2() As Double = Nothing
            Dim n As Integer, i As Integer
            Dim dF1 As Double, dF2 As Double, dX3 As Double

            Secant = False
            n = LoadData(data, X, Y, Y2, True)
            If n = 0 Then Exit Function

            dF1 = ValueAt(X, Y, Y2, n, dX1) - param(2)
            dF2 = ValueAt(X, Y, Y2, n, dX2) - param(2)
            For i = 1 To lMaxIter
                If dF2 = 0 Then Exit For
                ' A flat chord has no crossing to point at.
                If dF2 = dF1 Then Exit Function
                dX3 = dX2 - dF2 * (dX2 - dX1) / (dF2 - dF1)
                dX1 = dX2
                dF1 = dF2
                dX2 = dX3
                dF2 = ValueAt(X, Y, Y2, n, dX2) - param(2)
                If Math.Abs(dX2 - dX1) <= dTol * (1 + Math.Abs(dX2)) Then Exit For
            Next i
            If i > lMaxIter Or Double.IsNaN(dX2) Then Exit Function
            If dX2 < X(1) Or dX2 > X(n) Then Exit Function

            param(1) = dX2
            Secant = True
        End Function

        ''' <summary>
        ''' Simpson's rule over dLower..dUpper with lStrips strips (made even) on the interpolated
        ''' data; the integral goes into dResult.
        ''' </summary>
        Public Function Simpson(ByRef data(,) As Double, ByVal dLower As Double, ByVal dUpper As Double, _
                                ByVal lStrips As Integer, ByRef dResult As Double) As Boolean
            Dim X() As Double = Nothing, Y() As Double = Nothing, Y2() As Double = Nothing
            Dim n As Integer, i As Integer
            Dim h As Double, dSum As Double

            Simpson = False
            n = LoadData(data, X, Y, Y2, True)
            If n = 0 Then Exit Function
            If lStrips < 2 Then lStrips = 2
            If lStrips Mod 2 = 1 Then lStrips = lStrips + 1

            h = (dUpper - dLower) / lStrips
            dSum = ValueAt(X, Y, Y2, n, dLower) + ValueAt(X, Y, Y2, n, dUpper)
            For i = 1 To lStrips - 1
                ' Odd points weigh 4, even points 2.
                dSum = dSum + (2 + 2 * (i Mod 2)) * ValueAt(X, Y, Y2, n, dLower + i * h)
            Next i
            If Double.IsNaN(dSum) Then Exit Function

            dResult = dSum * h / 3
            Simpson = True
        End Function

        ''' <summary>
        ''' Golden section search for the top (bMaximum) or bottom of the data within dLower..dUpper,
        ''' started from the bracket's inner point dLower + dHalfWidth. The data are joined by
        ''' straight lines when bLinear, else by the spline. result(1) is the time found, result(2)
        ''' the data's value there. False when the bracket does not close to dTol (relative) in
        ''' lMaxIter steps.
        ''' </summary>
        Public Function GoldenSection(ByVal dLower As Double, ByVal dHalfWidth As Double, ByVal dUpper As Double, _
                                      ByRef data(,) As Double, ByVal dTol As Double, ByVal lMaxIter As Integer, _
                                      ByVal bMaximum As Boolean, ByVal bLinear As Boolean, ByRef result() As Double) As Boolean
            Const R As Double = 0.6180339887
            Dim X() As Double = Nothing, Y() As Double = Nothing, Y2() As Double = Nothing
            Dim n As Integer, i As Integer
            Dim dSign As Double, dMid As Double
            Dim x0 As Double, x1 As Double, x2 As Double, x3 As Double
            Dim f1 As Double, f2 As Double

            GoldenSection = False
            n = LoadData(data, X, Y, Y2, Not bLinear)
            If n = 0 Then Exit Function
            ' The search minimises, so a top is found as the bottom of the data turned over.
            dSign = IIf(bMaximum, -1.0#, 1.0#)

            dMid = dLower + dHalfWidth
            If dMid <= dLower Or dMid >= dUpper Then dMid = (dLower + dUpper) / 2
            x0 = dLower
            x3 = dUpper
            ' The second inner point goes into the larger part of the bracket.
            If dUpper - dMid > dMid - dLower Then
                x1 = dMid
                x2 = dMid + (1 - R) * (dUpper - dMid)
            Else
                x2 = dMid
                x1 = dMid - (1 - R) * (dMid - dLower)
            End If
            f1 = dSign * ValueAt(X, Y, Y2, n, x1)
            f2 = dSign * ValueAt(X, Y, Y2, n, x2)

            i = 0
            Do While Math.Abs(x3 - x0) > dTol * (1 + Math.Abs(x1) + Math.Abs(x2))
                i = i + 1
                If i > lMaxIter Then Exit Function
                If f2 < f1 Then
                    x0 = x1
                    x1 = x2
                    x2 = R * x1 + (1 - R) * x3
                    f1 = f2
                    f2 = dSign * ValueAt(X, Y, Y2, n, x2)
                Else
                    x3 = x2
                    x2 = x1
                    x1 = R * x2 + (1 - R) * x0
                    f2 = f1
                    f1 = dSign * ValueAt(X, Y, Y2, n, x1)
                End If
            Loop

            If f1 < f2 Then
                result(1) = x1
                result(2) = dSign * f1
            Else
                result(1) = x2
                result(2) = dSign * f2
            End If
            GoldenSection = True
        End Function

        ''' <summary>
        ''' The value rounded to lSigFigs significant figures, in exponent form when its magnitude
        ''' order (the power of ten of its first figure) is lDispOrder or more away from zero.
        ''' </summary>
        Public Function SigFigFormat(ByVal lSigFigs As Integer, ByVal lDispOrder As Integer, ByVal dValue As Double) As String
            Dim lOrder As Integer
            Dim dScale As Double

            If lSigFigs < 1 Then lSigFigs = 1
            If Double.IsNaN(dValue) Or Double.IsInfinity(dValue) Then Return dValue.ToString
            If dValue <> 0 Then
                lOrder = Math.Floor(Math.Log10(Math.Abs(dValue)))
                dScale = 10 ^ (lOrder - lSigFigs + 1)
                dValue = Math.Round(dValue / dScale) * dScale
                ' Rounding can carry into the next power of ten: 99.96 to 3 figures is 100.
                lOrder = Math.Floor(Math.Log10(Math.Abs(dValue)))
            End If

            If Math.Abs(lOrder) >= lDispOrder Then
                If lSigFigs = 1 Then Return dValue.ToString("0E+00")
                Return dValue.ToString("0." & New String("0"c, lSigFigs - 1) & "E+00")
            Else
                Return dValue.ToString("F" & Math.Max(0, lSigFigs - 1 - lOrder))
            End If
        End Function

        ''' <summary>
        ''' Reads the Text of a text box or grid cell. A number from dMin to dMax that differs from
        ''' dValue is stored in dValue and gives True; the same number gives False; anything else
        ''' is refused with a message box titled sCaption and gives False.
        ''' </summary>
        Public Function ValidDouble(ByVal oControl As Object, ByVal dMin As Double, ByVal dMax As Double, _
                                    ByRef dValue As Double, ByVal sCaption As String) As Boolean
            Dim sText As String = Trim(oControl.Text)

            ValidDouble = False
            If IsNumeric(sText) Then
                If CDbl(sText) >= dMin And CDbl(sText) <= dMax Then
                    If CDbl(sText) <> dValue Then
                        dValue = CDbl(sText)
                        ValidDouble = True
                    End If
                    Exit Function
                End If
            End If
            MsgBox("Please enter a number from " & dMin & " to " & dMax & ".", MsgBoxStyle.Exclamation, sCaption)
        End Function

        ''' <summary>
        ''' As ValidDouble, for whole numbers from lMin to lMax.
        ''' </summary>
        Public Function ValidLong(ByVal oControl As Object, ByVal lMin As Integer, ByVal lMax As Integer, _
                                  ByRef lValue As Integer, ByVal sCaption As String) As Boolean
            Dim sText As String = Trim(oControl.Text)

            ValidLong = False
            If IsNumeric(sText) Then
                If CDbl(sText) = Int(CDbl(sText)) And CDbl(sText) >= lMin And CDbl(sText) <= lMax Then
                    If CInt(sText) <> lValue Then
                        lValue = CInt(sText)
                        ValidLong = True
                    End If
                    Exit Function
                End If
            End If
            MsgBox("Please enter a whole number from " & lMin & " to " & lMax & ".", MsgBoxStyle.Exclamation, sCaption)
        End Function

        ''' <summary>
        ''' Fills the combo with the units that the host's variable accepts.
        ''' </summary>
        Public Sub LoadValidUOMs(ByVal cboUnits As ComboBox, ByVal oVariable As Object)
            Dim sUnit As Object

            cboUnits.Items.Clear()
            For Each sUnit In oVariable.ValidUnits
                cboUnits.Items.Add(sUnit)
            Next
        End Sub

        ''' <summary>
        ''' Reports the error being handled (Err, which a Catch block also sets) and where it
        ''' happened.
        ''' </summary>
        Public Sub DisplayError(ByVal sProcName As String)
            MsgBox("Error in " & sProcName & ":" & vbCrLf & Err.Description, MsgBoxStyle.Critical, "Chromatography Report")
        End Sub

        Public Function Min(ByVal dA As Double, ByVal dB As Double) As Double
            Min = IIf(dA <= dB, dA, dB)
        End Function

        ''' <summary>
        ''' The handle of the window's parent (the host's form for a control on a form), 0 if none.
        ''' </summary>
        Public Function GetParent(ByVal hWnd As Integer) As Integer
            Dim oWindow As Control = Control.FromHandle(New IntPtr(hWnd))

            If oWindow Is Nothing OrElse oWindow.Parent Is Nothing Then Return 0
            Return oWindow.Parent.Handle.ToInt32
        End Function

        Public Sub SetWindowText(ByVal hWnd As Integer, ByVal sText As String)
            Dim oWindow As Control = Control.FromHandle(New IntPtr(hWnd))

            If oWindow IsNot Nothing Then oWindow.Text = sText
        End Sub

        ''' <summary>
        ''' Keeps the window (outer size, frame included) at lWidth x lHeight pixels.
        ''' </summary>
        Public Sub FitOCXWin(ByVal hWnd As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer)
            Dim oWindow As Control = Control.FromHandle(New IntPtr(hWnd))

            ' Only a real change resizes, so the control's own SizeChanged that follows ends here.
            If oWindow IsNot Nothing AndAlso oWindow.Size <> New Size(lWidth, lHeight) Then
                oWindow.Size = New Size(lWidth, lHeight)
            End If
        End Sub

        ''' <summary>
        ''' Puts an image of the window on the clipboard.
        ''' </summary>
        Public Sub CopyWindow(ByVal hWnd As Integer)
            Dim oImage As Bitmap = WindowImage(hWnd)

            ' The clipboard keeps the image itself, so it is not disposed here.
            If oImage IsNot Nothing Then Clipboard.SetImage(oImage)
        End Sub

        ''' <summary>
        ''' An image of the window as it is drawn now, Nothing if the handle is not a window here.
        ''' </summary>
        Friend Function WindowImage(ByVal hWnd As Integer) As Bitmap
            Dim oWindow As Control = Control.FromHandle(New IntPtr(hWnd))

            If oWindow Is Nothing OrElse oWindow.Width < 1 OrElse oWindow.Height < 1 Then Return Nothing
            WindowImage = New Bitmap(oWindow.Width, oWindow.Height)
            DrawWindow(oWindow, WindowImage, oWindow.PointToScreen(Point.Empty))
        End Function

        ''' <summary>
        ''' Draws the window and then each visible child over it, lowest in the z-order first, at
        ''' its place relative to oOrigin (the screen point of the image's corner); Mono's
        ''' DrawToBitmap draws a control without its children.
        ''' </summary>
        Private Sub DrawWindow(ByVal oWindow As Control, ByVal oImage As Bitmap, ByVal oOrigin As Point)
            Dim oAt As Point = oWindow.PointToScreen(Point.Empty)
            Dim i As Integer

            oWindow.DrawToBitmap(oImage, New Rectangle(oAt.X - oOrigin.X, oAt.Y - oOrigin.Y, oWindow.Width, oWindow.Height))
            For i = oWindow.Controls.Count - 1 To 0 Step -1
                If oWindow.Controls(i).Visible Then DrawWindow(oWindow.Controls(i), oImage, oOrigin)
            Next i
        End Sub

        ''' <summary>
        ''' Asks the host to show help topic lHelpID of sHelpFile; the host picks the help window
        ''' itself, so sHelpWindow is not passed on.
        ''' </summary>
        Public Sub CallHelp2(ByVal oContext As Object, ByVal sHelpFile As String, ByVal lHelpID As Integer, _
                             ByVal sHelpWindow As String)
            oContext.Application.Simulation.ShowContextHelp(sHelpFile, lHelpID)
        End Sub

        ''' <summary>
        ''' Copies the data's columns into 1-based vectors and, for the spline, its second
        ''' derivatives; all zero second derivatives join the points by straight lines. Returns
        ''' the number of points, 0 on failure.
        ''' </summary>
        Private Function LoadData(ByRef data(,) As Double, ByRef X() As Double, ByRef Y() As Double, _
                                  ByRef Y2() As Double, ByVal bSpline As Boolean) As Integer
            Dim n As Integer, i As Integer

            n = UBound(data, 1)
            If n < 2 Then Return 0
            ReDim X(n), Y(n), Y2(n)
            For i = 1 To n
                X(i) = data(i, 1)
                Y(i) = data(i, 2)
            Next i
            If bSpline Then
                If Not oSpline.Spline(X, Y, n, Y2) Then Return 0
            End If
            Return n
        End Function

        Private Function ValueAt(ByRef X() As Double, ByRef Y() As Double, ByRef Y2() As Double, _
                                 ByVal n As Integer, ByVal t As Double) As Double
            Dim dValue As Double

            If Not oSpline.SplInt(X, Y, Y2, n, t, dValue) Then dValue = Double.NaN
            Return dValue
        End Function

    End Module

End Namespace
