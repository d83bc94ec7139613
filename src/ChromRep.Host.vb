' Hosts a chromatography report as a Windows Forms user control that reads results from a
' flowsheet of simulation blocks and streams. Setting ControlContext resolves the application,
' simulation and flowsheet and then runs StartUp through UserControl_Show, so that property must
' be set before any report can be built. StartUp lists the matching blocks and streams, selects a
' column and calls Display. Units and numeric settings are loaded from the current user's registry
' key at initialization and written back at termination. Option Compare Text makes every string
' comparison and Like match here case-insensitive.
Option Compare Text

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ChromShared

Partial Public Class ChromRep
    Inherits System.Windows.Forms.UserControl

    Private WithEvents chtMain As Infragistics.Win.UltraWinChart.UltraChart

    ' unit op information
    ' column values
    ' graph default options
    ' options
    'property vars

    Public Property ControlContext() As Object
        Get
            ControlContext = m_ControlContext
        End Get
        Set(ByVal value As Object)
            ' Setting Nothing clears the three object references, but any other value must expose
            ' Application.Simulation.Flowsheet, because StartUp walks oFlow straight away.
            m_ControlContext = value
            If m_ControlContext Is Nothing Then
                oApp = Nothing
                oSim = Nothing
                oFlow = Nothing
            Else
                oApp = m_ControlContext.Application
                oSim = oApp.Simulation
                oFlow = oSim.Flowsheet
                UserControl_Show()
            End If
        End Set
    End Property

    Public Property OCXhWnd() As Integer
        Get
            OCXhWnd = mOCXhWnd
        End Get
        Set(ByVal value As Integer)
            ' The handle is stored and the window it names gets the report caption.
            mOCXhWnd = value
            SetWindowText(value, "Chromatography Report")
        End Set
    End Property

    ' This is executed when user control is initialized
    Private Sub UserControl_Initialize()
        ' If the registry key is missing, OpenSubKey returns Nothing and each key.GetValue call
        ' fails and is skipped. keyValue then stays Nothing, which compares equal to "", so every
        ' setting takes its default.
        On Error Resume Next
        bUpdate = False
        bIsPlotted = False
        bIsSelecting = False
        bIsZoomed = False
        bPureEscape = False
        lNumComps = 0
        sColumnIndex = ""
        sStreamIndex = ""

        Dim keyValue As String
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(sRegKey, False)
        keyValue = key.GetValue("DispOrder")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            ' CInt rounds half to even, so a stored "2.5" becomes 2 and "2.6" becomes 3.
            lDispOrder = CInt(keyValue)
        Else
            lDispOrder = 3      'default 
        End If
        'retrive default values from registry
        keyValue = key.GetValue("TimeUnits")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            sTimeUnits = keyValue
        Else
            sTimeUnits = "min"      'default 
        End If

        keyValue = key.GetValue("ConcUnits")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            sConcUnits = keyValue
        Else
            sConcUnits = "g/l"      'default 
        End If

        keyValue = key.GetValue("MassUnits")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            sMassUnits = keyValue
        Else
            sMassUnits = "g"      'default 
        End If

        keyValue = key.GetValue("VolumeUnits")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            sVolUnits = keyValue
        Else
            sVolUnits = "l"      'default 
        End If

        keyValue = key.GetValue("FlowUnits")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            sFlowUnits = keyValue
        Else
            sFlowUnits = "l/min"      'default 
        End If
        keyValue = key.GetValue("ZeroConc")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            ' The numeric string is converted implicitly using the current culture; IsNumeric in
            ' the condition keeps non-numeric text from reaching this line.
            dZeroConc = keyValue
        Else
            dZeroConc = 0.0001
        End If
        keyValue = key.GetValue("SolTol")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            dSolTol = keyValue
        Else
            dSolTol = 0.00001
        End If
        keyValue = key.GetValue("MaxIter")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            lMaxIter = keyValue
        Else
            lMaxIter = 100
        End If
        keyValue = key.GetValue("SimpsonStrips")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            lNumIntStrips = keyValue
        Else
            lNumIntStrips = 100
        End If
        keyValue = key.GetValue("ViewRatio")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            dViewRatio = CDbl(keyValue)
        Else
            dViewRatio = -1.0 'default 
        End If
        keyValue = key.GetValue("IntPure")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then
            ' Only the text "true", in any case, gives True, so the "True" written by CStr at
            ' termination reads back correctly. Any other non-empty text gives False.
            bIntegralPurity = CBool(IIf(LCase(keyValue) = "true", True, False))
        Else
            bIntegralPurity = False 'default 
        End If
        keyValue = key.GetValue("Perturb")
        If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then
            dPerturb = keyValue
        Else
            dPerturb = 0.001      'default 
        End If
        key.Close()
    End Sub

    ' this is executed at showing user control
    Private Sub UserControl_Show()
        On Error Resume Next
        Application.DoEvents()
        StartUp()
    End Sub

    Private Sub UserControl_Terminate()
        On Error Resume Next
        ' save defaults to registry
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(sRegKey, True)
        If Not key Is Nothing Then
            key.SetValue("DispOrder", CStr(lDispOrder))
            key.SetValue("TimeUnits", sTimeUnits)
            key.SetValue("ConcUnits", sConcUnits)
            key.SetValue("MassUnits", sMassUnits)
            key.SetValue("VolumeUnits", sVolUnits)
            key.SetValue("FlowUnits", sFlowUnits)
            key.SetValue("ZeroConc", CStr(dZeroConc))
            key.SetValue("SolTol", CStr(dSolTol))
            key.SetValue("MaxIter", CStr(lMaxIter))
            key.SetValue("SimpsonStrips", CStr(lNumIntStrips))
            key.SetValue("ViewRatio", CStr(dViewRatio))
            key.SetValue("IntPure", CStr(bIntegralPurity))
            key.SetValue("Perturb", CStr(dPerturb))
            key.Close()
        End If
        oStrmIn = Nothing
        oStrmOut = Nothing
        oFlow = Nothing
        oSim = Nothing
        oApp = Nothing
    End Sub

    Private Sub ChromRep_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ' Resizing is skipped until the control has a window handle, and then the parent window is
        ' fitted instead of the control itself.
        If Me.Handle <> 0 Then FitOCXWin(GetParent(Me.Handle), 450, 558)
    End Sub

    Private Sub StartUp()
        ' bUpdate stays True while the lists are rebuilt and the selection is set. It is reset
        ' only at the end of the Try, so an exception leaves it True.
        bUpdate = True

        Try
            'build columnt list
            Dim vBlock As Object, i As Integer
            Dim vValidColumns As Object
            Dim vValidStreams As Object, vStream As Object
            ' sValidColumns holds Like patterns separated by "|". A block is added once, at its
            ' first matching pattern, which is why the inner loop exits after a match.
            vValidColumns = Split(sValidColumns, "|")
            cboMain.Items.Clear()
            For Each vBlock In oFlow.Blocks
                For i = LBound(vValidColumns) To UBound(vValidColumns)
                    If vBlock.TypeName Like vValidColumns(i) Then
                        cboMain.Items.Add(vBlock.GetPath)
                        Exit For
                    End If
                Next
            Next
            ' The combo count is kept as lNumColumns, and lNumStreams below is kept the same way,
            ' so later code can read the counts without the lists.
            lNumColumns = cboMain.Items.Count
            vValidStreams = Split(sValidStreams, "|")
            cboStream.Items.Clear()
            For Each vStream In oFlow.Streams
                For i = LBound(vValidStreams) To UBound(vValidStreams)
                    If vStream.TypeName Like vValidStreams(i) Then
                        cboStream.Items.Add(vStream.GetPath)
                        Exit For
                    End If
                Next
            Next
            lNumStreams = cboStream.Items.Count
            If lNumColumns > 0 Then
                lblError.Visible = False
                Dim bFound As Boolean
                bFound = False
                For i = 1 To cboMain.Items.Count
                    ' The context path is the Like pattern, so any wildcard characters in it match
                    ' more than one entry. Because the loop does not exit on a match, the last
                    ' matching column is the one selected.
                    If GetItemString(cboMain, i - 1) Like ControlContext.GetPath Then
                        bFound = True
                        cboMain.SelectedIndex = i - 1
                        cboMain.SelectionLength = 0
                    End If
                Next i
                ' When the hosting block is not among the listed columns, the first column is
                ' shown instead.
                If Not bFound Then cboMain.SelectedIndex = 0
                Display()
            Else
                ' With no matching column, the chart and grid are hidden and only the error label
                ' is shown; Display is not called.
                chtMain.Visible = False
                grdMain.Visible = False
                lblError.Visible = True
            End If
            bUpdate = False
        Catch ex As Exception
            DisplayError("StartUp")
        End Try
    End Sub

End Class
