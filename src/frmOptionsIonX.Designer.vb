<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmOptionsIonX
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chkCalc5 As System.Windows.Forms.CheckBox
	Public WithEvents txtCalc6 As System.Windows.Forms.TextBox
	Public WithEvents txtCalc4 As System.Windows.Forms.TextBox
	Public WithEvents txtCalc3 As System.Windows.Forms.TextBox
	Public WithEvents txtCalc2 As System.Windows.Forms.TextBox
	Public WithEvents txtCalc1 As System.Windows.Forms.TextBox
	Public WithEvents lblCalc6 As System.Windows.Forms.Label
	Public WithEvents lblCalc1b As System.Windows.Forms.Label
	Public WithEvents lblCalc4 As System.Windows.Forms.Label
	Public WithEvents lblCalc3 As System.Windows.Forms.Label
	Public WithEvents lblCalc2 As System.Windows.Forms.Label
	Public WithEvents lblCalc1 As System.Windows.Forms.Label
	Public WithEvents fraCalc As System.Windows.Forms.GroupBox
	Public WithEvents cboDisp6 As System.Windows.Forms.ComboBox
	Public WithEvents cboDisp5 As System.Windows.Forms.ComboBox
	Public WithEvents cboDisp4 As System.Windows.Forms.ComboBox
	Public WithEvents cboDisp3 As System.Windows.Forms.ComboBox
	Public WithEvents txtDisp1 As System.Windows.Forms.TextBox
	Public WithEvents lblDisp2b As System.Windows.Forms.Label
	Public WithEvents lblDisp6 As System.Windows.Forms.Label
	Public WithEvents lblDisp5 As System.Windows.Forms.Label
	Public WithEvents lblDisp1 As System.Windows.Forms.Label
	Public WithEvents lblDisp2 As System.Windows.Forms.Label
	Public WithEvents lblDisp3 As System.Windows.Forms.Label
	Public WithEvents lblDisp4 As System.Windows.Forms.Label
	Public WithEvents fraDisp As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraCalc = New System.Windows.Forms.GroupBox()
		Me.chkCalc5 = New System.Windows.Forms.CheckBox()
		Me.txtCalc6 = New System.Windows.Forms.TextBox()
		Me.txtCalc4 = New System.Windows.Forms.TextBox()
		Me.txtCalc3 = New System.Windows.Forms.TextBox()
		Me.txtCalc2 = New System.Windows.Forms.TextBox()
		Me.txtCalc1 = New System.Windows.Forms.TextBox()
		Me.lblCalc6 = New System.Windows.Forms.Label()
		Me.lblCalc1b = New System.Windows.Forms.Label()
		Me.lblCalc4 = New System.Windows.Forms.Label()
		Me.lblCalc3 = New System.Windows.Forms.Label()
		Me.lblCalc2 = New System.Windows.Forms.Label()
		Me.lblCalc1 = New System.Windows.Forms.Label()
		Me.fraDisp = New System.Windows.Forms.GroupBox()
		Me.cboDisp6 = New System.Windows.Forms.ComboBox()
		Me.cboDisp5 = New System.Windows.Forms.ComboBox()
		Me.cboDisp4 = New System.Windows.Forms.ComboBox()
		Me.cboDisp3 = New System.Windows.Forms.ComboBox()
		Me.txtDisp1 = New System.Windows.Forms.TextBox()
		Me.lblDisp2b = New System.Windows.Forms.Label()
		Me.lblDisp6 = New System.Windows.Forms.Label()
		Me.lblDisp5 = New System.Windows.Forms.Label()
		Me.lblDisp1 = New System.Windows.Forms.Label()
		Me.lblDisp2 = New System.Windows.Forms.Label()
		Me.lblDisp3 = New System.Windows.Forms.Label()
		Me.lblDisp4 = New System.Windows.Forms.Label()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.tbsOptions = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me.TabPage2 = New System.Windows.Forms.TabPage()
		Me.fraCalc.SuspendLayout()
		Me.fraDisp.SuspendLayout()
		Me.tbsOptions.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.SuspendLayout()
		'
		'fraCalc
		'
		Me.fraCalc.BackColor = System.Drawing.SystemColors.Control
		Me.fraCalc.Controls.Add(chkCalc5)
		Me.fraCalc.Controls.Add(txtCalc6)
		Me.fraCalc.Controls.Add(txtCalc4)
		Me.fraCalc.Controls.Add(txtCalc3)
		Me.fraCalc.Controls.Add(txtCalc2)
		Me.fraCalc.Controls.Add(txtCalc1)
		Me.fraCalc.Controls.Add(lblCalc6)
		Me.fraCalc.Controls.Add(lblCalc1b)
		Me.fraCalc.Controls.Add(lblCalc4)
		Me.fraCalc.Controls.Add(lblCalc3)
		Me.fraCalc.Controls.Add(lblCalc2)
		Me.fraCalc.Controls.Add(lblCalc1)
		Me.fraCalc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCalc.Location = New System.Drawing.Point(4, 6)
		Me.fraCalc.Name = "fraCalc"
		Me.fraCalc.Padding = New System.Windows.Forms.Padding(0)
		Me.fraCalc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCalc.Size = New System.Drawing.Size(301, 177)
		Me.fraCalc.TabIndex = 3
		Me.fraCalc.TabStop = False
		Me.fraCalc.Text = "Calculation Options"
		'
		'chkCalc5
		'
		Me.chkCalc5.BackColor = System.Drawing.SystemColors.Control
		Me.chkCalc5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkCalc5.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCalc5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCalc5.Location = New System.Drawing.Point(12, 116)
		Me.chkCalc5.Name = "chkCalc5"
		Me.chkCalc5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCalc5.Size = New System.Drawing.Size(158, 16)
		Me.chkCalc5.TabIndex = 27
		Me.chkCalc5.Text = "Integral purity cut times"
		Me.chkCalc5.UseVisualStyleBackColor = False
		'
		'txtCalc6
		'
		Me.txtCalc6.AcceptsReturn = True
		Me.txtCalc6.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalc6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCalc6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalc6.Location = New System.Drawing.Point(156, 132)
		Me.txtCalc6.MaxLength = 0
		Me.txtCalc6.Name = "txtCalc6"
		Me.txtCalc6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalc6.Size = New System.Drawing.Size(77, 20)
		Me.txtCalc6.TabIndex = 26
		Me.txtCalc6.Text = "0.001"
		Me.txtCalc6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCalc4
		'
		Me.txtCalc4.AcceptsReturn = True
		Me.txtCalc4.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalc4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCalc4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalc4.Location = New System.Drawing.Point(156, 92)
		Me.txtCalc4.MaxLength = 0
		Me.txtCalc4.Name = "txtCalc4"
		Me.txtCalc4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalc4.Size = New System.Drawing.Size(77, 20)
		Me.txtCalc4.TabIndex = 11
		Me.txtCalc4.Text = "100"
		Me.txtCalc4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCalc3
		'
		Me.txtCalc3.AcceptsReturn = True
		Me.txtCalc3.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalc3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCalc3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalc3.Location = New System.Drawing.Point(156, 68)
		Me.txtCalc3.MaxLength = 0
		Me.txtCalc3.Name = "txtCalc3"
		Me.txtCalc3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalc3.Size = New System.Drawing.Size(77, 20)
		Me.txtCalc3.TabIndex = 10
		Me.txtCalc3.Text = "100"
		Me.txtCalc3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCalc2
		'
		Me.txtCalc2.AcceptsReturn = True
		Me.txtCalc2.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalc2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCalc2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalc2.Location = New System.Drawing.Point(156, 44)
		Me.txtCalc2.MaxLength = 0
		Me.txtCalc2.Name = "txtCalc2"
		Me.txtCalc2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalc2.Size = New System.Drawing.Size(77, 20)
		Me.txtCalc2.TabIndex = 9
		Me.txtCalc2.Text = "0.001"
		Me.txtCalc2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCalc1
		'
		Me.txtCalc1.AcceptsReturn = True
		Me.txtCalc1.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalc1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCalc1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalc1.Location = New System.Drawing.Point(156, 21)
		Me.txtCalc1.MaxLength = 0
		Me.txtCalc1.Name = "txtCalc1"
		Me.txtCalc1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalc1.Size = New System.Drawing.Size(77, 20)
		Me.txtCalc1.TabIndex = 8
		Me.txtCalc1.Text = "0.0001"
		Me.txtCalc1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'lblCalc6
		'
		Me.lblCalc6.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc6.Location = New System.Drawing.Point(12, 135)
		Me.lblCalc6.Name = "lblCalc6"
		Me.lblCalc6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc6.Size = New System.Drawing.Size(141, 13)
		Me.lblCalc6.TabIndex = 28
		Me.lblCalc6.Text = "Perturbation factor"
		'
		'lblCalc1b
		'
		Me.lblCalc1b.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc1b.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc1b.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc1b.Location = New System.Drawing.Point(240, 24)
		Me.lblCalc1b.Name = "lblCalc1b"
		Me.lblCalc1b.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc1b.Size = New System.Drawing.Size(57, 13)
		Me.lblCalc1b.TabIndex = 12
		Me.lblCalc1b.Text = "g/l"
		'
		'lblCalc4
		'
		Me.lblCalc4.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc4.Location = New System.Drawing.Point(12, 95)
		Me.lblCalc4.Name = "lblCalc4"
		Me.lblCalc4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc4.Size = New System.Drawing.Size(172, 13)
		Me.lblCalc4.TabIndex = 7
		Me.lblCalc4.Text = "Number of Simpson intervals"
		'
		'lblCalc3
		'
		Me.lblCalc3.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc3.Location = New System.Drawing.Point(12, 71)
		Me.lblCalc3.Name = "lblCalc3"
		Me.lblCalc3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc3.Size = New System.Drawing.Size(141, 13)
		Me.lblCalc3.TabIndex = 6
		Me.lblCalc3.Text = "Maximum iterations"
		'
		'lblCalc2
		'
		Me.lblCalc2.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc2.Location = New System.Drawing.Point(12, 47)
		Me.lblCalc2.Name = "lblCalc2"
		Me.lblCalc2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc2.Size = New System.Drawing.Size(141, 13)
		Me.lblCalc2.TabIndex = 5
		Me.lblCalc2.Text = "Solution tolerance"
		'
		'lblCalc1
		'
		Me.lblCalc1.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalc1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalc1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalc1.Location = New System.Drawing.Point(12, 24)
		Me.lblCalc1.Name = "lblCalc1"
		Me.lblCalc1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalc1.Size = New System.Drawing.Size(141, 13)
		Me.lblCalc1.TabIndex = 4
		Me.lblCalc1.Text = "Zero concentration"
		'
		'fraDisp
		'
		Me.fraDisp.BackColor = System.Drawing.SystemColors.Control
		Me.fraDisp.Controls.Add(cboDisp6)
		Me.fraDisp.Controls.Add(cboDisp5)
		Me.fraDisp.Controls.Add(cboDisp4)
		Me.fraDisp.Controls.Add(cboDisp3)
		Me.fraDisp.Controls.Add(txtDisp1)
		Me.fraDisp.Controls.Add(lblDisp2b)
		Me.fraDisp.Controls.Add(lblDisp6)
		Me.fraDisp.Controls.Add(lblDisp5)
		Me.fraDisp.Controls.Add(lblDisp1)
		Me.fraDisp.Controls.Add(lblDisp2)
		Me.fraDisp.Controls.Add(lblDisp3)
		Me.fraDisp.Controls.Add(lblDisp4)
		Me.fraDisp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDisp.Location = New System.Drawing.Point(4, 6)
		Me.fraDisp.Name = "fraDisp"
		Me.fraDisp.Padding = New System.Windows.Forms.Padding(0)
		Me.fraDisp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDisp.Size = New System.Drawing.Size(301, 177)
		Me.fraDisp.TabIndex = 13
		Me.fraDisp.TabStop = False
		Me.fraDisp.Text = "Display Options"
		'
		'cboDisp6
		'
		Me.cboDisp6.BackColor = System.Drawing.SystemColors.Window
		Me.cboDisp6.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDisp6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDisp6.Location = New System.Drawing.Point(156, 140)
		Me.cboDisp6.Name = "cboDisp6"
		Me.cboDisp6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDisp6.Size = New System.Drawing.Size(77, 21)
		Me.cboDisp6.TabIndex = 25
		Me.cboDisp6.Text = "Combo1"
		'
		'cboDisp5
		'
		Me.cboDisp5.BackColor = System.Drawing.SystemColors.Window
		Me.cboDisp5.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDisp5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDisp5.Location = New System.Drawing.Point(156, 116)
		Me.cboDisp5.Name = "cboDisp5"
		Me.cboDisp5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDisp5.Size = New System.Drawing.Size(77, 21)
		Me.cboDisp5.TabIndex = 24
		Me.cboDisp5.Text = "Combo1"
		'
		'cboDisp4
		'
		Me.cboDisp4.BackColor = System.Drawing.SystemColors.Window
		Me.cboDisp4.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDisp4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDisp4.Location = New System.Drawing.Point(156, 92)
		Me.cboDisp4.Name = "cboDisp4"
		Me.cboDisp4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDisp4.Size = New System.Drawing.Size(77, 21)
		Me.cboDisp4.TabIndex = 23
		Me.cboDisp4.Text = "Combo1"
		'
		'cboDisp3
		'
		Me.cboDisp3.BackColor = System.Drawing.SystemColors.Window
		Me.cboDisp3.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDisp3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDisp3.Location = New System.Drawing.Point(156, 68)
		Me.cboDisp3.Name = "cboDisp3"
		Me.cboDisp3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDisp3.Size = New System.Drawing.Size(77, 21)
		Me.cboDisp3.TabIndex = 22
		Me.cboDisp3.Text = "Combo1"
		'
		'txtDisp1
		'
		Me.txtDisp1.AcceptsReturn = True
		Me.txtDisp1.BackColor = System.Drawing.SystemColors.Window
		Me.txtDisp1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDisp1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDisp1.Location = New System.Drawing.Point(156, 21)
		Me.txtDisp1.MaxLength = 0
		Me.txtDisp1.Name = "txtDisp1"
		Me.txtDisp1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDisp1.Size = New System.Drawing.Size(77, 20)
		Me.txtDisp1.TabIndex = 14
		Me.txtDisp1.Text = "3"
		Me.txtDisp1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'lblDisp2b
		'
		Me.lblDisp2b.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp2b.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp2b.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp2b.Location = New System.Drawing.Point(156, 48)
		Me.lblDisp2b.Name = "lblDisp2b"
		Me.lblDisp2b.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp2b.Size = New System.Drawing.Size(77, 13)
		Me.lblDisp2b.TabIndex = 21
		Me.lblDisp2b.Text = "min"
		Me.lblDisp2b.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblDisp6
		'
		Me.lblDisp6.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp6.Location = New System.Drawing.Point(12, 144)
		Me.lblDisp6.Name = "lblDisp6"
		Me.lblDisp6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp6.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp6.TabIndex = 20
		Me.lblDisp6.Text = "Flowrate units"
		'
		'lblDisp5
		'
		Me.lblDisp5.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp5.Location = New System.Drawing.Point(12, 120)
		Me.lblDisp5.Name = "lblDisp5"
		Me.lblDisp5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp5.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp5.TabIndex = 19
		Me.lblDisp5.Text = "Volume units"
		'
		'lblDisp1
		'
		Me.lblDisp1.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp1.Location = New System.Drawing.Point(12, 24)
		Me.lblDisp1.Name = "lblDisp1"
		Me.lblDisp1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp1.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp1.TabIndex = 18
		Me.lblDisp1.Text = "Display magnitude order"
		'
		'lblDisp2
		'
		Me.lblDisp2.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp2.Location = New System.Drawing.Point(12, 48)
		Me.lblDisp2.Name = "lblDisp2"
		Me.lblDisp2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp2.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp2.TabIndex = 17
		Me.lblDisp2.Text = "Time units"
		'
		'lblDisp3
		'
		Me.lblDisp3.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp3.Location = New System.Drawing.Point(12, 72)
		Me.lblDisp3.Name = "lblDisp3"
		Me.lblDisp3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp3.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp3.TabIndex = 16
		Me.lblDisp3.Text = "Concentration units"
		'
		'lblDisp4
		'
		Me.lblDisp4.BackColor = System.Drawing.SystemColors.Control
		Me.lblDisp4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisp4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDisp4.Location = New System.Drawing.Point(12, 96)
		Me.lblDisp4.Name = "lblDisp4"
		Me.lblDisp4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisp4.Size = New System.Drawing.Size(141, 13)
		Me.lblDisp4.TabIndex = 15
		Me.lblDisp4.Text = "Equivalence units"
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(252, 229)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(170, 229)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'tbsOptions
		'
		Me.tbsOptions.Controls.Add(Me.TabPage1)
		Me.tbsOptions.Controls.Add(Me.TabPage2)
		Me.tbsOptions.Location = New System.Drawing.Point(7, 6)
		Me.tbsOptions.Name = "tbsOptions"
		Me.tbsOptions.SelectedIndex = 0
		Me.tbsOptions.ShowToolTips = True
		Me.tbsOptions.Size = New System.Drawing.Size(317, 215)
		Me.tbsOptions.TabIndex = 15
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.fraCalc)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(309, 189)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Tag = "Calc"
		Me.TabPage1.Text = "Calculation"
		Me.TabPage1.ToolTipText = "General calculation options"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.fraDisp)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(309, 189)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Tag = "Disp"
		Me.TabPage2.Text = "Display"
		Me.TabPage2.ToolTipText = "Display options"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'frmOptionsIonX
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(332, 262)
		Me.Controls.Add(Me.tbsOptions)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(171, 100)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptionsIonX"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Options"
		Me.fraCalc.ResumeLayout(False)
		Me.fraCalc.PerformLayout()
		Me.fraDisp.ResumeLayout(False)
		Me.fraDisp.PerformLayout()
		Me.tbsOptions.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents tbsOptions As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
#End Region 
End Class
