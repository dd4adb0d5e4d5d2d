Partial Friend Class frmItemTrackForm
	Inherits System.Windows.Forms.Form

    Friend WithEvents txtCompQuery As System.Windows.Forms.TextBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents dvwCompanies As System.Data.DataView
    Friend WithEvents txtProjQuery As System.Windows.Forms.TextBox
    Public WithEvents fraTrackData As System.Windows.Forms.GroupBox
    Friend WithEvents dvwProjects As System.Data.DataView
    Friend WithEvents lstProjects As System.Windows.Forms.ListBox
    Friend WithEvents ttpQuery As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstCompanies As System.Windows.Forms.ListBox
    Public WithEvents lblProject As System.Windows.Forms.Label
    Public WithEvents lblCompany As System.Windows.Forms.Label

	'Form overrides dispose to clean up the component list.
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
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.fraTrackData = New System.Windows.Forms.GroupBox
        Me.txtProjQuery = New System.Windows.Forms.TextBox
        Me.lstCompanies = New System.Windows.Forms.ListBox
        Me.txtCompQuery = New System.Windows.Forms.TextBox
        Me.lblProject = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lstProjects = New System.Windows.Forms.ListBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.ttpQuery = New System.Windows.Forms.ToolTip(Me.components)
        Me.dvwCompanies = New System.Data.DataView
        Me.dvwProjects = New System.Data.DataView
        Me.fraTrackData.SuspendLayout()
        CType(Me.dvwCompanies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraTrackData
        '
        Me.fraTrackData.BackColor = System.Drawing.SystemColors.Control
        Me.fraTrackData.Controls.Add(Me.txtProjQuery)
        Me.fraTrackData.Controls.Add(Me.lstCompanies)
        Me.fraTrackData.Controls.Add(Me.txtCompQuery)
        Me.fraTrackData.Controls.Add(Me.lblProject)
        Me.fraTrackData.Controls.Add(Me.lblCompany)
        Me.fraTrackData.Controls.Add(Me.lstProjects)
        Me.fraTrackData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraTrackData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTrackData.Location = New System.Drawing.Point(8, 120)
        Me.fraTrackData.Name = "fraTrackData"
        Me.fraTrackData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTrackData.Size = New System.Drawing.Size(344, 176)
        Me.fraTrackData.TabIndex = 12
        Me.fraTrackData.TabStop = False
        Me.fraTrackData.Text = "Tracking Data"
        '
        'txtProjQuery
        '
        Me.txtProjQuery.Location = New System.Drawing.Point(176, 144)
        Me.txtProjQuery.Name = "txtProjQuery"
        Me.txtProjQuery.Size = New System.Drawing.Size(160, 20)
        Me.txtProjQuery.TabIndex = 22
        Me.txtProjQuery.Text = ""
        Me.ttpQuery.SetToolTip(Me.txtProjQuery, "Type the first letters of a project name to search.")
        '
        'lstCompanies
        '
        Me.lstCompanies.Location = New System.Drawing.Point(8, 32)
        Me.lstCompanies.Name = "lstCompanies"
        Me.lstCompanies.Size = New System.Drawing.Size(160, 108)
        Me.lstCompanies.TabIndex = 14
        '
        'txtCompQuery
        '
        Me.txtCompQuery.Location = New System.Drawing.Point(8, 144)
        Me.txtCompQuery.Name = "txtCompQuery"
        Me.txtCompQuery.Size = New System.Drawing.Size(160, 20)
        Me.txtCompQuery.TabIndex = 15
        Me.txtCompQuery.Text = ""
        Me.ttpQuery.SetToolTip(Me.txtCompQuery, "Type the first letters of a company name to search.")
        '
        'lblProject
        '
        Me.lblProject.BackColor = System.Drawing.SystemColors.Control
        Me.lblProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProject.Location = New System.Drawing.Point(176, 16)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProject.Size = New System.Drawing.Size(40, 16)
        Me.lblProject.TabIndex = 21
        Me.lblProject.Text = "Project:"
        '
        'lblCompany
        '
        Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Location = New System.Drawing.Point(8, 16)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.Size = New System.Drawing.Size(56, 16)
        Me.lblCompany.TabIndex = 20
        Me.lblCompany.Text = "Company:"
        '
        'lstProjects
        '
        Me.lstProjects.Location = New System.Drawing.Point(176, 32)
        Me.lstProjects.Name = "lstProjects"
        Me.lstProjects.Size = New System.Drawing.Size(160, 108)
        Me.lstProjects.TabIndex = 19
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(64, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(49, 25)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(8, 304)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(48, 25)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.Text = "&Track"
        '
        'dvwCompanies
        '
        Me.dvwCompanies.AllowDelete = False
        Me.dvwCompanies.AllowEdit = False
        Me.dvwCompanies.AllowNew = False
        '
        'dvwProjects
        '
        Me.dvwProjects.AllowDelete = False
        Me.dvwProjects.AllowEdit = False
        Me.dvwProjects.AllowNew = False
        '
        'frmItemTrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(359, 335)
        Me.Controls.Add(Me.fraTrackData)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmItemTrackForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "itemTrackForm"
        Me.fraTrackData.ResumeLayout(False)
        CType(Me.dvwCompanies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvwProjects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
