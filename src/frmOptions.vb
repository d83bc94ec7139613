' Runs an options dialog that keeps eleven numeric, flag and unit settings in private fields, each
' with a getter and a setter. Values come in through the setters, which also fill the matching
' controls, and go out through the getters, while bDirty tells the caller whether the user changed
' anything; Cancel clears that flag and OK leaves it as it is. Text boxes are checked against
' fixed ranges when Enter is pressed or focus leaves, and Escape puts the stored value back. Unit
' combo boxes are filled from a shared list of valid units. The bUpdate flag is raised while
' setters change controls, so the change handlers ignore those updates.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	
	'=========================================================
	' Options form module for ChromRep
	'=========================================================
	' These are the form's data elements.
	Public bDirty As Boolean
	''' <summary>
	''' Raised by the setters that write a check box or combo box, whose change events would
	''' otherwise treat the code's own update as a user edit and set bDirty.
	''' </summary>
	Public bUpdate As Boolean
	''' <summary>
	''' The getters return these fields rather than reading the control text, so text typed but not
	''' yet validated is never returned.
	''' </summary>
	Private m_dSolTol As Double
	Private m_dZeroConc As Double
	Private m_dPerturb As Double
	Private m_lSimpInt As Integer
	Private m_lMaxIt As Integer
	Private m_lMagOrder As Integer
	Private m_sVolUnits As String
	Private m_sConcUnits As String
	Private m_sMassUnits As String
	Private m_sFlowUnits As String
	Private m_bIntPure As Boolean
	
	
	Private Sub chkCalc5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCalc5.CheckStateChanged
		' CheckStateChanged also fires when SetIntPure writes the box, so this guard keeps a code
		' update from marking the form dirty.
		If bUpdate = True Then Exit Sub
		m_bIntPure = chkCalc5.CheckState = System.Windows.Forms.CheckState.Checked
		bDirty = True
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Clearing bDirty lets the caller treat a cancelled dialog as unchanged, even if edits
		' were accepted before the button was pressed.
		bDirty = False
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Closing a modal form only hides it, so the instance and its getters stay usable after the
		' dialog goes away.
		Me.Close()
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		bDirty = False
		bUpdate = False
	End Sub
	
	Private Sub frmOptions_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData keeps the modifier keys above the low 16 bits (Shift 0x10000, Control 0x20000,
		' Alt 0x40000), so dividing by 0x10000 gives 2 only for Control alone, and only Ctrl+Tab
		' is acted on.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case Shift
			Case 2
				Select Case KeyCode
					Case System.Windows.Forms.Keys.Tab
						Dim iCurrentTab As Short
						iCurrentTab = tbsOptions.SelectedIndex
						' From the last page it wraps to the first; with three pages, index 2 goes
						' back to page 0.
						If iCurrentTab = tbsOptions.TabCount - 1 Then
							tbsOptions.SelectedTab = tbsOptions.TabPages(0)
						Else
							tbsOptions.SelectedTab = tbsOptions.TabPages(iCurrentTab + 1)
						End If
				End Select
		End Select
	End Sub

    Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Centres the form on the primary screen by halving the free space; with a 1920-pixel
        ' screen and a 600-pixel form, X is (1920 - 600) / 2 = 660. The twips conversions go there
        ' and back, so only rounding can shift the result, and BoundsSpecified leaves width and
        ' height alone.
        SetBounds(CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX((Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY((Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
    End Sub
    Public Function GetZeroConc() As Double
        GetZeroConc = m_dZeroConc
    End Function

    Public Sub SetZeroConc(ByVal dNewValue As Double)
        ' With Option Strict Off the Double is turned into text implicitly, and no range check is
        ' made here, so the box shows whatever value the caller passes.
        txtCalc1.Text = dNewValue
        m_dZeroConc = dNewValue
    End Sub

    Public Function GetSolTol() As Double
        GetSolTol = m_dSolTol
    End Function

	Public Sub SetSolTol(ByVal dNewValue As Double)
        txtCalc2.Text = dNewValue
        m_dSolTol = dNewValue
    End Sub

    Public Function GetMaxIt() As Integer
        GetMaxIt = m_lMaxIt
    End Function

    Public Sub SetMaxIt(ByVal lNewValue As Integer)
        txtCalc3.Text = lNewValue
        m_lMaxIt = lNewValue
    End Sub

    Public Function GetPerturb() As Double
        GetPerturb = m_dPerturb
    End Function

    Public Sub SetPerturb(ByVal dNewValue As Double)
        txtCalc6.Text = dNewValue
        m_dPerturb = dNewValue
    End Sub

    Public Function GetIntPure() As Boolean
        GetIntPure = m_bIntPure
    End Function

	Public Sub SetIntPure(ByVal bNewValue As Boolean)
		' Writing CheckState raises CheckStateChanged, so bUpdate is held up around it to keep
		' bDirty untouched.
		bUpdate = True
		chkCalc5.CheckState = VB.IIf(bNewValue, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		m_bIntPure = bNewValue
		bUpdate = False
	End Sub
	
	Public Function GetSimpInt() As Integer
		GetSimpInt = m_lSimpInt
	End Function
	
	Public Sub SetSimpInt(ByVal lNewValue As Integer)
		txtCalc4.Text = CStr(lNewValue)
		m_lSimpInt = lNewValue
	End Sub
	
	Public Function GetMagOrder() As Integer
		GetMagOrder = m_lMagOrder
	End Function
	
	Public Sub SetMagOrder(ByVal lNewValue As Integer)
		txtDisp1.Text = CStr(lNewValue)
		m_lMagOrder = lNewValue
	End Sub
	
	Public Function GetConcUnits() As String
		GetConcUnits = m_sConcUnits
	End Function
	
	Public Sub SetConcUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		' The list is reloaded from the valid units for oVariable before the text is set; bUpdate
		' covers both steps, since filling the list or setting the text may raise
		' SelectedIndexChanged.
		ChromShared.General.LoadValidUOMs(cboDisp3, oVariable)
		cboDisp3.Text = sNewValue
		m_sConcUnits = sNewValue
		' lblCalc1b is blanked whenever this unit is set, both here and on a user pick in
		' cboDisp3.
		lblCalc1b.Text = ""
		bUpdate = False
	End Sub
	
	Public Function GetMassUnits() As String
		GetMassUnits = m_sMassUnits
	End Function
	
	Public Sub SetMassUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		ChromShared.General.LoadValidUOMs(cboDisp4, oVariable)
		cboDisp4.Text = sNewValue
		m_sMassUnits = sNewValue
		bUpdate = False
	End Sub
	
	Public Function GetVolumeUnits() As String
		GetVolumeUnits = m_sVolUnits
	End Function
	
	Public Sub SetVolumeUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		ChromShared.General.LoadValidUOMs(cboDisp5, oVariable)
		cboDisp5.Text = sNewValue
		m_sVolUnits = sNewValue
		bUpdate = False
	End Sub
	
	Public Function GetFlowUnits() As String
		GetFlowUnits = m_sFlowUnits
	End Function
	
	Public Sub SetFlowUnits(ByVal sNewValue As String, ByVal oVariable As Object)
		bUpdate = True
		ChromShared.General.LoadValidUOMs(cboDisp6, oVariable)
		cboDisp6.Text = sNewValue
		m_sFlowUnits = sNewValue
		bUpdate = False
	End Sub
	
	Private Sub txtCalc1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc1.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Enter sends the text, the range 1e-9 to 1 and the stored value to ValidDouble,
				' and ORs the result into bDirty, so a later entry cannot clear a change that was
				' already flagged.
				bDirty = bDirty Or ChromShared.General.ValidDouble(txtCalc1, 0.000000001, 1, m_dZeroConc, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				' Escape discards the typed text and shows the stored value again.
				txtCalc1.Text = CStr(m_dZeroConc)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		' Both keys are zeroed and marked handled so they are not passed on to the box as
		' characters.
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	
	Private Sub txtCalc1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc1.Leave
		' Leaving the box replays an Enter key (Chr(13) equals Keys.Return), so tabbing away
		' validates exactly as pressing Enter does.
		txtCalc1_KeyPress(txtCalc1, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub txtCalc2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc2.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Same pattern as txtCalc1, with the range 1e-9 to 1.
				bDirty = bDirty Or ChromShared.General.ValidDouble(txtCalc2, 0.000000001, 1, m_dSolTol, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				txtCalc2.Text = CStr(m_dSolTol)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	
	Private Sub txtCalc2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc2.Leave
		txtCalc2_KeyPress(txtCalc2, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub txtCalc3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc3.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Whole-number check through ValidLong, with the range 10 to 5000.
				bDirty = bDirty Or ChromShared.General.ValidLong(txtCalc3, 10, 5000, m_lMaxIt, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				txtCalc3.Text = CStr(m_lMaxIt)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	
	Private Sub txtCalc3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc3.Leave
		txtCalc3_KeyPress(txtCalc3, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub txtCalc4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc4.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Range 4 to 5000.
				bDirty = bDirty Or ChromShared.General.ValidLong(txtCalc4, 4, 5000, m_lSimpInt, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				txtCalc4.Text = CStr(m_lSimpInt)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	
	Private Sub txtCalc4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc4.Leave
		txtCalc4_KeyPress(txtCalc4, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub txtCalc6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCalc6.Leave
		' Replays Enter on leave, as the other boxes do.
		txtCalc6_KeyPress(txtCalc6, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub txtCalc6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCalc6.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' The lower bound here is 1e-10, ten times smaller than in the other Double boxes.
				bDirty = bDirty Or ChromShared.General.ValidDouble(txtCalc6, 0.0000000001#, 1, m_dPerturb, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				txtCalc6.Text = CStr(m_dPerturb)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub txtDisp1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDisp1.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Return
				' Range 1 to 9.
				bDirty = bDirty Or ChromShared.General.ValidLong(txtDisp1, 1, 9, m_lMagOrder, "Options")
				KeyAscii = 0
			Case System.Windows.Forms.Keys.Escape
				txtDisp1.Text = CStr(m_lMagOrder)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	
	Private Sub txtDisp1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDisp1.Leave
		txtDisp1_KeyPress(txtDisp1, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
	End Sub
	
	Private Sub cboDisp3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp3.SelectedIndexChanged
		' A unit set from code arrives with bUpdate raised and is no change. A pick flags a change
		' only when the text differs from the stored unit, so picking the same unit again leaves
		' bDirty as it was.
		If bUpdate Then Exit Sub
		' Option Compare Text makes this comparison ignore case, so a pick that differs only in
		' letter case counts as no change.
		If m_sConcUnits <> cboDisp3.Text Then
			m_sConcUnits = cboDisp3.Text
			lblCalc1b.Text = ""
			bDirty = True
		End If
	End Sub
	
	Private Sub cboDisp4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp4.SelectedIndexChanged
		If bUpdate Then Exit Sub
		' Same guard and comparison as cboDisp3, but lblCalc1b is left alone.
		If m_sMassUnits <> cboDisp4.Text Then
			m_sMassUnits = cboDisp4.Text
			bDirty = True
		End If
	End Sub
	
	Private Sub cboDisp5_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp5.SelectedIndexChanged
		If bUpdate Then Exit Sub
		' Same rule for the volume combo.
		If m_sVolUnits <> cboDisp5.Text Then
			m_sVolUnits = cboDisp5.Text
			bDirty = True
		End If
	End Sub
	
	Private Sub cboDisp6_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDisp6.SelectedIndexChanged
		If bUpdate Then Exit Sub
		' Same rule for the flow combo.
		If m_sFlowUnits <> cboDisp6.Text Then
			m_sFlowUnits = cboDisp6.Text
			bDirty = True
		End If
	End Sub
End Class
