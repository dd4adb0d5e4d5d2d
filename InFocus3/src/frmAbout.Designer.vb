<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmAbout
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cmdClose = New System.Windows.Forms.Button
		Me.lblDescription = New System.Windows.Forms.Label
		Me.lblTitle = New System.Windows.Forms.Label
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lnkInFocus = New System.Windows.Forms.LinkLabel
		Me.lnkMelraTra = New System.Windows.Forms.LinkLabel
		Me.lblInfo = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(168, 144)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(84, 23)
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Text = "Close"
		'
		'lblDescription
		'
		Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.ForeColor = System.Drawing.Color.Black
		Me.lblDescription.Location = New System.Drawing.Point(8, 40)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.Size = New System.Drawing.Size(240, 14)
		Me.lblDescription.TabIndex = 3
		Me.lblDescription.Text = "Copyright© 2000-2003 by Example Vendor."
		'
		'lblTitle
		'
		Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
		Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTitle.ForeColor = System.Drawing.Color.Black
		Me.lblTitle.Location = New System.Drawing.Point(8, 8)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTitle.Size = New System.Drawing.Size(243, 16)
		Me.lblTitle.TabIndex = 1
		Me.lblTitle.Text = "InFocus for Microsoft® Outlook®."
		'
		'lblVersion
		'
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(8, 24)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(243, 15)
		Me.lblVersion.TabIndex = 2
		'
		'lnkInFocus
		'
		Me.lnkInFocus.Location = New System.Drawing.Point(8, 88)
		Me.lnkInFocus.Name = "lnkInFocus"
		Me.lnkInFocus.Size = New System.Drawing.Size(103, 14)
		Me.lnkInFocus.TabIndex = 4
		Me.lnkInFocus.TabStop = True
		Me.lnkInFocus.Text = "InFocus on the web"
		'
		'lnkMelraTra
		'
		Me.lnkMelraTra.Location = New System.Drawing.Point(8, 112)
		Me.lnkMelraTra.Name = "lnkMelraTra"
		Me.lnkMelraTra.Size = New System.Drawing.Size(156, 14)
		Me.lnkMelraTra.TabIndex = 11
		Me.lnkMelraTra.TabStop = True
		Me.lnkMelraTra.Text = "Example Vendor on the web"
		'
		'lblInfo
		'
		Me.lblInfo.Location = New System.Drawing.Point(8, 64)
		Me.lblInfo.Name = "lblInfo"
		Me.lblInfo.Size = New System.Drawing.Size(240, 16)
		Me.lblInfo.TabIndex = 18
		'
		'frmAbout
		'
		Me.AcceptButton = Me.cmdClose
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(258, 175)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblInfo)
		Me.Controls.Add(Me.lnkMelraTra)
		Me.Controls.Add(Me.lnkInFocus)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.lblDescription)
		Me.Controls.Add(Me.lblTitle)
		Me.Controls.Add(Me.lblVersion)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(156, 129)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAbout"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "About InFocus"
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents lblDescription As System.Windows.Forms.Label
	Public WithEvents lblTitle As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Private WithEvents lnkInFocus As System.Windows.Forms.LinkLabel
	Public WithEvents lnkMelraTra As System.Windows.Forms.LinkLabel
	Public WithEvents lblInfo As System.Windows.Forms.Label
	Public WithEvents cmdClose As System.Windows.Forms.Button
#End Region 
End Class
