' Options dialog for four numeric calculation settings, one numeric display setting, four unit
' choices and one check box flag. The caller loads each value through a Set method, shows the
' form, then reads values back through the Get methods and checks bDirty to see whether anything
' changed. Each Set method writes both its control and a private field, and each Get method
' returns only the field, so an edit counts only once a handler accepts it. Text boxes are checked
' when Enter is pressed or focus leaves them, and Escape restores the stored value. The check box
' and combo handlers copy the new choice into its field, and bUpdate makes them skip changes that
' the Set methods make.
Option Compare Text
Option Explicit On

Imports ChromShared

Friend Class frmOptionsIonX
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Only accepted edits set this, and no edit clears it; only Cancel and Form_Initialize_Renamed
	''' reset it to False, and no Set method touches it.
	''' </summary>
	Public bDirty As Boolean
	''' <summary>
	''' True only while a Set method writes to the check box or a unit combo, so their change
	''' handlers return at once and loading a value never marks the form dirty.
	''' </summary>
	Public bUpdate As Boolean
	''' <summary>
	''' Accepted values returned by the Get methods; each is written by its Set method and
	''' afterwards only by the handler of its own control.
	''' </summary>
	Dim m_dSolTol As Double
	Dim m_dZeroConc As Double
	Dim m_dPerturb As Double
	Dim m_lSimpInt As Integer
	Dim m_lMaxIt As Integer
	Dim m_lMagOrder As Integer
	''' <summary>
	''' Under Option Compare Text these unit strings are compared without regard to case in the
	''' combo handlers.
	''' </summary>
	Dim m_sVolUnits As String
	Dim m_sConcUnits As String
	Dim m_sEqUnits As String
	Dim m_sFlowUnits As String
	Dim m_bIntPure As Boolean

	'------------------------------------------------------------------------------------
	Private Sub chkCalc5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCalc5.CheckStateChanged
		' Ignores the change SetIntPure makes while it loads the flag.
		If bUpdate Then Exit Sub
		' Checked gives True; Unchecked and Indeterminate both give False.
		m_bIntPure = chkCalc5.CheckState = System.Windows.Forms.CheckState.Checked
		bDirty = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Clicking Cancel takes focus first, so a Leave check may already have set bDirty;
		' clearing it afterwards means the caller sees no change, although the fields keep
		' whatever was accepted.
		bDirty = False
		Me.Close()
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Closing a modal form only hides it, so the getters can still be read after it
		' returns. Clicking the button takes focus first, so the edited box has already run its
		' Leave check.
		Me.Close()
	End Sub

	'---------------------------------------------------------------------------
	Private Sub Form_Initialize_Renamed()
		bDirty = False
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub frmOptionsIonX_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division of KeyData by the Shift bit moves the modifier flags down: Ctrl+Tab
		' (Control 0x20000 plus Tab 9) gives 2, while Ctrl+Shift+Tab gives 3 and is ignored.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim lCurTab As Short
		' Only Ctrl+Tab with no other modifier moves to the next tab page.
		If Shift = 2 And KeyCode = System.Windows.Forms.Keys.Tab Then
			lCurTab = tbsOptions.SelectedIndex
			' Wraps forward: with three pages, index 2 goes back to page 0, and any other index
			' moves up by one.
			If lCurTab = tbsOptions.TabCount - 1 Then
				tbsOptions.SelectedTab = tbsOptions.TabPages(0)
			Else
				tbsOptions.SelectedTab = tbsOptions.TabPages(lCurTab + 1)
			End If
		End If
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub frmOptionsIonX_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Centres the form on the primary screen by halving the gap between screen and form sizes,
		' once across and once down; only X and Y are applied, so the zero width and height are
		' ignored.
		Me.SetBounds(CInt(Compatibility.VB6.TwipsToPixelsX((Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - Compatibility.VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(Compatibility.VB6.TwipsToPixelsY((Compatibility.VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - Compatibility.VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetZeroConc() As Double
		GetZeroConc = m_dZeroConc
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetZeroConc(ByVal dNewValue As Double)
		' Text setters need no bUpdate guard, because the text boxes react only to KeyPress and
		' Leave and not to text changes.
		txtCalc1.Text = CStr(dNewValue)
		m_dZeroConc = dNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetSolTol() As Double
		GetSolTol = m_dSolTol
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetSolTol(ByVal dNewValue As Double)
		txtCalc2.Text = CStr(dNewValue)
		m_dSolTol = dNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetMaxIt() As Integer
		GetMaxIt = m_lMaxIt
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetMaxIt(ByVal lNewValue As Integer)
		txtCalc3.Text = CStr(lNewValue)
		m_lMaxIt = lNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetPerturb() As Double
		GetPerturb = m_dPerturb
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetPerturb(ByVal dNewValue As Double)
		txtCalc6.Text = CStr(dNewValue)
		m_dPerturb = dNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetIntPure() As Boolean
		GetIntPure = m_bIntPure
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetIntPure(ByVal bNewValue As Boolean)
		' Raises bUpdate so the check box handler does not record this load as a user edit.
		bUpdate = True
		' IIf returns an Object, so CInt turns the chosen CheckState back into the value the
		' property takes.
		chkCalc5.CheckState = CInt(IIf(bNewValue, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
		m_bIntPure = bNewValue
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetSimpInt() As Integer
		GetSimpInt = m_lSimpInt
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetSimpInt(ByVal lNewValue As Integer)
		txtCalc4.Text = CStr(lNewValue)
		m_lSimpInt = lNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetMagOrder() As Integer
		GetMagOrder = m_lMagOrder
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetMagOrder(ByVal lNewValue As Integer)
		txtDisp1.Text = CStr(lNewValue)
		m_lMagOrder = lNewValue
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetConcUnits() As String
		GetConcUnits = m_sConcUnits
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetConcUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		' bUpdate keeps the combo handler from taking the loaded unit for a user change.
		bUpdate = True
		General.LoadValidUOMs(cboDisp3, oVariable)
		cboDisp3.Text = sNewValue
		m_sConcUnits = sNewValue
		' The same label is cleared whenever the concentration units change, here and in the combo
		' handler.
		lblCalc1b.Text = ""
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetEqUnits() As String
		GetEqUnits = m_sEqUnits
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetEqUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		General.LoadValidUOMs(cboDisp4, oVariable)
		cboDisp4.Text = sNewValue
		m_sEqUnits = sNewValue
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetVolumeUnits() As String
		GetVolumeUnits = m_sVolUnits
	End Function

	'------------------------------------------------------------------------------------
	Public Sub SetVolumeUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		General.LoadValidUOMs(cboDisp5, oVariable)
		cboDisp5.Text = sNewValue
		m_sVolUnits = sNewValue
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Public Function GetFlowUnits() As String
		GetFlowUnits = m_sFlowUnits
	End Function
	'------------------------------------------------------------------------------------
	Public Sub SetFlowUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		General.LoadValidUOMs(cboDisp6, oVariable)
		cboDisp6.Text = sNewValue
		m_sFlowUnits = sNewValue
		bUpdate = False
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Enter hands the box, the range 1E-09 to 1 and the stored field to
				' General.ValidDouble; its result is ORed in, so an earlier accepted change is
				' never lost.
				bDirty = bDirty Or General.ValidDouble(txtCalc1, 1E-09, 1, m_dZeroConc, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape throws away the typed text and shows the last accepted value again.
				txtCalc1.Text = CStr(m_dZeroConc)
				KeyAscii = 0
		End Select
		' Keys set to zero become Chr(0) and are marked handled, so Enter and Escape never reach
		' the text box; every other key passes through unchanged.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc1.Leave
		' Leaving the box runs the same check as pressing Enter, so a value typed without Enter is
		' still validated.
		txtCalc1_KeyPress(txtCalc1, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Same pattern as txtCalc1, with the range 1E-09 to 1 and m_dSolTol.
				bDirty = bDirty Or General.ValidDouble(txtCalc2, 1E-09, 1, m_dSolTol, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape restores the last accepted value of m_dSolTol.
				txtCalc2.Text = CStr(m_dSolTol)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc2.Leave
		' Validates on focus loss just as Enter does.
		txtCalc2_KeyPress(txtCalc2, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Whole numbers only, checked by General.ValidLong against 10 to 5000.
				bDirty = bDirty Or General.ValidLong(txtCalc3, 10, 5000, m_lMaxIt, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape restores the last accepted value of m_lMaxIt.
				txtCalc3.Text = CStr(m_lMaxIt)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc3.Leave
		' Validates on focus loss just as Enter does.
		txtCalc3_KeyPress(txtCalc3, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Whole numbers from 4 to 5000; the lower bound differs from txtCalc3.
				bDirty = bDirty Or General.ValidLong(txtCalc4, 4, 5000, m_lSimpInt, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape restores the last accepted value of m_lSimpInt.
				txtCalc4.Text = CStr(m_lSimpInt)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc4.Leave
		' Validates on focus loss just as Enter does.
		txtCalc4_KeyPress(txtCalc4, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc6.Leave
		' Validates on focus loss by passing a synthetic Enter to the handler below.
		txtCalc6_KeyPress(txtCalc6, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtCalc6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc6.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' The lower bound here is 1E-10, one decade below the other decimal boxes.
				bDirty = bDirty Or General.ValidDouble(txtCalc6, 1E-10, 1, m_dPerturb, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape restores the last accepted value of m_dPerturb.
				txtCalc6.Text = CStr(m_dPerturb)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtDisp1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDisp1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Whole numbers from 1 to 9 only.
				bDirty = bDirty Or General.ValidLong(txtDisp1, 1, 9, m_lMagOrder, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape restores the last accepted value of m_lMagOrder.
				txtDisp1.Text = CStr(m_lMagOrder)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub txtDisp1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDisp1.Leave
		' Validates on focus loss just as Enter does.
		txtDisp1_KeyPress(txtDisp1, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cboDisp3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp3.SelectedIndexChanged
		' Skips selections made while SetConcUnits fills the list.
		If bUpdate Then Exit Sub
		' The comparison ignores case, so a choice differing only in case, such as mg/L against
		' MG/L, is not recorded and does not set bDirty.
		If m_sConcUnits <> cboDisp3.Text Then
			m_sConcUnits = cboDisp3.Text
			lblCalc1b.Text = ""
			bDirty = True
		End If
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cboDisp4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp4.SelectedIndexChanged
		' Skips selections made while SetEqUnits fills the list.
		If bUpdate Then Exit Sub
		' Only a choice that differs from the stored units, ignoring case, marks the form dirty.
		If m_sEqUnits <> cboDisp4.Text Then
			m_sEqUnits = cboDisp4.Text
			bDirty = True
		End If
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cboDisp5_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp5.SelectedIndexChanged
		' Skips selections made while SetVolumeUnits fills the list.
		If bUpdate Then Exit Sub
		' Only a choice that differs from the stored units, ignoring case, marks the form dirty.
		If m_sVolUnits <> cboDisp5.Text Then
			m_sVolUnits = cboDisp5.Text
			bDirty = True
		End If
	End Sub

	'------------------------------------------------------------------------------------
	Private Sub cboDisp6_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp6.SelectedIndexChanged
		' Skips selections made while SetFlowUnits fills the list.
		If bUpdate Then Exit Sub
		' Only a choice that differs from the stored units, ignoring case, marks the form dirty.
		If m_sFlowUnits <> cboDisp6.Text Then
			m_sFlowUnits = cboDisp6.Text
			bDirty = True
		End If
	End Sub

End Class
