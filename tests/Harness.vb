Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Opens a report control in a host window as the start program does, and acts and reads as its
''' user does: child controls found by name, table cells by their row label, the host's requests
''' from its standard output, modal dialogs answered while they are open.
''' </summary>
Public Module Harness

    ''' <summary>The host window of a report opened on a flowsheet of tests/data or the samples.</summary>
    Public Function Open(ByVal sControl As String, ByVal sFile As String) As Form
        Dim sPath As String = Path.Combine("data", sFile)
        If Not File.Exists(sPath) Then sPath = Path.Combine("samples", sFile)
        Return SimHost.Program.OpenReport(sControl, sPath)
    End Function

    ''' <summary>The sample flowsheet of a control.</summary>
    Public Function Sample(ByVal sControl As String) As String
        Return If(sControl = "ChromRep", "chrom.fsh", "ionx.fsh")
    End Function

    Public Function Find(Of T As Class)(ByVal oRoot As Control, ByVal sName As String) As T
        Return TryCast(oRoot.Controls.Find(sName, True)(0), T)
    End Function

    Public Function Grid(ByVal frm As Form) As UltraGrid
        Return Find(Of UltraGrid)(frm, "grdMain")
    End Function

    ''' <summary>The text of the table cell in the row labelled sLabel and the component's column.</summary>
    Public Function Cell(ByVal frm As Form, ByVal sLabel As String, ByVal sComponent As String) As String
        Return CellOf(frm, sLabel, sComponent).Text
    End Function

    Public Function CellOf(ByVal frm As Form, ByVal sLabel As String, ByVal sComponent As String) As UltraGridCell
        Dim oRows() As UltraGridRow = Grid(frm).Rows.All
        For Each oRow As UltraGridRow In oRows
            If oRow.Cells(0).Text = sLabel Then
                For iCol As Integer = 1 To oRow.Cells.Length - 1
                    If oRows(0).Cells(iCol).Text = sComponent Then Return oRow.Cells(iCol)
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The component names heading the table's columns.</summary>
    Public Function Components(ByVal frm As Form) As List(Of String)
        Dim oNames As New List(Of String)
        For Each oCell As UltraGridCell In Grid(frm).Rows(0).Cells
            If oCell.Column.Index > 0 Then oNames.Add(oCell.Text)
        Next
        Return oNames
    End Function

    ''' <summary>What the host was asked while the action ran, one request a line.</summary>
    Public Function HostLog(ByVal action As Action) As String
        Dim oOld As TextWriter = Console.Out
        Dim oLog As New StringWriter
        Console.SetOut(oLog)
        Try
            action()
            Application.DoEvents()
        Finally
            Console.SetOut(oOld)
        End Try
        Return oLog.ToString()
    End Function

    ''' <summary>
    ''' Runs the action; each modal dialog it opens is handed to answer (or closed) and its caption
    ''' kept. Gives the captions in order.
    ''' </summary>
    Public Function Dialogs(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim oSeen As New List(Of String)
        Dim oOpen As New List(Of Form)
        For Each f As Form In Application.OpenForms
            oOpen.Add(f)
        Next
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                         If Not oOpen.Contains(f) AndAlso f.Visible Then
                                             oOpen.Add(f)
                                             oSeen.Add(f.Text)
                                             If answer Is Nothing Then f.Close() Else answer(f)
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            action()
            Application.DoEvents()
        End Using
        Return oSeen
    End Function

End Module

''' <summary>A test of a report opened in a host window, which is closed after the test.</summary>
Public MustInherit Class ReportTest
    Implements IDisposable

    Protected frm As Form

    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then frm.Dispose()
    End Sub
End Class
