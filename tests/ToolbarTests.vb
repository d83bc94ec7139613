Imports System.Drawing
Imports System.Reflection
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinChart

''' <summary>
''' The toolbar, the chart, the options and the host window, used as their user uses them, on
''' both controls through the host stand-in.
''' </summary>
Public Class ToolbarTests
    Inherits ReportTest

    Private Sub Press(ByVal sButton As String)
        ' Buttons are found by item name in the toolbar tbrMain, and PerformClick raises Click as
        ' a mouse click would.
        Find(Of ToolStrip)(frm, "tbrMain").Items(sButton).PerformClick()
    End Sub

    Private Function Status(ByVal sLabel As String) As String
        ' Status panels are found by item name in the status strip stbMain.
        Return Find(Of StatusStrip)(frm, "stbMain").Items(sLabel).Text
    End Function

    ''' <summary>Raises a protected event method of a control, as the message loop does.</summary>
    Private Shared Sub Raise(ByVal oControl As Control, ByVal sMethod As String, ByVal e As EventArgs)
        ' The lookup on the runtime type with NonPublic and Instance also finds protected methods
        ' inherited from Control; an unknown name gives Nothing and Invoke then throws.
        oControl.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oControl, New Object() {e})
    End Sub

    ''' <summary>Opens Options, lets act work in the dialog, then presses its button sEnd.</summary>
    Private Function InOptions(ByVal act As Action(Of Form), Optional ByVal sEnd As String = "cmdOK") As List(Of String)
        ' The answer runs from the timer tick of Dialogs while Options is open modally, so act
        ' works on the live dialog before the end button closes it.
        Return Dialogs(Sub() Press("Options"), Sub(d)
                                                  act(d)
                                                  Find(Of Button)(d, sEnd).PerformClick()
                                              End Sub)
    End Function

    <Theory, InlineData("ChromRep", 5, " g/l"), InlineData("ChromRepIonX", 7, " eq/l")>
    Public Sub HoverAPoint_ShowsItsTimeAndConcentration(ByVal sControl As String, ByVal dPeak As Double, ByVal sUnits As String)
        frm = Open(sControl, Sample(sControl))
        Dim cht As UltraChart = Find(Of UltraChart)(frm, "chtMain")
        ' The top of the first curve (drawn in red) as the chart draws it: its peak point.
        Dim bmp As New Bitmap(cht.Width, cht.Height)
        ' DrawToBitmap renders the chart as shown, so the pixels of the red first curve can be
        ' searched.
        cht.DrawToBitmap(bmp, New Rectangle(0, 0, cht.Width, cht.Height))
        Dim oTop As Point = Nothing
        ' Rows are scanned from the bottom up and each match overwrites oTop, so what remains is
        ' the highest red pixel, and within that row the rightmost one left of 80 percent of the
        ' width.
        For y As Integer = bmp.Height - 1 To 0 Step -1
            For x As Integer = 0 To bmp.Width * 8 \ 10  ' the legend lies further right
                Dim c As Color = bmp.GetPixel(x, y)
                ' Red is taken as R above 200 with G and B both below 80.
                If c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80 Then oTop = New Point(x, y)
            Next
        Next
        ' A mouse move at the found point shows the hovered time and concentration in the status
        ' panels.
        Raise(cht, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, oTop.X, oTop.Y, 0))
        Assert.EndsWith(" min", Status("stbMain_Time"))
        ' Precision 0 rounds both values to whole minutes, so a reading such as 5.3 still matches
        ' the peak at 5.
        Assert.Equal(dPeak, CDbl(Status("stbMain_Time").Split(" "c)(0)), 0)
        Assert.EndsWith(sUnits, Status("stbMain_Conc"))
        ' Leaving the chart resets both panels to "-".
        Raise(cht, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal("-", Status("stbMain_Time"))
        Assert.Equal("-", Status("stbMain_Conc"))
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub Variables_AsksTheHostForTheResultsOfInletAndOutlet(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        ' AllVar must ask the host to show the results forms of inlet S1 and outlet S2.
        Dim sLog As String = HostLog(Sub() Press("AllVar"))
        Assert.Contains("LaunchFormView S1.Results", sLog)
        Assert.Contains("LaunchFormView S2.Results", sLog)
    End Sub

    ''' <summary>Copies with the Select Object dialog answered by choosing iItem, or Cancel when -1.</summary>
    Private Sub CopyChoosing(ByVal iItem As Integer)
        ' The clipboard is seeded so a cancelled copy can be detected by this text staying.
        Clipboard.SetText("before")
        Dialogs(Sub() Press("Copy"), Sub(d)
                                         If iItem < 0 Then
                                             Find(Of Button)(d, "CancelButton_Renamed").PerformClick()
                                         Else
                                             ' The radio buttons are numbered from 0; item 1
                                             ' copies the table as text, items 0 and 2 copy
                                             ' pictures.
                                             Find(Of RadioButton)(d, "_optSelectItem_" & iItem).Checked = True
                                             Find(Of Button)(d, "OKButton").PerformClick()
                                         End If
                                     End Sub)
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub Copy_PutsTheChosenObjectOnTheClipboardAndCancelNothing(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        CopyChoosing(1)
        Assert.True(frm.Enabled)  ' the report is usable again once the dialog is gone
        ' TrimEnd drops the final line break so no empty last element appears, and both CRLF and
        ' LF count as line ends.
        Dim sLines() As String = Clipboard.GetText().TrimEnd(ControlChars.Cr, ControlChars.Lf).Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
        ' ChromRep copies a caption line first; ChromRepIonX, whose headers are hidden, the rows alone.
        Dim iFirst As Integer = If(sControl = "ChromRep", 1, 0)
        ' One line per table row, plus the caption line that ChromRep puts first.
        Assert.Equal(Grid(frm).Rows.All.Length + iFirst, sLines.Length)
        Assert.Equal(Components(frm).Count + 1, sLines(0).Split(ControlChars.Tab).Length)
        ' The header line starts with a tab because its label cell is empty.
        Assert.Equal(vbTab & String.Join(vbTab, Components(frm)), sLines(iFirst))
        ' Purity 95 is copied in the table's number format, 95.0000.
        Assert.Contains(sLines, Function(s) s.StartsWith("Required purity (%)" & vbTab & "95.0000"))
        CopyChoosing(0)
        Assert.True(Clipboard.ContainsImage())
        CopyChoosing(2)
        Assert.True(Clipboard.ContainsImage())
        CopyChoosing(-1)
        ' Cancel copies nothing, so the seeded text is still there.
        Assert.Equal("before", Clipboard.GetText())
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub Print_PrintsThePageOnTheDefaultPrinter(ByVal sControl As String)
        ' CUPS-PDF writes the pages of a job to ~/PDF of the user who printed it.
        Dim sDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Files already present are counted so only a new PDF from this job passes.
        Dim iBefore As Integer = If(Directory.Exists(sDir), Directory.GetFiles(sDir, "*.pdf").Length, 0)
        frm = Open(sControl, Sample(sControl))
        Press("Print")
        ' The job is written out after Press returns, so the folder is polled every half second
        ' for up to 60 seconds.
        Dim dtEnd As Date = Now.AddSeconds(60)
        While Now < dtEnd AndAlso Not (Directory.Exists(sDir) AndAlso Directory.GetFiles(sDir, "*.pdf").Length > iBefore)
            Threading.Thread.Sleep(500)
        End While
        Assert.True(Directory.GetFiles(sDir, "*.pdf").Length > iBefore, "no new PDF in " & sDir)
    End Sub

    <Theory, InlineData("ChromRep", "mg/l", "A"), InlineData("ChromRepIonX", "meq/l", "Na")>
    Public Sub Options_OkWithAnotherUnitRedrawsInIt(ByVal sControl As String, ByVal sUnit As String, ByVal sFirst As String)
        frm = Open(sControl, Sample(sControl))
        Dim sBase As String = Find(Of UltraChart)(frm, "chtMain").TitleLeft.Text
        ' The unit comes from the chart's left title: "Concentration (g/l)" split at "(" with ")"
        ' trimmed gives "g/l", which also names the table row.
        Dim dPeak As Double = CDbl(Cell(frm, "Peak 1 concentration (" & sBase.Split("("c)(1).TrimEnd(")"c) & ")", sFirst))
        ' OK with nothing changed keeps the report: the units loaded into the dialog are no change.
        Assert.DoesNotContain("Data capture", HostLog(Sub() InOptions(Sub(d) d.Refresh())))
        Dim sShown As String = Nothing
        InOptions(Sub(d)
                      ' Read before the change, so the dialog must show the value 100 and the
                      ' current unit.
                      sShown = Find(Of TextBox)(d, "txtCalc3").Text & " " & Find(Of ComboBox)(d, "cboDisp3").Text
                      Find(Of ComboBox)(d, "cboDisp3").SelectedItem = sUnit
                  End Sub)
        Assert.Equal("100 " & sBase.Split("("c)(1).TrimEnd(")"c), sShown)
        Assert.True(frm.Enabled)
        Assert.Equal("Concentration (" & sUnit & ")", Find(Of UltraChart)(frm, "chtMain").TitleLeft.Text)
        ' Going from g/l to mg/l scales each value by 1000; precision 0 compares the ratio as a
        ' whole number, for example 1930 over 1.93.
        Assert.Equal(1000, CDbl(Cell(frm, "Peak 1 concentration (" & sUnit & ")", sFirst)) / dPeak, 0)
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub Options_RefusesOutOfRangeEscapeRestoresCtrlTabSwitchesCancelKeeps(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        Dim sPure As String = Cell(frm, "Pure 1 start (min)", Components(frm)(0))
        Dim oSeen As New List(Of String)
        Dim sAfterEscape As String = Nothing
        Dim iTab As Integer = -1
        InOptions(Sub(d)
                      Dim txt As TextBox = Find(Of TextBox)(d, "txtCalc3")
                      ' 3 is outside the accepted range, so both Enter (13) and leaving the box
                      ' must raise one Options message each.
                      txt.Text = "3"
                      oSeen.AddRange(Dialogs(Sub() Raise(txt, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
                      oSeen.AddRange(Dialogs(Sub() Raise(txt, "OnLeave", EventArgs.Empty)))
                      ' Escape (27) must bring back the 100 shown before the bad entry.
                      Raise(txt, "OnKeyPress", New KeyPressEventArgs(ChrW(27)))
                      sAfterEscape = txt.Text
                      ' Ctrl+Tab on the dialog must move to the second page, index 1.
                      Raise(d, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Tab))
                      iTab = Find(Of TabControl)(d, "tbsOptions").SelectedIndex
                      ' The purity option is toggled too, but Cancel must discard every change, so
                      ' the pure cut in the table stays as it was.
                      Raise(Find(Of CheckBox)(d, "chkCalc5"), "OnClick", EventArgs.Empty)
                  End Sub, "cmdCancel")
        Assert.Equal({"Options", "Options"}, oSeen)
        Assert.Equal("100", sAfterEscape)
        Assert.Equal(1, iTab)
        Assert.Equal(sPure, Cell(frm, "Pure 1 start (min)", Components(frm)(0)))
    End Sub

    <Theory, InlineData("ChromRep", "nooutlet.fsh"), InlineData("ChromRepIonX", "nooutlet_ionx.fsh")>
    Public Sub Options_WithoutAnOutletStreamSaysNoPlot(ByVal sControl As String, ByVal sFile As String)
        frm = Open(sControl, sFile)
        Dim oForms As New List(Of String)
        ' Without an outlet stream, Options shows a dialog captioned Options that is not the
        ' options form itself.
        Assert.Equal({"Options"}, Dialogs(Sub() Press("Options"), Sub(d)
                                                                     oForms.Add(d.GetType().Name)
                                                                     d.Close()
                                                                 End Sub))
        Assert.DoesNotContain("frmOptions", oForms(0))
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub IntegralPurity_FindsOtherCutTimes(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        Dim sFirst As String = Components(frm)(0)
        Dim dStart As Double = CDbl(Cell(frm, "Pure 1 start (min)", sFirst))
        Dim dEnd As Double = CDbl(Cell(frm, "Pure 1 end (min)", sFirst))
        ' Clicking chkCalc5 and then OK switches to integral purity, which recomputes the cut
        ' times.
        InOptions(Sub(d) Raise(Find(Of CheckBox)(d, "chkCalc5"), "OnClick", EventArgs.Empty))
        Dim dIntStart As Double = CDbl(Cell(frm, "Pure 1 start (min)", sFirst))
        Dim dIntEnd As Double = CDbl(Cell(frm, "Pure 1 end (min)", sFirst))
        ' Joined as strings, so the check passes when either the start or the end has changed.
        Assert.NotEqual(dStart & " " & dEnd, dIntStart & " " & dIntEnd)
        ' The integral purity over the wider cut may take in more than the instantaneous one.
        Assert.True(dIntStart < dIntEnd)
        Assert.True(dIntEnd - dIntStart >= dEnd - dStart)
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub HelpAndF1_AskTheHostForTopic630(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        ' The Help button must ask the host for the topic with "Chmref", capitalised.
        Assert.Contains("ShowContextHelp Chmref 630", HostLog(Sub() Press("Help")))
        ' F1 help is ChromRep's alone; ChromRepIonX asks the host for nothing.
        Dim sLog As String = HostLog(Sub() Raise(frm, "OnKeyDown", New KeyEventArgs(Keys.F1)))
        ' The F1 path goes through the host window's KeyPreview handler; Contains is
        ' case-sensitive, so the lower-case "chmref" sets it apart from the Help button's request.
        If sControl = "ChromRep" Then Assert.Contains("ShowContextHelp chmref 630", sLog) Else Assert.DoesNotContain("ShowContextHelp", sLog)
    End Sub

    <Theory, InlineData("ChromRep", "ConcUnits"), InlineData("ChromRepIonX", "EqConcUnits")>
    Public Sub Settings_ReadFromTheRegistryAndWrittenBackOnDispose(ByVal sControl As String, ByVal sValue As String)
        ' The key path is read from the control type's private shared sRegKey so the test uses the
        ' same key, and the unit is written before opening so the control reads it while loading.
        Dim sKey As String = Type.GetType("ChromRep." & sControl & ", ChromRep").GetField("sRegKey", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim sUnit As String = If(sControl = "ChromRep", "mg/l", "meq/l")
        Registry.CurrentUser.CreateSubKey(sKey).SetValue(sValue, sUnit)
        Try
            frm = Open(sControl, Sample(sControl))
            Assert.Equal("Concentration (" & sUnit & ")", Find(Of UltraChart)(frm, "chtMain").TitleLeft.Text)
            InOptions(Sub(d)
                          Find(Of TextBox)(d, "txtCalc3").Text = "200"
                          ' Enter commits 200 in txtCalc3, and the OK pressed by InOptions accepts
                          ' it.
                          Raise(Find(Of TextBox)(d, "txtCalc3"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                      End Sub)
            ' Disposing here is what writes the settings back; frm is then cleared so
            ' ReportTest.Dispose does not dispose it a second time.
            frm.Dispose()
            frm = Nothing
            Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sKey)
                Assert.Equal(sUnit, oKey.GetValue(sValue))
                Assert.Equal("200", oKey.GetValue("MaxIter"))
            End Using
        Finally
            ' Done in Finally so the key is removed even when an assertion fails, leaving no
            ' settings behind for other tests.
            Registry.CurrentUser.DeleteSubKeyTree(sKey)
        End Try
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub HostWindow_HasTheCaptionAndKeepsItsSize(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        Assert.Equal("Chromatography Report", frm.Text)
        frm.Size = New Size(700, 800)
        Application.DoEvents()
        ' After DoEvents lets the resize run, the window must still be 450 by 558, not the 700 by
        ' 800 asked for.
        Assert.Equal(New Size(450, 558), frm.Size)
    End Sub

End Class
