Imports ChromShared

''' <summary>
''' The numerical rules the report rests on (peak tops, areas, level crossings, spline values,
''' integral purity cuts), the number format of the table and the range checks of the entries,
''' on data with known answers.
''' </summary>
Public Class SharedNumericsTests

    ' Time and concentration rows 1..n (index 0 unused), every dStep from 0 to dEnd, of the sum of
    ' Gaussian peaks given as top, centre, sigma, top, centre, sigma, ...
    Private Shared Function Peaks(ByVal dStep As Double, ByVal dEnd As Double, ByVal ParamArray p() As Double) As Double(,)
        Dim n As Integer = CInt(dEnd / dStep) + 1
        Dim data(n, 2) As Double
        For i As Integer = 1 To n
            data(i, 1) = (i - 1) * dStep
            For k As Integer = 0 To p.Length - 1 Step 3
                data(i, 2) += p(k) * Math.Exp(-0.5 * ((data(i, 1) - p(k + 1)) / p(k + 2)) ^ 2)
            Next
        Next
        Return data
    End Function

    <Fact>
    Public Sub GaussianPeak_TopAreaAndHalfHeightCrossings()
        ' Top 2 at t = 5.03 (between samples), sigma 0.5, sampled every 0.1.
        Dim data(,) As Double = Peaks(0.1, 10, 2, 5.03, 0.5)
        Dim result(2) As Double

        ' The coarse bracket that GetData gives a peak whose highest sample is at 5.0.
        Assert.True(GoldenSection(4.9, 0.15, 5.2, data, 0.00001, 100, True, False, result))
        Assert.Equal(5.03, result(1), 0.001)
        Assert.Equal(2.0, result(2), 0.001)
        ' Too few iterations to close the bracket: refused, as the caller then drops the peak.
        Assert.False(GoldenSection(4.9, 0.15, 5.2, data, 0.00001, 3, True, False, result))

        Dim dArea As Double
        Assert.True(Simpson(data, 0, 10, 100, dArea))
        Assert.Equal(2 * 0.5 * Math.Sqrt(2 * Math.PI), dArea, 0.0001)

        ' Half height lies sigma * Sqrt(2 Ln 2) either side of the top.
        Dim dHalf As Double = 0.5 * Math.Sqrt(2 * Math.Log(2))
        Dim param(2) As Double
        param(2) = 1.0
        Assert.True(Secant(4.4, 4.5, data, 0.00001, 100, param))
        Assert.Equal(5.03 - dHalf, param(1), 0.0005)
        Assert.True(Secant(5.6, 5.7, data, 0.00001, 100, param))
        Assert.Equal(5.03 + dHalf, param(1), 0.0005)
        ' A level above the top is never crossed.
        param(2) = 3.0
        Assert.False(Secant(4.9, 5.0, data, 0.00001, 100, param))
    End Sub

    <Fact>
    Public Sub CubicSpline_GoesThroughTheKnownPointsAndFollowsASmoothCurve()
        Dim data(41, 2) As Double
        For i As Integer = 1 To 41
            data(i, 1) = (i - 1) * 0.1
            data(i, 2) = Math.Sin(data(i, 1))
        Next
        Dim points(3, 2) As Double
        points(1, 1) = 1.0      ' a known point
        points(2, 1) = 1.55     ' between points
        points(3, 1) = 2.71828
        Assert.True(CubicSpline(data, points))
        Assert.Equal(Math.Sin(1.0), points(1, 2), 0.000000000001)
        Assert.Equal(Math.Sin(1.55), points(2, 2), 0.00001)
        Assert.Equal(Math.Sin(2.71828), points(3, 2), 0.00001)
        ' One known point gives no spline, and no values are claimed.
        Dim one(1, 2) As Double
        Assert.False(CubicSpline(one, points))
    End Sub

    <Fact>
    Public Sub SigFigFormat_RoundsToSignificantFiguresAndUsesExponentsFromTheDisplayOrder()
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Assert.Equal("12.3457", SigFigFormat(6, 3, 12.3456789))
        Assert.Equal("100.000", SigFigFormat(6, 3, 100))
        Assert.Equal("-0.500000", SigFigFormat(6, 3, -0.5))
        Assert.Equal("0.00000", SigFigFormat(6, 3, 0))
        Assert.Equal("1.23450E+03", SigFigFormat(6, 3, 1234.5))
        Assert.Equal("1.23456E-04", SigFigFormat(6, 3, 0.000123456))
        ' 999.6 rounds up to 1000, which reaches order 3.
        Assert.Equal("1.00E+03", SigFigFormat(3, 3, 999.6))
        Assert.Equal("1234570", SigFigFormat(6, 9, 1234567.891))
    End Sub

    <Fact>
    Public Sub ValidDoubleAndValidLong_StoreANewValueInRangeAndRefuseOthersWithAMessage()
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Dim box As New TextBox
        Dim dValue As Double = 95
        Dim lValue As Integer = 100

        box.Text = "99.5"
        Assert.Equal(0, Dialogs(Sub() Assert.True(General.ValidDouble(box, 0, 100, dValue, "Purity"))).Count)
        Assert.Equal(99.5, dValue)
        Assert.Equal(0, Dialogs(Sub() Assert.False(General.ValidDouble(box, 0, 100, dValue, "Purity"))).Count)

        For Each sText As String In {"150", "-1", "abc"}
            box.Text = sText
            Assert.Equal(1, Dialogs(Sub() Assert.False(General.ValidDouble(box, 0, 100, dValue, "Purity"))).Count)
            Assert.Equal(99.5, dValue)
        Next

        box.Text = "250"
        Assert.Equal(0, Dialogs(Sub() Assert.True(General.ValidLong(box, 10, 5000, lValue, "Options"))).Count)
        Assert.Equal(250, lValue)
        For Each sText As String In {"12.5", "5", "x"}
            box.Text = sText
            Assert.Equal(1, Dialogs(Sub() Assert.False(General.ValidLong(box, 10, 5000, lValue, "Options"))).Count)
            Assert.Equal(250, lValue)
        Next
    End Sub

    <Fact>
    Public Sub IntegralPurity_NelderMeadFindsTheWidestCutThatReachesThePurity()
        ' Two overlapping peaks, A at 4 and B at 5.2 (sigma 0.4), every 0.05 min; column 1 time,
        ' columns 2 and 3 the concentrations of A and B, as BuildPurity fills RunData.
        Dim a(,) As Double = Peaks(0.05, 10, 1, 4, 0.4)
        Dim b(,) As Double = Peaks(0.05, 10, 1, 5.2, 0.4)
        Dim n As Integer = UBound(a, 1)
        Dim run(n, 3) As Double
        For i As Integer = 1 To n
            run(i, 1) = a(i, 1) : run(i, 2) = a(i, 2) : run(i, 3) = b(i, 2)
        Next

        ' Each component's area (above 0.0001) and its cut for two purities.
        Dim areas(,) As Double = {{0, 0}, {2.3, 5.7}, {3.5, 6.9}}
        For k As Integer = 1 To 2
            Dim dWidth(2) As Double
            Dim pure() As Double = {0, 0.99, 0.995}
            For p As Integer = 1 To 2
                Dim oArea As New AreaFunction With {.NumComp = 2, .CurrentComp = k, .RunData = run, _
                    .ExcludedComp = {False, False, False}, .UserPure = {0, pure(p), pure(p)}, _
                    .TimeBounds = {0, areas(k, 0) + 0.025, areas(k, 1) - 0.025}}
                Dim oNM As New NelderMead With {.UserFunc = oArea, .H = 0.001, .iters = 100, .errTol = 0.00001}
                Dim X() As Double = {0, areas(k, 0), areas(k, 1)}
                Assert.True(oNM.Evaluate(X, 2))

                ' Purity of the cut from the components' own areas.
                Dim dA, dB As Double
                Simpson(a, X(1), X(2), 200, dA)
                Simpson(b, X(1), X(2), 200, dB)
                Dim dPurity As Double = If(k = 1, dA, dB) / (dA + dB)
                Assert.InRange(dPurity, pure(p) - 0.0002, pure(p) + 0.0005)
                ' The clean side of the peak is kept up to its bound.
                Assert.Equal(If(k = 1, oArea.TimeBounds(1), oArea.TimeBounds(2)), If(k = 1, X(1), X(2)), 0.001)
                dWidth(p) = X(2) - X(1)
            Next
            Assert.True(dWidth(1) > dWidth(2) + 0.01)
        Next

        ' Three variables: the minimum of (x1 - 1)^2 + 2 (x2 - 2)^2 + 3 (x3 - 3)^2 from (9, 8, 7).
        Dim oBowl As New NelderMead With {.UserFunc = New Bowl, .H = 0.1, .iters = 500, .errTol = 0.000001}
        Dim X3() As Double = {0, 9, 8, 7}
        Assert.True(oBowl.Evaluate(X3, 3))
        For i As Integer = 1 To 3
            Assert.Equal(i, X3(i), 0.0001)
        Next
    End Sub

    Private Class Bowl
        Public Sub Evaluate(ByRef X() As Double, ByRef F As Double)
            F = (X(1) - 1) ^ 2 + 2 * (X(2) - 2) ^ 2 + 3 * (X(3) - 3) ^ 2
        End Sub
    End Class

End Class
