' Fills a report for the unit selected in cboMain: Display finds the stream feeding that unit and
' the stream leaving it, works out the simulated time window, then calls GetData, BuildPlot and
' BuildReport. The grid helpers below write cells through a shared cursor held in iRow and iCol.
' The ResetRowIndex, ResetColumnIndex and Increase helpers move that cursor, and each
' DecorateCells overload styles the cell it points at. PresetGrid fixes header rows and columns,
' and ResizeGrid fits column widths. Option Compare Text makes every Like and string comparison
' here case-insensitive.
Option Compare Text

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Imports Infragistics

Partial Public Class ChromRep
    Inherits System.Windows.Forms.UserControl

    Private Sub Display()
        Dim oStream As Object
        Dim bInChecked, bOutChecked As Boolean
        Dim dStartTime As Double
        Dim dStopTime As Double
        Dim i As Integer
        Dim sVersion As Object
        Dim sVersion1 As String
        Dim sVersion2 As String
        Dim regKey As RegistryKey
        Dim bWasUpdate As Boolean

        ' With no unit in the combo there is nothing to report on, so nothing is changed.
        If cboMain.Items.Count = 0 Then Exit Sub

        ' Only the first two dot-separated parts of the application version pick the registry key,
        ' so every build sharing them reads the same preferences.
        sVersion = Split(oApp.Version, ".")
        sVersion1 = sVersion(0)
        sVersion2 = sVersion(1)
        regKey = Registry.CurrentUser.OpenSubKey("Software\BelneLia\AMSystem\" + sVersion1 + "." + sVersion2 + "\Settings\Preferences", False)
        If (regKey IsNot Nothing) Then
            lSigFigs = regKey.GetValue("SigFig")
            regKey.Close()
        Else
            ' A missing key gets a value below 1, so the check below sets the default of 6
            ' significant figures; a stored value below 1 also falls back to 6.
            lSigFigs = -999999
        End If
        If lSigFigs < 1 Then
            lSigFigs = 6
        End If

        ' Streams are resolved again only when the unit or the stream selection has changed;
        ' otherwise the existing plot data is reused and only the report is rebuilt.
        If sColumnIndex <> cboMain.Text Or sStreamIndex <> VB6.GetItemString(cboStream, cboStream.SelectedIndex) Then
            bInChecked = False
            bOutChecked = False

            ' Once an inlet is known, the user's stream choice in cboStream is taken. On the first
            ' pass the first stream whose output end connects to the unit is used and selected in
            ' the combo instead.
            If oStrmIn IsNot Nothing Then
                oStrmIn = oFlow.Streams(VB6.GetItemString(cboStream, cboStream.SelectedIndex))
                oStrmIn.UpdateVariables()
                bInChecked = True
                sStreamIndex = VB6.GetItemString(cboStream, cboStream.SelectedIndex)
            Else
                For Each oStream In oFlow.Streams
                    If Not bInChecked Then
                        If oStream.OutputConnected Then
                            ' Like treats the combo text as a pattern, so wildcard characters in a
                            ' path would match more than one name.
                            If oStream.OutputBlockPort.Parent.GetPath Like VB6.GetItemString(cboMain, cboMain.SelectedIndex) Then
                                oStrmIn = oStream
                                sStreamIndex = oStream.GetPath
                                ' Combo indexes are zero-based, hence i - 1 throughout.
                                For i = 1 To cboStream.Items.Count
                                    If VB6.GetItemString(cboStream, i - 1) Like sStreamIndex Then
                                        cboStream.SelectedIndex = i - 1
                                        cboStream.SelectionLength = 0
                                        Exit For
                                    End If
                                Next
                                oStrmIn.UpdateVariables()
                                bInChecked = True
                            End If
                        End If
                    End If
                Next
            End If

            ' The first stream whose input end connects to the unit is the outlet. It is removed
            ' from cboStream so it can't be picked as the inlet.
            For Each oStream In oFlow.Streams
                If Not bOutChecked Then
                    If oStream.InputConnected Then
                        If oStream.InputBlockPort.Parent.GetPath Like VB6.GetItemString(cboMain, cboMain.SelectedIndex) Then
                            oStrmOut = oStream
                            oStrmOut.UpdateVariables()
                            bOutChecked = True
                            For i = 1 To cboStream.Items.Count
                                If VB6.GetItemString(cboStream, i - 1) Like oStrmOut.GetPath Then
                                    ' Mono raises SelectedIndexChanged on a removal: bUpdate keeps it
                                    ' from redisplaying in the middle of this display.
                                    bWasUpdate = bUpdate
                                    bUpdate = True
                                    cboStream.Items.RemoveAt(i - 1)
                                    bUpdate = bWasUpdate
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' Without both an inlet and an outlet nothing is fetched and sColumnIndex keeps its
            ' old value, so the next call tries again.
            If bInChecked And bOutChecked Then
                Cursor = Cursors.WaitCursor
                sColumnIndex = cboMain.Text

                ' Cyclic runs report the last cycle, clamped at 0: time 500 with cycle 120 gives
                ' 380 to 500, and time 100 gives 0 to 100. Continuous and batch runs start at 0.
                ' The simulated strategies use the cyclic rule, and any other strategy keeps the
                ' default start of 0.
                dStopTime = oSim.Time
                If oFlow.Global.Cyclic.Value Then
                    If (dStopTime - oFlow.Global.Cycle_Time.Value) >= 0 Then
                        dStartTime = dStopTime - oFlow.Global.Cycle_Time.Value
                    Else
                        dStartTime = 0
                    End If
                Else
                    If (oFlow.Global.Simulation_Strategy.Value Like "continuous") Or (oFlow.Global.Simulation_Strategy.Value Like "batch*") Then
                        dStartTime = 0
                    ElseIf oFlow.Global.Simulation_Strategy.Value Like "simulated*" Then
                        If (dStopTime - oFlow.Global.Cycle_Time.Value) >= 0 Then
                            dStartTime = dStopTime - oFlow.Global.Cycle_Time.Value
                        Else
                            dStartTime = 0
                        End If
                    End If
                End If

                ' A stop time no later than the start, such as time 0, means nothing has been
                ' simulated, so the chart and grid are hidden.
                If dStopTime <= dStartTime Then
                    MsgBox("The simulation has not been run!" + vbCrLf + vbCrLf + "Please run before opening.", vbExclamation + vbOKOnly, "No Report Data")
                    chtMain.Visible = False
                    grdMain.Visible = False
                    Cursor = Cursors.Default
                    Exit Sub
                Else
                    oApp.MSG("Start time: " & dStartTime & ", End time: " & dStopTime)
                    ' When GetData fails, the plot and report are left as they were. Zoom is
                    ' cleared before plotting, and bIsPlotted records whether BuildPlot succeeded
                    ' so that later calls know a report can be rebuilt.
                    If GetData(dStartTime, dStopTime) Then
                        If bIsZoomed = True Then
                            bIsZoomed = False
                        End If
                        bIsPlotted = BuildPlot()
                        Call BuildReport()


                    End If
                    Cursor = Cursors.Default
                End If
            End If

        Else
            If bIsPlotted = True Then
                Call BuildReport()

            End If


        End If

    End Sub

    Public Sub PressKey(ByVal keyCode As Byte)
        ' Sends a key down and then a key up, both flagged as an extended key.
        ' Where user32 does not exist (Mono), the grid has already started the edit with the key.
        On Error Resume Next
        keybd_event(keyCode, &H45, 1, 0)
        keybd_event(keyCode, &H45, 3, 0)
    End Sub

    ''' <summary>
    ''' Builds a table of iColCount string columns and iRowCount blank rows. Columns added with an
    ''' empty name get default names from DataTable.
    ''' </summary>
    Private Function GetUnderlyingDatatable(ByVal iRowCount As Integer, ByVal iColCount As Integer) As DataTable

        Dim dt As New DataTable

        For i As Integer = 0 To iColCount - 1
            dt.Columns.Add("", GetType(String))
        Next

        For j As Integer = 0 To iRowCount - 1
            Dim dr As DataRow = dt.NewRow()
            dt.Rows.Add(dr)
        Next

        Return dt

    End Function

  ''' <summary>
  ''' F1 on the control opens context help for the topic in lHelpID.
  ''' </summary>
  Private Sub F1_overall(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
    ControlContext.Application.Simulation.ShowContextHelp("chmref", lHelpID)
  End Sub

  ''' <summary>
  ''' The grid must already hold at least iFixedRows rows. The first iFixedRows rows and iFixedCols
  ''' columns are fixed, and those columns are greyed like labels. Column headers are hidden.
  ''' </summary>
  Private Sub PresetGrid(ByVal iFixedRows As Integer, ByVal iFixedCols As Integer)

    With Me.grdMain

      For i As Integer = 0 To iFixedRows - 1

        .Rows(i).Fixed = True

      Next

      .DisplayLayout.UseFixedHeaders = True


      For i As Integer = 0 To .DisplayLayout.Bands(0).Columns.Count - 1

        If i < iFixedCols Then
          .DisplayLayout.Bands(0).Columns(i).Header.Fixed = True
          .DisplayLayout.Bands(0).Columns(i).CellAppearance.BackColor = System.Drawing.SystemColors.Control
          .DisplayLayout.Bands(0).Columns(i).CellAppearance.ForeColor = System.Drawing.SystemColors.ControlText
        End If

      Next

      .DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
      .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

      .DisplayLayout.Bands(0).ColHeadersVisible = False

    End With

  End Sub

    ''' <summary>
    ''' Writes at the current cursor without moving it.
    ''' </summary>
    Private Sub DecorateCurrentCells(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As Win.HAlign)

        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, position)

    End Sub

    ''' <summary>
    ''' Every NextRow overload steps down before writing, so the cursor always points at the last
    ''' cell written. After ResetRowIndex the first call writes row 1, not row 0.
    ''' </summary>
    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal position As Win.HAlign)

        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, position)

    End Sub

    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As Win.HAlign)

        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, position)

    End Sub

    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal bBackColor As Boolean, ByVal bReadOnly As Boolean, ByVal position As Win.HAlign)

        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, bReadOnly, position)

    End Sub

    ''' <summary>
    ''' Steps one column right on the same row before writing.
    ''' </summary>
    Private Sub DecorateCellsForNextColumn(ByVal strText As String, ByVal position As Win.HAlign)

        IncreaseColumnIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, position)

    End Sub

    Private Sub DecorateCellsForNextColumn(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As Win.HAlign)

        IncreaseColumnIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, position)

    End Sub

    Private Sub ResetRowIndex()

        iRow = 0

    End Sub

    Private Sub ResetColumnIndex()

        iCol = 0

    End Sub

    Private Sub IncreaseRowIndex()

        iRow += 1

    End Sub

    Private Sub IncreaseColumnIndex()

        iCol += 1

    End Sub

    ''' <summary>
    ''' The base overload, which the other overloads finish with: it sets only the value and the
    ''' horizontal alignment.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As Win.UltraWinGrid.UltraGridCell, ByVal value As String, ByVal position As Win.HAlign)

        cell.Value = value
        cell.Appearance.TextHAlign = position

    End Sub

    ''' <summary>
    ''' Greyed cells here are also Disabled, so they can't be activated at all.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As Win.UltraWinGrid.UltraGridCell, ByVal value As String, ByVal bBackColor As Boolean, ByVal position As Win.HAlign)

        If bBackColor Then
            cell.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
            cell.Appearance.BackColor = System.Drawing.SystemColors.Control
            cell.Activation = Win.UltraWinGrid.Activation.Disabled
        End If

        DecorateCells(cell, value, position)

    End Sub

    ''' <summary>
    ''' Unlike the overload above, the grey colour and read-only state are separate choices here.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As Win.UltraWinGrid.UltraGridCell, ByVal value As String, ByVal bBackColor As Boolean, ByVal bReadOnly As Boolean, ByVal position As Win.HAlign)

        If bBackColor Then
            cell.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
            cell.Appearance.BackColor = System.Drawing.SystemColors.Control
        End If

        If bReadOnly Then
            ' A read-only cell can still be activated.
            cell.Activation = Win.UltraWinGrid.Activation.NoEdit
        End If

        DecorateCells(cell, value, position)

    End Sub

    ''' <summary>
    ''' Each column is sized to fit the rows currently visible, so rows scrolled out of view don't
    ''' affect the width.
    ''' </summary>
    Private Sub ResizeGrid()

        Dim col As Win.UltraWinGrid.UltraGridColumn

        With Me.grdMain.DisplayLayout.Bands(0).Columns.GetEnumerator
            While .MoveNext()
                col = .Current
                col.Width = col.CalculateAutoResizeWidth(Win.UltraWinGrid.PerformAutoSizeType.VisibleRows, False)
            End While
        End With

    End Sub

End Class
