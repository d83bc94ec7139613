<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSelectItem
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Form_Initialize_Renamed()
    End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents _optSelectItem_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optSelectItem_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optSelectItem_0 As System.Windows.Forms.RadioButton
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents optSelectItem As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectItem))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._optSelectItem_2 = New System.Windows.Forms.RadioButton
        Me._optSelectItem_1 = New System.Windows.Forms.RadioButton
        Me._optSelectItem_0 = New System.Windows.Forms.RadioButton
        Me.CancelButton_Renamed = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.optSelectItem = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        CType(Me.optSelectItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_optSelectItem_2
        '
        Me._optSelectItem_2.BackColor = System.Drawing.SystemColors.Control
        Me._optSelectItem_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSelectItem_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelectItem.SetIndex(Me._optSelectItem_2, CType(2, Short))
        Me._optSelectItem_2.Location = New System.Drawing.Point(12, 48)
        Me._optSelectItem_2.Name = "_optSelectItem_2"
        Me._optSelectItem_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSelectItem_2.Size = New System.Drawing.Size(73, 17)
        Me._optSelectItem_2.TabIndex = 4
        Me._optSelectItem_2.TabStop = True
        Me._optSelectItem_2.Tag = "2"
        Me._optSelectItem_2.Text = "Form"
        Me._optSelectItem_2.UseVisualStyleBackColor = False
        '
        '_optSelectItem_1
        '
        Me._optSelectItem_1.BackColor = System.Drawing.SystemColors.Control
        Me._optSelectItem_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSelectItem_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelectItem.SetIndex(Me._optSelectItem_1, CType(1, Short))
        Me._optSelectItem_1.Location = New System.Drawing.Point(12, 28)
        Me._optSelectItem_1.Name = "_optSelectItem_1"
        Me._optSelectItem_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSelectItem_1.Size = New System.Drawing.Size(73, 22)
        Me._optSelectItem_1.TabIndex = 3
        Me._optSelectItem_1.TabStop = True
        Me._optSelectItem_1.Tag = "1"
        Me._optSelectItem_1.Text = "Table"
        Me._optSelectItem_1.UseVisualStyleBackColor = False
        '
        '_optSelectItem_0
        '
        Me._optSelectItem_0.BackColor = System.Drawing.SystemColors.Control
        Me._optSelectItem_0.Checked = True
        Me._optSelectItem_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSelectItem_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelectItem.SetIndex(Me._optSelectItem_0, CType(0, Short))
        Me._optSelectItem_0.Location = New System.Drawing.Point(12, 8)
        Me._optSelectItem_0.Name = "_optSelectItem_0"
        Me._optSelectItem_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSelectItem_0.Size = New System.Drawing.Size(73, 21)
        Me._optSelectItem_0.TabIndex = 2
        Me._optSelectItem_0.TabStop = True
        Me._optSelectItem_0.Tag = "0"
        Me._optSelectItem_0.Text = "Chart"
        Me._optSelectItem_0.UseVisualStyleBackColor = False
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(108, 40)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.CancelButton_Renamed.TabIndex = 1
        Me.CancelButton_Renamed.Text = "Cancel"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(108, 8)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'frmSelectItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(198, 81)
        Me.Controls.Add(Me._optSelectItem_2)
        Me.Controls.Add(Me._optSelectItem_1)
        Me.Controls.Add(Me._optSelectItem_0)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectItem"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Select Object"
        CType(Me.optSelectItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
