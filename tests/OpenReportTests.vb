Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart

''' <summary>
''' Opening the report, as its user does it, on both controls through the host stand-in.
''' </summary>
Public Class OpenReportTests
    Inherits ReportTest

    ' The ion-exchange sample's counter ion H has no column.
    <Theory, InlineData("ChromRep", "A B C", 5, 1.93, "g/l"), InlineData("ChromRepIonX", "Na K", 7, 0.0947, "eq/l")>
    Public Sub OpenReport_ListsColumnsDrawsTheCurvesAndFillsTheTable(ByVal sControl As String, ByVal sComponents As String, ByVal dPeak As Double, ByVal dHeight As Double, ByVal sConc As String)
        ' Opening runs inside HostLog, so every request the report makes of the host while it
        ' loads is captured; "Table generation completed" in that text shows the table was really
        ' built, not just the window shown.
        Dim sLog As String = HostLog(Sub() frm = Open(sControl, Sample(sControl)))
        Assert.Contains("Table generation completed", sLog)
        Dim cboMain As ComboBox = Find(Of ComboBox)(frm, "cboMain")
        Assert.Equal(cboMain.Items(0), cboMain.Text)
        Assert.Contains("S1", Find(Of ComboBox)(frm, "cboStream").Text)
        Dim cht As UltraChart = Find(Of UltraChart)(frm, "chtMain")
        Assert.True(cht.Visible)
        ' One chart layer is expected per component column, so a missing or extra curve shows up
        ' as a count mismatch.
        Assert.Equal(Components(frm).Count, cht.CompositeChart.ChartLayers.Count)
        Assert.Equal(sComponents, String.Join(" ", Components(frm)))
        Dim sFirst As String = Components(frm)(0)
        Assert.Equal(dPeak, CDbl(Cell(frm, "Peak 1 time (min)", sFirst)), 2)
        ' The concentration gets a band of one percent either way, so 1.93 accepts 1.9107 to
        ' 1.9493, while the peak time above is compared to two decimal places.
        Assert.InRange(CDbl(Cell(frm, "Peak 1 concentration (" & sConc & ")", sFirst)), dHeight * 0.99, dHeight * 1.01)
        Assert.False(Find(Of Label)(frm, "lblError").Visible)
    End Sub

End Class
