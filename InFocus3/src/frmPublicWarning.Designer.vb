Partial Friend Class frmPublicWarning
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
    Public WithEvents chkNoWarning As System.Windows.Forms.CheckBox
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents lblDescr As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkNoWarning = New System.Windows.Forms.CheckBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.lblDescr = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkNoWarning
        '
        Me.chkNoWarning.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoWarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNoWarning.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNoWarning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoWarning.Location = New System.Drawing.Point(8, 56)
        Me.chkNoWarning.Name = "chkNoWarning"
        Me.chkNoWarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNoWarning.Size = New System.Drawing.Size(129, 17)
        Me.chkNoWarning.TabIndex = 5
        Me.chkNoWarning.Text = "Don't warn me again."
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(144, 80)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "OK"
        '
        'lblDescr
        '
        Me.lblDescr.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescr.Location = New System.Drawing.Point(8, 8)
        Me.lblDescr.Name = "lblDescr"
        Me.lblDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescr.Size = New System.Drawing.Size(361, 41)
        Me.lblDescr.TabIndex = 4
        Me.lblDescr.Text = "You are viewing a copy of the original item, because the original has been delete" & _
            "d or because you are not the creator of this item. Any changes you make will not" & _
            " be saved."
        '
        'frmPublicWarning
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(378, 109)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkNoWarning, Me.OKButton, Me.lblDescr})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPublicWarning"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "InFocus"
        Me.ResumeLayout(False)

    End Sub
End Class
