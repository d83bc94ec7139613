Option Compare Text
Option Explicit On

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart
Imports ChromShared.General

Partial Public Class ChromRepIonX
	Inherits System.Windows.Forms.UserControl

	Private WithEvents chtMain As Infragistics.Win.UltraWinChart.UltraChart

#Region "Custom Control Interface"
	Public Property ControlContext() As Object
		Get
			ControlContext = m_ControlContext
		End Get
		Set(ByVal New_Context As Object)
			m_ControlContext = New_Context
			' A context of Nothing releases the three references and does not refresh the display.
			If m_ControlContext Is Nothing Then
				'Forms cleanup before exiting
				oApp = Nothing
				oSim = Nothing
				oFlow = Nothing
			Else
				' Each object comes from the one before it, so the application must be set before
				' the simulation, and the simulation before the flowsheet. StartUp runs only once
				' all three are set.
				oApp = m_ControlContext.Application
				oSim = oApp.Simulation
				oFlow = oSim.Flowsheet
				UserControl_Show()
			End If
		End Set
	End Property
#End Region

	''' <summary>
	''' These pattern lists are split on "|", so that character cannot appear inside a pattern.
	''' </summary>
	Private Const sValidColumns As String = "ionx_column|ionx_r_column"				'LikeOperator allows wild cards
	Private Const sValidStreams As String = "ionx_Material_Connection|ionx_r_Material_Connection"
	Private Const sNoKey As String = "[Key not found]"
	Private Const sErrorKey As String = "[Error]"
	Private Const sRegKey As String = "Software\BelneLia\Aspen Chromatography\34.0\ChromRepIonX\"

	'Managed unit module variables
	'Non-managed VB6 module variables

	Public Property OCXhWnd() As Integer
		Get
			OCXhWnd = mOCXhWnd
		End Get
		Set(ByVal nuVal As Integer)
			mOCXhWnd = nuVal
			' The window caption is set every time a handle is assigned.
			SetWindowText(OCXhWnd, "Chromatography Report")
		End Set
	End Property

	'  _____________________________________________________________
	'	Initialize user control.  Set module default values.
	'	Called once when custom control is first loaded
	'  _____________________________________________________________

	Private Sub UserControl_Initialize()

		On Error Resume Next

		bUpdate = False			'do not run when updating initial display
		bIsPlotted = False		'do not run key events when graph is not plotted
		bIsSelecting = False	'no special select behavior
		bIsZoomed = False		'graph is not zoomed
		bPureEscape = False		'not in purity table Escape key sequence

		lNumComps = 0			'no feed defined
		sColumnIndex = ""		'non-existent column
		sStreamIndex = ""		'non-existent feed

		Dim Key As RegistryKey
		Dim keyValue As String
		Key = Registry.CurrentUser.OpenSubKey(sRegKey, False)
		keyValue = CStr(Key.GetValue("DispOrder"))
		' A stored value is used only when it is neither marker string, is not empty and, for
		' numeric settings, passes IsNumeric. Otherwise the hard-coded default applies, so here
		' DispOrder falls back to 3 (absolute time).
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then lDispOrder = CInt(keyValue) Else lDispOrder = 3	'get desired column display order; absolute time (of day) by default
		keyValue = CStr(Key.GetValue("TimeUnits"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then sTimeUnits = keyValue Else sTimeUnits = "min"	'get desired time units
		keyValue = CStr(Key.GetValue("EqConcUnits"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then sConcUnits = keyValue Else sConcUnits = "eq/l"	'get desired display concentration units
		keyValue = CStr(Key.GetValue("EqUnits"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then sEqUnits = keyValue Else sEqUnits = "eq"	'get desired display moles equivalent units
		keyValue = CStr(Key.GetValue("VolumeUnits"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then sVolUnits = keyValue Else sVolUnits = "l"	'get desired display volume units
		keyValue = CStr(Key.GetValue("FlowUnits"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then sFlowUnits = keyValue Else sFlowUnits = "l/min"	'get desired display volumetric flow units
		keyValue = CStr(Key.GetValue("ZeroConc"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then dZeroConc = CDbl(keyValue) Else dZeroConc = 0.0001	'get zero concentration boundary or use default
		keyValue = CStr(Key.GetValue("SolTol"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then dSolTol = CDbl(keyValue) Else dSolTol = 0.00001	'solver tolerance or use default
		keyValue = CStr(Key.GetValue("MaxIter"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then lMaxIter = CInt(keyValue) Else lMaxIter = 100	'solver max iterations or use default
		keyValue = CStr(Key.GetValue("SimpsonStrips"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then lNumIntStrips = CInt(keyValue) Else lNumIntStrips = 100	'solver number of integration strips for Simpson's rule or use default
		keyValue = CStr(Key.GetValue("ViewRatio"))
		' -1 marks that no view ratio was saved; it is not a usable ratio.
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then dViewRatio = CDbl(keyValue) Else dViewRatio = -1	'get view ratio using -1 as an invalid default
		keyValue = CStr(Key.GetValue("IntPure"))
		' Only the text "true", in any case, gives True. Values such as "1" or "yes" give False.
		' Terminate writes CStr(True) as "True", which reads back correctly.
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" Then bIntegralPurity = CBool(IIf(LCase(keyValue) = "true", True, False)) Else bIntegralPurity = False	'get integral purity calc
		keyValue = CStr(Key.GetValue("Perturb"))
		If keyValue <> sNoKey And keyValue <> sErrorKey And keyValue <> "" And IsNumeric(keyValue) Then dPerturb = CDbl(keyValue) Else dPerturb = 0.001	'solver perturbation or use default
		Key.Close()

	End Sub

	'  _____________________________________________________________
	'	Starts up each instance of this OCX control
	'	Shows user control
	'  _____________________________________________________________

	Private Sub UserControl_Show()

		On Error Resume Next

		' Pending window messages are processed before the combos are filled and the data
		' displayed.
		System.Windows.Forms.Application.DoEvents()
		StartUp()

	End Sub

	'  _____________________________________________________________
	'	Shutdown for this OCX ocntrol
	'  _____________________________________________________________

	Private Sub UserControl_Terminate()

		On Error Resume Next

		Dim Key As RegistryKey

		' This opens the key for writing. OpenSubKey returns Nothing for a missing key rather than
		' creating it, so nothing is saved in that case.
		Key = Registry.CurrentUser.OpenSubKey(sRegKey, True)
		If Not Key Is Nothing Then
			' Every setting is written as a string, matching the string parsing in
			' UserControl_Initialize.
			Key.SetValue("DispOrder", CStr(lDispOrder))	'remember desired column display order
			Key.SetValue("TimeUnits", sTimeUnits)		'remember desired time units
			Key.SetValue("EqConcUnits", sConcUnits)		'remember desired time display concentration units
			Key.SetValue("EqUnits", sEqUnits)			'remember desired time display moles equivalent units
			Key.SetValue("VolumeUnits", sVolUnits)		'remember desired time display volume units
			Key.SetValue("FlowUnits", sFlowUnits)		'remember desired time display volumetric flow units
			Key.SetValue("ZeroConc", CStr(dZeroConc))	'remember zero concentration boundary
			Key.SetValue("SolTol", CStr(dSolTol))		'remember solver tolerance
			Key.SetValue("MaxIter", CStr(lMaxIter))		'remember solver max iterations
			Key.SetValue("SimpsonStrips", CStr(lNumIntStrips))	'remember solver number of Simpson's rule integration strips
			Key.SetValue("ViewRatio", CStr(dViewRatio))	'remember view ratio
			Key.SetValue("IntPure", CStr(bIntegralPurity))	'remember integral or instantaneous Purity
			Key.SetValue("Perturb", CStr(dPerturb))		'remember solver Jacobian perturbation
			Key.Close()
		End If

		'Release object memory
		oStrmIn = Nothing
		oStrmOut = Nothing
		oFlow = Nothing
		oSim = Nothing
		oApp = Nothing

	End Sub

	Private Sub ChromRepIonX_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

	End Sub

	'  _____________________________________________________________
	'	Do not allow user to resize UIO OCX control
	'  _____________________________________________________________

	Private Sub ChromRepIonX_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

		Dim lhWnd As Integer				'window handle on parent form

		If Me.Handle <> IntPtr.Zero Then
			lhWnd = GetParent(CInt(Me.Handle))
			' The parent window's handle is passed, not this control's, together with the fixed
			' 450 by 558 size. This runs on every size change.
			Call FitOCXWin(lhWnd, 450, 558)	'really need for OCX controls on sheets
		End If

	End Sub

	'  ___________________________________________________________
	'	Start up completion. Fill combo boxes and display data
	'  ___________________________________________________________

	Private Sub StartUp()

		Dim oBlock As Object					'flowsheet Blocks object
		Dim oStream As Object					'flowsheet stream object
		Dim asColumns, asStreams As Object		'allowable columns and streams
		Dim I, max As Integer					'counters
		Dim bFound As Boolean					'Found target column?

		' This flag stays True while both combos are refilled and Display runs. It is cleared
		' again only on the normal path at the end of the Try block.
		bUpdate = True

		Try
			asColumns = Split(sValidColumns, "|")		'string array of what makes a column
			cboMain.Items.Clear()						'remove all previous
			For Each oBlock In oFlow.Blocks				'all flowsheet blocks
				For I = LBound(asColumns) To UBound(asColumns)
					' Like matching lets the patterns in sValidColumns hold wild cards. Exit For
					' adds each block at most once, even if several patterns match it.
					If oBlock.TypeName Like asColumns(I) Then
						cboMain.Items.Add(oBlock.GetPath())	'keep column index here
						Exit For
					End If
				Next I
			Next oBlock
			lNumColumns = cboMain.Items.Count			'number of valid columns found

			asStreams = Split(sValidStreams, "|")		'string array of what makes a feed
			cboStream.Items.Clear()						'remove all previous
			For Each oStream In oFlow.Streams			'all flowsheet streams
				For I = LBound(asStreams) To UBound(asStreams)
					If oStream.TypeName Like asStreams(I) Then
						cboStream.Items.Add(oStream.GetPath())
						Exit For
					End If
				Next I
			Next oStream
			lNumStreams = cboStream.Items.Count
			' With no matching columns, Display is never called. The chart and grid are hidden and
			' only the error label shows.
			If lNumColumns > 0 Then
				lblError.Visible = False
				bFound = False
				With cboMain
					max = .Items.Count
					For I = 1 To max	'match it up
						' Option Compare Text makes Like case-insensitive, and the context path
						' acts as the pattern, so any * ? # or [ in it behaves as a wildcard. The
						' loop runs from 1 but combo indexes start at 0, hence I - 1. There is no
						' early exit, so when several items match, the last one stays selected.
						If GetItemString(cboMain, I - 1) Like ControlContext.GetPath() Then
							bFound = True
							.SelectedIndex = I - 1
							.SelectionLength = 0			'turn off highlighting of selected column
						End If
					Next I
					' This runs when the context's own path is not in the list, so the first
					' column is selected instead.
					If Not bFound Then .SelectedIndex = 0	'don't allow a nonselection or it leads to a default reset
					Call Display()
				End With
			Else
				chtMain.Visible = False
				grdMain.Visible = False
				lblError.Visible = True
			End If
			bUpdate = False

		Catch excep As Exception
			Call DisplayError("StartUp")

		End Try

	End Sub

End Class
