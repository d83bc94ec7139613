Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart

''' <summary>
''' The column and stream lists and the table, used as their user uses them: choosing in the
''' lists, typing in the table's cells, choosing Yes or No.
''' </summary>
Public Class TableTests
    Inherits ReportTest

    ''' <summary>Makes the cell the active one, as a click on it does, and gives the table the focus.</summary>
    Private Function Activate(ByVal sLabel As String, ByVal sComponent As String) As DataGridView
        ' The UltraGrid cell is used only for its row and column index; keys and focus go to the
        ' DataGridView inside the grid, so its current cell is set at the same position.
        Dim oCell As UltraGridCell = CellOf(frm, sLabel, sComponent)
        Dim oView As DataGridView = Grid(frm).Controls.OfType(Of DataGridView)().First()
        oView.CurrentCell = oView.Rows(oCell.Row.Index).Cells(oCell.Column.Index)
        oView.Focus()
        ' DoEvents lets the focus and current-cell events run before the caller types or edits.
        Application.DoEvents()
        Return oView
    End Function

    ''' <summary>
    ''' Types the text (vbCr is Enter) as the message loop hands the keys to the focused control
    ''' of the table: each key down, pre-processed first, and then its character.
    ''' </summary>
    Private Sub Type(ByVal sText As String)
        Dim oView As DataGridView = Grid(frm).Controls.OfType(Of DataGridView)().First()
        For Each ch As Char In sText
            ' Once a key has started an edit, the DataGridView hosts an editing control and later
            ' keys must go to it; before that they go to the view itself, which is how a first
            ' digit starts the edit.
            Dim oTarget As Control = If(oView.EditingControl, CType(oView, Control))
            ' &H100 is the Win32 key-down message; for a letter or digit its virtual-key code
            ' equals the upper-case character code, and vbCr's 13 is the Enter key's code.
            Dim oDown As Message = Message.Create(oTarget.Handle, &H100, New IntPtr(AscW(Char.ToUpper(ch))), IntPtr.Zero)
            ' PreProcessMessage is where the view handles keys such as Enter; only when it
            ' declines does the key reach the window procedure, in the order the message loop
            ' uses.
            If Not oTarget.PreProcessMessage(oDown) Then oTarget.WindowTarget.OnMessage(oDown)
            ' &H102 carries the character itself; Enter sends none, so a carriage return never
            ' lands in the cell text.
            If ch <> vbCr Then oTarget.WindowTarget.OnMessage(Message.Create(oTarget.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero))
            ' Several passes let posted work, such as the start of an edit, its commit and the
            ' host writes that follow, finish before the next key.
            For i As Integer = 1 To 5
                Application.DoEvents()
            Next
        Next
    End Sub

    ''' <summary>Opens the Yes/No list of a component's Excluded cell, as a click does, and chooses.</summary>
    Private Sub Choose(ByVal sComponent As String, ByVal sChoice As String)
        Activate("Excluded", sComponent)
        ' EnterEditMode opens the Yes/No list of the Excluded cell; the first ComboBox among the
        ' grid's child controls is taken to be that list.
        Grid(frm).PerformAction(UltraGridAction.EnterEditMode)
        Dim cboList As ComboBox = Grid(frm).Controls.OfType(Of ComboBox)().First()
        ' Setting the item and then closing the drop-down commits the choice as a mouse pick
        ' would, and the loop below lets the rebuild run.
        cboList.SelectedItem = sChoice
        cboList.DroppedDown = False
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    Private Function Layers() As Integer
        ' Each drawn curve is one layer of the composite chart, so this counts the curves shown.
        Return Find(Of UltraChart)(frm, "chtMain").CompositeChart.ChartLayers.Count
    End Function

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub NoValidColumn_HidesChartAndTableAndSaysSo(ByVal sControl As String)
        ' The file has no valid column, so both chart and table are expected hidden and the error
        ' label shown in their place.
        frm = Open(sControl, "nocolumn.fsh")
        Assert.False(Find(Of UltraChart)(frm, "chtMain").Visible)
        Assert.False(Grid(frm).Visible)
        Dim lblError As Label = Find(Of Label)(frm, "lblError")
        Assert.True(lblError.Visible)
        Assert.Equal("No Valid Columns Were Found", lblError.Text)
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub SimulationNotRun_SaysSoAndShowsNoReport(ByVal sControl As String)
        ' Only modal forms are closed; the "No Report Data" message must be the last dialog seen,
        ' so others may come before it.
        Dim oSeen As List(Of String) = Dialogs(Sub() frm = Open(sControl, "notrun.fsh"), Sub(f) If f.Modal Then f.Close())
        Assert.Equal("No Report Data", oSeen.Last())
        Assert.False(Find(Of UltraChart)(frm, "chtMain").Visible)
        Assert.False(Grid(frm).Visible)
    End Sub

    <Theory, InlineData("ChromRep", "chrom.fsh", "B2", "A", 7), InlineData("ChromRepIonX", "ionx2.fsh", "X2", "Na", 3)>
    Public Sub ChooseColumn_RebuildsTheReportForIt(ByVal sControl As String, ByVal sFile As String, ByVal sColumn As String, ByVal sFirst As String, ByVal dPeak As Double)
        frm = Open(sControl, sFile)
        ' Choosing a column in cboMain rebuilds the report, and the host log must name the chosen
        ' column block.
        Dim sLog As String = HostLog(Sub() Find(Of ComboBox)(frm, "cboMain").SelectedItem = sColumn)
        Assert.Contains("Column block = " & sColumn, sLog)
        ' The first peak of the first component moves to the new column's time, for example 7
        ' minutes for B2 where the sample's first column gives 5.
        Assert.Equal(dPeak, CDbl(Cell(frm, "Peak 1 time (min)", sFirst)), 2)
        Assert.True(Grid(frm).Visible)
    End Sub

    ' Mono's ComboBox announces a selection change when the outlet is taken out of the stream list.
    <Theory, InlineData("ChromRep", "chrom.fsh", "S5", "B2"), InlineData("ChromRepIonX", "ionx2.fsh", "S5", "X2")>
    Public Sub ChooseColumnAfterAnotherInlet_RebuildsOnceWithThatInlet(ByVal sControl As String, ByVal sFile As String, ByVal sInlet As String, ByVal sColumn As String)
        frm = Open(sControl, sFile)
        ' The inlet is changed first and not logged, so only the column change below is measured.
        Find(Of ComboBox)(frm, "cboStream").SelectedItem = sInlet
        Dim sLog As String = HostLog(Sub() Find(Of ComboBox)(frm, "cboMain").SelectedItem = sColumn)
        ' Splitting on the marker and skipping the text before its first match leaves one piece
        ' per rebuild, so Single demands exactly one rebuild, which the extra selection change
        ' from the stream list would double.
        Assert.Single(Split(sLog, "Column block = ").Skip(1))
        ' The rebuild must use the inlet chosen before the column change, not revert to the
        ' default.
        Assert.Contains("Input stream = " & sInlet, sLog)
        Assert.True(Grid(frm).Visible)
    End Sub

    <Theory, InlineData("ChromRep", "S5", "Total material in (g)", "A"), InlineData("ChromRepIonX", "S3", "Total material in (eq)", "Na")>
    Public Sub ChooseInlet_RebuildsTheReportWithIt(ByVal sControl As String, ByVal sInlet As String, ByVal sLabel As String, ByVal sFirst As String)
        frm = Open(sControl, Sample(sControl))
        ' The Total material in cell is kept to show that the new inlet changed the computed
        ' values.
        Dim sBefore As String = Cell(frm, sLabel, sFirst)
        Dim sLog As String = HostLog(Sub() Find(Of ComboBox)(frm, "cboStream").SelectedItem = sInlet)
        Assert.Contains("Input stream = " & sInlet, sLog)
        Assert.NotEqual(sBefore, Cell(frm, sLabel, sFirst))
    End Sub

    <Theory, InlineData("ChromRep", "A"), InlineData("ChromRepIonX", "Na")>
    Public Sub EditPurity_WritesItBackAndRecomputesTheCuts(ByVal sControl As String, ByVal sFirst As String)
        frm = Open(sControl, Sample(sControl))
        Dim sStart As String = Cell(frm, "Pure 1 start (min)", sFirst)
        Activate("Required purity (%)", sFirst)
        ' "80" then Enter commits the edit, and the value must be written back to the host for
        ' that component.
        Dim sLog As String = HostLog(Sub() Type("80" & vbCr))
        Assert.Contains("ReportPurity(" & sFirst & ").Value = 80", sLog)
        ' H has no column in the table, so no purity may be written back for it.
        Assert.DoesNotContain("ReportPurity(H)", sLog)
        Assert.Equal(80, CDbl(Cell(frm, "Required purity (%)", sFirst)))
        ' The new purity must move the pure cut, so the start time read before has to change.
        Assert.NotEqual(sStart, Cell(frm, "Pure 1 start (min)", sFirst))
    End Sub

    <Theory, InlineData("ChromRep", "A"), InlineData("ChromRepIonX", "Na")>
    Public Sub EditPurity_OutOfRangeOrText_IsRefusedAndTheOldValueComesBack(ByVal sControl As String, ByVal sFirst As String)
        frm = Open(sControl, Sample(sControl))
        ' 150 lies above the purity range and abc is no number; each must raise one dialog
        ' captioned Purity, write nothing to the host and bring back the sample's 95.
        For Each sEntry As String In {"150", "abc"}
            Activate("Required purity (%)", sFirst)
            Dim oSeen As List(Of String) = Nothing
            ' Dialogs runs inside HostLog so the message box and any host write caused by the same
            ' keys are both caught.
            Dim sLog As String = HostLog(Sub() oSeen = Dialogs(Sub() Type(sEntry & vbCr)))
            Assert.Equal({"Purity"}, oSeen)
            Assert.DoesNotContain("ReportPurity", sLog)
            Assert.Equal(95, CDbl(Cell(frm, "Required purity (%)", sFirst)))
        Next
    End Sub

    <Theory, InlineData("ChromRep", "A"), InlineData("ChromRepIonX", "Na")>
    Public Sub ExcludeAndInclude_WritesItBackAndRebuildsWithoutIt(ByVal sControl As String, ByVal sFirst As String)
        frm = Open(sControl, Sample(sControl))
        ' The layer count before excluding gives the baseline for both checks below.
        Dim iLayers As Integer = Layers()
        Dim sLog As String = HostLog(Sub() Choose(sFirst, "Yes"))
        Assert.Contains("ReportExComp(" & sFirst & ").Value = True", sLog)
        ' Excluding a component removes its curve, one layer fewer; including it again restores
        ' the count.
        Assert.Equal(iLayers - 1, Layers())
        Assert.Equal("Yes", Cell(frm, "Excluded", sFirst))
        ' An excluded component shows an empty purity cell, and including it again brings back 95.
        Assert.Equal("", Cell(frm, "Required purity (%)", sFirst))
        sLog = HostLog(Sub() Choose(sFirst, "No"))
        Assert.Contains("ReportExComp(" & sFirst & ").Value = False", sLog)
        Assert.Equal(iLayers, Layers())
        Assert.Equal(95, CDbl(Cell(frm, "Required purity (%)", sFirst)))
    End Sub

    <Theory, InlineData("ChromRep"), InlineData("ChromRepIonX")>
    Public Sub ExcludeTheLastIncludedComponent_IsRefused(ByVal sControl As String)
        frm = Open(sControl, Sample(sControl))
        Dim oNames As List(Of String) = Components(frm)
        ' Take(Count - 1) excludes all but the last component, leaving one curve drawn.
        For Each sName As String In oNames.Take(oNames.Count - 1)
            Choose(sName, "Yes")
        Next
        Dim sLast As String = oNames.Last()
        Dim oSeen As List(Of String) = Nothing
        ' Excluding the last included component is refused with one message, nothing is written to
        ' the host, the cell stays No and one layer remains.
        Dim sLog As String = HostLog(Sub() oSeen = Dialogs(Sub() Choose(sLast, "Yes")))
        Assert.Equal({"Excluded Component"}, oSeen)
        Assert.DoesNotContain("ReportExComp", sLog)
        Assert.Equal("No", Cell(frm, "Excluded", sLast))
        Assert.Equal(1, Layers())
    End Sub

    <Theory, InlineData("ChromRep", "B"), InlineData("ChromRepIonX", "K")>
    Public Sub TableKeys_TypingStartsTheEditEnterCommitsDoubleClickEdits(ByVal sControl As String, ByVal sSecond As String)
        frm = Open(sControl, Sample(sControl))
        Activate("Required purity (%)", sSecond)
        ' One digit typed into a cell that is not being edited starts the edit with that digit as
        ' its text.
        Type("8")
        Dim oCell As UltraGridCell = CellOf(frm, "Required purity (%)", sSecond)
        Assert.True(oCell.IsInEditMode)
        Assert.Equal("8", oCell.Text)
        ' The 5 is appended to the 8 already in the editor, so Enter commits 85.
        Dim sLog As String = HostLog(Sub() Type("5" & vbCr))
        Assert.Contains("ReportPurity(" & sSecond & ").Value = 85", sLog)

        Dim oView As DataGridView = Activate("Pure 1 start (min)", sSecond)
        ' Pure 1 start is a computed value, so a double click must not open an edit there, while
        ' on the purity cell below it must.
        DoubleClick(oView)
        Assert.False(CellOf(frm, "Pure 1 start (min)", sSecond).IsInEditMode)
        oView = Activate("Required purity (%)", sSecond)
        DoubleClick(oView)
        Assert.True(CellOf(frm, "Required purity (%)", sSecond).IsInEditMode)
    End Sub

    ''' <summary>A double click of the left mouse button in the middle of the active cell.</summary>
    Private Shared Sub DoubleClick(ByVal oView As DataGridView)
        ' The display rectangle is in the view's client coordinates, which mouse messages expect.
        Dim oBox As Drawing.Rectangle = oView.GetCellDisplayRectangle(oView.CurrentCell.ColumnIndex, oView.CurrentCell.RowIndex, False)
        ' The mouse position packs y into the high 16 bits and x into the low 16; a box at left
        ' 100, top 40, 80 wide, 20 high gives x 140, y 50, so (50 << 16) Or 140.
        Dim oAt As New IntPtr((oBox.Top + oBox.Height \ 2) << 16 Or (oBox.Left + oBox.Width \ 2))
        ' Windows sends a double click as down, up, double-click, up: the second press arrives as
        ' &H203 instead of a second &H201.
        For Each iMsg As Integer In {&H201, &H202, &H203, &H202}
            ' wParam 1 marks the left button held for the press messages and 0 for the releases.
            oView.WindowTarget.OnMessage(Message.Create(oView.Handle, iMsg, New IntPtr(If(iMsg = &H202, 0, 1)), oAt))
        Next
        Application.DoEvents()
    End Sub

End Class
