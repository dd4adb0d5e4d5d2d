Option Strict Off
Option Explicit On
Partial Class frmNoteViewForm
#Region "Windows Form Designer generated code "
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
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents txtCreator As System.Windows.Forms.TextBox
    Public WithEvents txtText As System.Windows.Forms.TextBox
    Public WithEvents lblFrom As System.Windows.Forms.Label
    Public WithEvents lblText As System.Windows.Forms.Label
    Public WithEvents fraNoteData As System.Windows.Forms.GroupBox
    Public WithEvents txtProject As System.Windows.Forms.TextBox
    Public WithEvents txtCompany As System.Windows.Forms.TextBox
    Public WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents lblProject As System.Windows.Forms.Label
    Public WithEvents fraTrackData As System.Windows.Forms.GroupBox
    '----- TEMPLATE CODE: Do not modify using the code editor. Use the actual Form Designer.
	'May be modified using: Properties window, Form menu (Format & Size & Position)
	'NOTE: The following procedure is required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNoteViewForm))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraNoteData = New System.Windows.Forms.GroupBox
        Me.txtCreator = New System.Windows.Forms.TextBox
        Me.txtText = New System.Windows.Forms.TextBox
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblText = New System.Windows.Forms.Label
        Me.fraTrackData = New System.Windows.Forms.GroupBox
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lblProject = New System.Windows.Forms.Label
        Me.fraNoteData.SuspendLayout()
        Me.fraTrackData.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(8, 344)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(49, 25)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Close"
        '
        'fraNoteData
        '
        Me.fraNoteData.BackColor = System.Drawing.SystemColors.Control
        Me.fraNoteData.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtCreator, Me.txtText, Me.lblFrom, Me.lblText})
        Me.fraNoteData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraNoteData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNoteData.Location = New System.Drawing.Point(8, 8)
        Me.fraNoteData.Name = "fraNoteData"
        Me.fraNoteData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraNoteData.Size = New System.Drawing.Size(233, 241)
        Me.fraNoteData.TabIndex = 3
        Me.fraNoteData.TabStop = False
        Me.fraNoteData.Text = "Note Data"
        '
        'txtCreator
        '
        Me.txtCreator.AcceptsReturn = True
        Me.txtCreator.AutoSize = False
        Me.txtCreator.BackColor = System.Drawing.SystemColors.Window
        Me.txtCreator.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCreator.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCreator.Location = New System.Drawing.Point(56, 24)
        Me.txtCreator.MaxLength = 0
        Me.txtCreator.Name = "txtCreator"
        Me.txtCreator.ReadOnly = True
        Me.txtCreator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreator.Size = New System.Drawing.Size(168, 19)
        Me.txtCreator.TabIndex = 5
        Me.txtCreator.Text = ""
        '
        'txtText
        '
        Me.txtText.AcceptsReturn = True
        Me.txtText.AutoSize = False
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText.Location = New System.Drawing.Point(8, 64)
        Me.txtText.MaxLength = 0
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ReadOnly = True
        Me.txtText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtText.Size = New System.Drawing.Size(217, 169)
        Me.txtText.TabIndex = 4
        Me.txtText.Text = ""
        '
        'lblFrom
        '
        Me.lblFrom.BackColor = System.Drawing.SystemColors.Control
        Me.lblFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFrom.Location = New System.Drawing.Point(8, 24)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFrom.Size = New System.Drawing.Size(48, 17)
        Me.lblFrom.TabIndex = 7
        Me.lblFrom.Text = "Creator:"
        '
        'lblText
        '
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText.Location = New System.Drawing.Point(8, 48)
        Me.lblText.Name = "lblText"
        Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText.Size = New System.Drawing.Size(49, 17)
        Me.lblText.TabIndex = 6
        Me.lblText.Text = "Text:"
        '
        'fraTrackData
        '
        Me.fraTrackData.BackColor = System.Drawing.SystemColors.Control
        Me.fraTrackData.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtProject, Me.txtCompany, Me.lblCompany, Me.lblProject})
        Me.fraTrackData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fraTrackData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTrackData.Location = New System.Drawing.Point(8, 256)
        Me.fraTrackData.Name = "fraTrackData"
        Me.fraTrackData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTrackData.Size = New System.Drawing.Size(233, 81)
        Me.fraTrackData.TabIndex = 0
        Me.fraTrackData.TabStop = False
        Me.fraTrackData.Text = "Tracking Data"
        '
        'txtProject
        '
        Me.txtProject.AcceptsReturn = True
        Me.txtProject.AutoSize = False
        Me.txtProject.BackColor = System.Drawing.SystemColors.Window
        Me.txtProject.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProject.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProject.Location = New System.Drawing.Point(64, 48)
        Me.txtProject.MaxLength = 0
        Me.txtProject.Name = "txtProject"
        Me.txtProject.ReadOnly = True
        Me.txtProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProject.Size = New System.Drawing.Size(161, 19)
        Me.txtProject.TabIndex = 9
        Me.txtProject.Text = ""
        '
        'txtCompany
        '
        Me.txtCompany.AcceptsReturn = True
        Me.txtCompany.AutoSize = False
        Me.txtCompany.BackColor = System.Drawing.SystemColors.Window
        Me.txtCompany.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCompany.Location = New System.Drawing.Point(64, 24)
        Me.txtCompany.MaxLength = 0
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCompany.Size = New System.Drawing.Size(161, 19)
        Me.txtCompany.TabIndex = 8
        Me.txtCompany.Text = ""
        '
        'lblCompany
        '
        Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Location = New System.Drawing.Point(8, 24)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.Size = New System.Drawing.Size(56, 17)
        Me.lblCompany.TabIndex = 2
        Me.lblCompany.Text = "Company:"
        '
        'lblProject
        '
        Me.lblProject.BackColor = System.Drawing.SystemColors.Control
        Me.lblProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProject.Location = New System.Drawing.Point(8, 48)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProject.Size = New System.Drawing.Size(48, 17)
        Me.lblProject.TabIndex = 1
        Me.lblProject.Text = "Project:"
        '
        'frmNoteViewForm
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(245, 377)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdClose, Me.fraNoteData, Me.fraTrackData})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmNoteViewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Note"
        Me.fraNoteData.ResumeLayout(False)
        Me.fraTrackData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
