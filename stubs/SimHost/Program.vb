' A plain stand-in for the process simulator host: its start program. It opens a report control
' on a flowsheet file as the host would, in a window of its own:
'     SimHost.exe ChromRep|ChromRepIonX FLOWSHEET
' and writes each request the control makes of the host to standard output, one line each.

Public Module Program

    <STAThread()> _
    Sub Main(ByVal args() As String)
        If args.Length <> 2 OrElse (args(0) <> "ChromRep" And args(0) <> "ChromRepIonX") Then
            Console.Error.WriteLine("usage: SimHost.exe ChromRep|ChromRepIonX FLOWSHEET")
            Environment.Exit(2)
        End If
        Dim oOut As New StreamWriter(Console.OpenStandardOutput())
        oOut.AutoFlush = True
        Console.SetOut(oOut)
        Application.Run(OpenReport(args(0), args(1)))
    End Sub

    ''' <summary>
    ''' Shows a host window holding a new report control of the named kind, hands the control the
    ''' window's handle and then the context of the flowsheet file, as the simulator does.
    ''' </summary>
    Public Function OpenReport(ByVal sControl As String, ByVal sFile As String) As Form
        Dim oReport As Object
        If sControl = "ChromRep" Then oReport = New ChromRep.ChromRep Else oReport = New ChromRep.ChromRepIonX
        Dim frmHost As New Form
        oReport.Dock = DockStyle.Fill
        frmHost.Controls.Add(oReport)
        ' Windows asks the focused window for help on F1 (WM_HELP); Mono does not, so the host
        ' window asks its report as Windows would.
        frmHost.KeyPreview = True
        AddHandler frmHost.KeyDown, _
            Sub(sender As Object, e As KeyEventArgs)
                If e.KeyCode = Keys.F1 Then GetType(Control).GetMethod("OnHelpRequested", _
                    Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oReport, New Object() {New HelpEventArgs(Cursor.Position)})
            End Sub
        frmHost.Show()
        oReport.OCXhWnd = frmHost.Handle.ToInt32()
        oReport.ControlContext = HostContext.FromFile(sFile)
        Return frmHost
    End Function

End Module
