' Lays out grdMain as a report sheet that is filled cell by cell. PresetGrid freezes the leading
' rows and columns and hides the headers. The Decorate helpers then write text into the cell at a
' row/column cursor held in iRow and iCol. Their NextRow and NextColumn forms move that cursor
' before writing. ResetRowIndex and ResetColumnIndex return the cursor to zero, and ResizeGrid
' fits the column widths to the cell text.
Option Explicit On

Imports System.Drawing.Color
Imports System.Windows.Forms

Imports ChromShared.SharedFunctions
Imports ChromShared.Enumerations

Imports Infragistics.Win


Imports ChromShared.DSTCommon

Imports System.Environment



Partial Public Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl


#Region "Variables Defination -------------------------------------------------------"
#End Region


#Region "Subroutine/Function Decelaration -------------------------------------------"

    Private Sub PresetGrid(ByVal iFixedRows As Integer, ByVal iFixedCols As Integer)

        With grdMain

            Dim iRow As Integer
            ' Rows 0 to iFixedRows-1 are frozen, so these rows must already exist in the grid or
            ' the index fails. A count of zero freezes none.
            For iRow = 0 To iFixedRows - 1
                .Rows(iRow).Fixed = True
            Next

            .DisplayLayout.UseFixedHeaders = True


            Dim iCol As Integer
            For iCol = 0 To .DisplayLayout.Bands(0).Columns.Count - 1

                ' Columns left of iFixedCols get fixed headers and the system control colours, so
                ' they stay in view as row labels.
                If iCol < iFixedCols Then
                    .DisplayLayout.Bands(0).Columns(iCol).Header.Fixed = True
                    .DisplayLayout.Bands(0).Columns(iCol).CellAppearance.BackColor = SystemColors.Control
                    .DisplayLayout.Bands(0).Columns(iCol).CellAppearance.ForeColor = SystemColors.ControlText
                End If

            Next

            .DisplayLayout.Override.CellClickAction = UltraWinGrid.CellClickAction.CellSelect
            .DisplayLayout.Override.RowSelectors = DefaultableBoolean.False
            ' Column headers are hidden, so any heading text has to be written into the fixed rows
            ' as ordinary cells.
            .DisplayLayout.Bands(0).ColHeadersVisible = False

        End With
    End Sub


    Private Sub DecorateCurrentCells(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As HAlign)
        ' Writes at the cursor without moving it, unlike the NextRow and NextColumn forms.
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, position)
    End Sub

    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal position As HAlign)
        ' The row index is raised before writing, so after ResetRowIndex the first call fills row
        ' 1, not row 0. For example, three calls after a reset fill rows 1, 2 and 3.
        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, position)
    End Sub

    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As HAlign)
        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, position)
    End Sub

    Private Sub DecorateCellsForNextRow(ByVal strText As String, ByVal bBackColor As Boolean, ByVal bReadOnly As Boolean, ByVal position As HAlign)
        IncreaseRowIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, bBackColor, bReadOnly, position)
    End Sub


    Private Sub DecorateCellsForNextColumn(ByVal strText As String, ByVal position As HAlign)
        ' Uses the same pre-increment as the row forms, so after ResetColumnIndex the first call
        ' writes to column 1.
        IncreaseColumnIndex()
        DecorateCells(grdMain.Rows(iRow).Cells(iCol), strText, position)
    End Sub

    Private Sub DecorateCellsForNextColumn(ByVal strText As String, ByVal bBackColor As Boolean, ByVal position As HAlign)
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


    Private Sub DecorateCells(ByVal cell As UltraWinGrid.UltraGridCell, ByVal value As String, ByVal position As HAlign)
        With cell

            .Value = value
            .Appearance.TextHAlign = position

        End With
    End Sub

    Private Sub DecorateCells(ByVal cell As UltraWinGrid.UltraGridCell, ByVal value As String, ByVal bBackColor As Boolean, ByVal position As HAlign)

        ' A coloured cell is also disabled, so the user can't select or edit it. False leaves both
        ' appearance and activation as they were.
        If bBackColor Then
            cell.Appearance.ForeColor = SystemColors.ControlText
            cell.Appearance.BackColor = SystemColors.Control
            cell.Activation = UltraWinGrid.Activation.Disabled
        End If

        ' Value and alignment are always set last, by the three-argument overload that every
        ' overload shares.
        DecorateCells(cell, value, position)

    End Sub

    ''' <summary>
    ''' Unlike the four-argument overload, colouring does not disable the cell. A True bReadOnly
    ''' sets NoEdit instead.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As UltraWinGrid.UltraGridCell, ByVal value As String, ByVal bBackColor As Boolean, ByVal bReadOnly As Boolean, ByVal position As HAlign)

        If bBackColor Then
            cell.Appearance.ForeColor = SystemColors.ControlText
            cell.Appearance.BackColor = SystemColors.Control
        End If

        If bReadOnly Then
            cell.Activation = UltraWinGrid.Activation.NoEdit
        End If

        DecorateCells(cell, value, position)

    End Sub

    Private Sub ResizeGrid()
        With grdMain.DisplayLayout.Bands(0)
            Dim col As UltraWinGrid.UltraGridColumn
            For Each col In .Columns
                ' Each width is measured over the visible rows only, so longer text in rows
                ' scrolled out of view can still be clipped.
                col.Width = col.CalculateAutoResizeWidth(UltraWinGrid.PerformAutoSizeType.VisibleRows, False)
            Next
        End With
    End Sub


#End Region



End Class
